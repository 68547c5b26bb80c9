' Extends WallClass with one routine that turns the places where columns and crossing walls meet a
' wall into a length total and a formula string. Work runs in two passes over the same wall
' geometry: first the crossing columns, then the crossing walls. Each pass appends PoleWallGswInfo
' records to one shared collection, and the column records always come first. The column pass also
' leaves the column footprints in cutObjs, which the wall pass reads to drop points already
' covered, so the passes depend on this order. Both passes share the wall's merged solid, its two
' side lines and the three name collections handed to test2, and both write element ids into the
' caller's col3DCheckId before ReturnPoleWallGSWFormula builds the result.
Imports Autodesk.Revit.DB
Imports CadLib.CADControl.CADOperator
Imports CadLib.CADPublicModule.DataClass
Imports CadLib
Imports CptLib.XmlOperator
Imports Func
Imports LockClass

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Collects, for one wall, the points where column footprints and crossing-wall side lines meet
    ''' the wall's two side lines. At each point it measures the height and its deductions, then
    ''' builds the formula and total length. col3DCheckId gains the ids of every element used.
    ''' </summary>
    Private Function GetBXCDPoleWallGswLen(ByVal wall As Autodesk.Revit.DB.Element, ByVal isContainVerticalGirder As Boolean, ByVal colCrossPole As Collection, _
                                           ByVal colCrossTWall As Collection, ByVal cutObj As CadLib.GraphicsBlock, _
                                           ByVal colCrossGirder As Collection, ByVal colCrossFloor As Collection, ByVal colCrossQWall As Collection, _
                                           ByVal colCrossMCD As Collection, ByRef formula As String, ByRef listCurve As List(Of Curve), ByRef col3DCheckId As Collection) As Double
        ' With neither columns nor crossing walls there is nothing to measure. formula and
        ' listCurve are left as the caller passed them, as on every early return.
        If (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) Then
            Return 0
        End If
        ' The wall's plan graphic is fetched once and handed to every GetLevelAreaGraphy call in
        ' both passes. Without it the method returns 0 before any geometry is read.
        Dim graphy As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(wall)
        If graphy Is Nothing Then
            Return 0
        End If
        ' pole1_pt1/pole1_pt2 will hold the begin and end of the first side line, and
        ' pole2_pt1/pole2_pt2 those of the second. Every meeting test in both passes compares
        ' against these four points.
        Dim pole1_pt1 As CadLib.PointDouble = New CadLib.PointDouble
        Dim pole1_pt2 As CadLib.PointDouble = New CadLib.PointDouble
        Dim pole2_pt1 As CadLib.PointDouble = New CadLib.PointDouble
        Dim pole2_pt2 As CadLib.PointDouble = New CadLib.PointDouble
        ' The same call, with the same False argument, is used later for each crossing wall. The
        ' wall's side lines and the crossing walls' side lines therefore come from one routine.
        Dim colWallSidObj As Collection = GetWallSideObj(wall, False)

        If colWallSidObj Is Nothing OrElse colWallSidObj.Count = 0 Then
            Return 0
        End If
        ' Collection is 1-based, so items 1 and 2 are the wall's two side lines. If an item is
        ' Nothing, its point pair keeps the freshly constructed values.
        Dim wallSideObj1 As CadLib.GraphicsBlock = colWallSidObj(1)
        If Not wallSideObj1 Is Nothing Then
            wallSideObj1.GetBegEndPoint(pole1_pt1, pole1_pt2)
        End If
        Dim wallSideObj2 As CadLib.GraphicsBlock = colWallSidObj(2)
        If Not wallSideObj2 Is Nothing Then
            wallSideObj2.GetBegEndPoint(pole2_pt1, pole2_pt2)
        End If
        '得到墙的高度
        Dim wallHeight As Integer = CInt(GetWallHeight(m_doc, curEle))
        ' Solids are read from curEle at Fine detail level. If none come back, the method returns
        ' 0 before any per-point work.
        Dim curSolids() As Autodesk.Revit.DB.Solid = CalcGeometry3D.GetSolids(Me.curEle, False, Autodesk.Revit.DB.ViewDetailLevel.Fine)

        '获取墙的实体集合
        If curSolids Is Nothing OrElse curSolids.Length = 0 Then
            Return 0
        End If
        ' This merged solid is handed to GetGSWUpDownHeight for every point of both passes.
        Dim wallSolid As Autodesk.Revit.DB.Solid = Intersect.GetUnionSolid(curSolids)

        ' A merged solid with zero faces is handled like having no solid and ends the method with
        ' 0.
        If wallSolid Is Nothing OrElse wallSolid.Faces.Size = 0 Then
            Return 0
        End If
        Dim I As Integer
        ' Each name is used as its own key, so two constants with equal values would make Add
        ' throw.
        Dim targetLayersO As New Collection
        ' targetLayersO holds item-layer names plus four girder class names, and those same four
        ' names feed the girderHeight bucket below. All three name collections go unchanged to
        ' every test2 call.
        targetLayersO.Add(QTGSLayers.qItems, QTGSLayers.qItems)
        targetLayersO.Add(QTGSLayers.GCJSItems, QTGSLayers.GCJSItems)
        targetLayersO.Add(QTGSLayers.zbItems, QTGSLayers.zbItems)
        targetLayersO.Add(QTGSLayers.waterItems, QTGSLayers.waterItems)
        targetLayersO.Add(QTGSLayers.bgItems, QTGSLayers.bgItems)
        targetLayersO.Add(QTGSLayers.zbText, QTGSLayers.zbText)
        targetLayersO.Add(QTGSComponentName.girderSlabName, QTGSComponentName.girderSlabName)
        targetLayersO.Add(QTGSComponentName.girderSlabName1, QTGSComponentName.girderSlabName1)
        targetLayersO.Add(QTGSComponentName.girderNiZaoName, QTGSComponentName.girderNiZaoName)
        targetLayersO.Add(QTGSComponentName.girderSlabName2, QTGSComponentName.girderSlabName2)
        ' The single board class name here matches the boardHeight bucket further down.
        Dim targetLayersT As New Collection
        targetLayersT.Add(QTGSComponentName.boardName, QTGSComponentName.boardName)
        ' These six floor class names are the same six that feed the MCDHeight bucket.
        Dim targetLayersMat As New Collection
        targetLayersMat.Add(QTGSComponentName.floorName, QTGSComponentName.floorName)
        targetLayersMat.Add(QTGSComponentName.floorPanelName, QTGSComponentName.floorPanelName)
        targetLayersMat.Add(QTGSComponentName.floorZLGName, QTGSComponentName.floorZLGName)
        targetLayersMat.Add(QTGSComponentName.floorGJBName, QTGSComponentName.floorGJBName)
        targetLayersMat.Add(QTGSComponentName.floorYTBName, QTGSComponentName.floorYTBName)
        targetLayersMat.Add(QTGSComponentName.floorZLBName, QTGSComponentName.floorZLBName)
        ' cutObjs stays Nothing when no column passes the footprint checks. In that case the
        ' crossing-wall pass skips its overlap filter entirely.
        Dim cutObjs() As CadLib.GraphicsBlock = Nothing
        ' colGswInfo receives one record per accepted point from both passes and is the only data
        ' given to the final formula builder.
        Dim colGswInfo As New Collection
        If Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0 Then
            For Each poleElem As Autodesk.Revit.DB.Element In colCrossPole
                Dim h As Integer = 0
                Dim h1 As Integer = 0
                ' h and h1 start at 0 and are then set by GetPoleAbsoluteUDHeight. They are used
                ' as the column's upper and lower bound in the overlap test and as the starting
                ' values of beg and friedEnd.
                ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, poleElem, h, h1)
                Dim intersectResult As Integer = 0
                ' Only columns whose absolute height range overlaps the wall band are considered.
                If BaseGraphy.IsCross(Me.upheight, Me.downHeight, h, h1, intersectResult) Then
                    '获取绘制模型
                    Dim poleObj As CadLib.GraphicsBlock = Nothing
                    ' A footprint counts only if it exists, has positive area and is not of the
                    ' no-calculation area type. It is kept in cutObjs even when no edge meets the
                    ' wall.
                    If ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, poleElem, poleObj) AndAlso Not poleObj Is Nothing AndAlso poleObj.CalcArea > 0 AndAlso PoleBase.GetElemAreaType(m_doc, poleElem) <> QTGSValueList.noCalcAreaType Then
                        If cutObjs Is Nothing Then
                            ReDim cutObjs(0)
                        Else
                            ' The array grows by one slot per column, and the new footprint goes
                            ' in the last slot.
                            ReDim Preserve cutObjs(cutObjs.Length)
                        End If
                        cutObjs(cutObjs.Length - 1) = poleObj
                        ' newPolePts is declared inside the column branch, so each column collects
                        ' its own points and none carry over from the previous column.
                        Dim newPolePts() As CadLib.PointDouble = Nothing
                        ' CType raises InvalidCastException at run time if the footprint is any
                        ' block type that cannot convert to UnionBlock.
                        Dim poleUnionBlock As CadLib.UnionBlock = CType(poleObj, CadLib.UnionBlock)
                        ' The footprint is cast to UnionBlock, and its data members are treated as
                        ' its edges.
                        For Each cl As CadLib.GraphicsBlock In poleUnionBlock.data

                            Dim ptColl As New CadLib.PointDouble
                            Dim ptPole As New CadLib.PointDouble
                            ' GetBegEndPoint writes the edge's start into ptColl and its end into
                            ' ptPole. Which end counts as the start decides which flag guards it
                            ' below.
                            cl.GetBegEndPoint(ptColl, ptPole)
                            Dim ptColl0Visible As Boolean = True
                            Dim ptColl1Visible As Boolean = True


                            ' Each footprint edge is extended 10 units past each end. When
                            ' IsVisible returns true for the probe beyond an end, that end is
                            ' flagged and never taken as a meeting point. Note the pairing: ptColl
                            ' uses ptColl0Visible and ptPole uses ptColl1Visible.
                            Dim ptColl0Extended As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(ptPole, ptColl, 10)


                            If GraphicsMathLib.LayerObjectClass.IsVisible(poleObj, ptColl0Extended) Then
                                ptColl0Visible = False
                            End If

                            ' With an edge from (0,0) to (400,0), the earlier probe sits 10 beyond
                            ' ptColl at (-10,0), and this probe sits 10 beyond ptPole at (410,0).
                            Dim ptColl1Extended As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(ptColl, ptPole, 10)

                            If GraphicsMathLib.LayerObjectClass.IsVisible(poleObj, ptColl1Extended) Then
                                ptColl1Visible = False
                            End If


                            If GraphicsMathLib.ComponentMath.IsParallel(ptColl, ptPole, pole1_pt1, pole1_pt2) Then
                                If (GraphicsMathLib.ComponentMath.IsOnSect(ptColl, pole1_pt1, pole1_pt2) AndAlso GraphicsMathLib.ComponentMath.IsOnSect(ptPole, pole1_pt1, pole1_pt2)) Then
                                    ' When the edge start coincides with an end of the side line,
                                    ' only the edge's other end is passed on. With side line
                                    ' (0,0)-(6000,0) and edge (0,0)-(500,0), only (500,0) is
                                    ' offered, and only if ptColl1Visible allows it.
                                    If GraphicsMathLib.ComponentMath.IsSamePoint(ptColl, pole1_pt1) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(ptColl, pole1_pt2) Then
                                        If ptColl1Visible Then
                                            GetPolePtOnSect(ptPole, newPolePts)
                                        End If

                                    ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(ptPole, pole1_pt1) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(ptPole, pole1_pt2) Then
                                        ' The mirror case applies here: the edge end sits on a
                                        ' side-line end, so only the edge start is offered,
                                        ' guarded by ptColl0Visible.
                                        If ptColl0Visible Then
                                            GetPolePtOnSect(ptColl, newPolePts)
                                        End If

                                    Else
                                        ' Neither edge end coincides with a side-line end, so both
                                        ' are offered, each guarded by its own flag.
                                        If ptColl0Visible Then
                                            GetPolePtOnSect(ptColl, newPolePts)
                                        End If

                                        If ptColl1Visible Then
                                            GetPolePtOnSect(ptPole, newPolePts)
                                        End If

                                    End If

                                ElseIf GraphicsMathLib.ComponentMath.IsOnSect(ptColl, pole1_pt1, pole1_pt2) Then

                                    If ptColl0Visible Then
                                        GetPolePtOnSect(ptColl, newPolePts)
                                    End If


                                ElseIf GraphicsMathLib.ComponentMath.IsOnSect(ptPole, pole1_pt1, pole1_pt2) Then

                                    If ptColl1Visible Then
                                        GetPolePtOnSect(ptPole, newPolePts)
                                    End If

                                End If
                                If (GraphicsMathLib.ComponentMath.IsOnSect(ptColl, pole2_pt1, pole2_pt2) AndAlso GraphicsMathLib.ComponentMath.IsOnSect(ptPole, pole2_pt1, pole2_pt2)) Then

                                    If GraphicsMathLib.ComponentMath.IsSamePoint(ptColl, pole2_pt1) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(ptColl, pole2_pt2) Then
                                        If ptColl1Visible Then
                                            GetPolePtOnSect(ptPole, newPolePts)
                                        End If

                                    ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(ptPole, pole2_pt1) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(ptPole, pole2_pt2) Then

                                        If ptColl0Visible Then
                                            GetPolePtOnSect(ptColl, newPolePts)
                                        End If
                                    Else

                                        If ptColl0Visible Then
                                            GetPolePtOnSect(ptColl, newPolePts)
                                        End If

                                        If ptColl1Visible Then
                                            GetPolePtOnSect(ptPole, newPolePts)
                                        End If
                                    End If
                                ElseIf GraphicsMathLib.ComponentMath.IsOnSect(ptColl, pole2_pt1, pole2_pt2) Then

                                    If ptColl0Visible Then
                                        GetPolePtOnSect(ptColl, newPolePts)
                                    End If

                                ElseIf GraphicsMathLib.ComponentMath.IsOnSect(ptPole, pole2_pt1, pole2_pt2) Then
                                    If ptColl1Visible Then
                                        GetPolePtOnSect(ptPole, newPolePts)
                                    End If
                                End If
                            End If
                        Next
                        If Not newPolePts Is Nothing Then
                            ' One PoleWallGswInfo is built per point, and it is added even when
                            ' nothing is deducted.
                            For I = 0 To newPolePts.Length - 1

                                '保存柱的最后一个点及与墙体组合
                                Dim pg As New PoleWallGswInfo
                                pg.pt = newPolePts(I)
                                '排除净高
                                Dim beg As Integer = h
                                Dim friedEnd As Integer = h1
                                ' Plan coordinates are in millimetres and Revit XYZ is in feet, so
                                ' 3000 mm / 304.8 = 9.84 ft. The probe line runs 10 ft above the
                                ' band top and 10 ft below the band bottom. A band of 0 to 3000 mm
                                ' gives z from -10 to 19.84.
                                Dim dX As Double = pg.pt.X / 304.8
                                Dim dY As Double = pg.pt.Y / 304.8
                                Dim upXYZ As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(dX, dY, Me.upheight / 304.8 + 10) 'H
                                Dim downXYZ As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(dX, dY, Me.downHeight / 304.8 - 10) ' 0
                                ' This first line is only a probe through the merged wall solid.
                                ' The stored curve is rebuilt below from the adjusted beg and
                                ' friedEnd.
                                Dim gswLine As Autodesk.Revit.DB.Line = ComponentLib.GeometryClass.CreateLine(upXYZ, downXYZ)
                                '排除保温层
                                GetGSWUpDownHeight(wallSolid, gswLine, beg, friedEnd)
                                ' pg.height is the gross height before deductions. With beg 3000
                                ' and friedEnd 0 it is 3000. The girder, board, floor and
                                ' crossing-wall amounts gathered below stay in their own fields on
                                ' pg and are not subtracted here.
                                pg.height = beg - friedEnd
                                upXYZ = New Autodesk.Revit.DB.XYZ(dX, dY, beg / 304.8)
                                downXYZ = New Autodesk.Revit.DB.XYZ(dX, dY, friedEnd / 304.8)
                                gswLine = ComponentLib.GeometryClass.CreateLine(upXYZ, downXYZ)
                                ' pg.curve is the vertical segment at the point from beg down to
                                ' friedEnd, in feet. A range of 3000 to 0 gives z from 9.84 to 0.
                                pg.curve = gswLine

                                '吊顶去掉
                                Dim cols As Collection = GetLevelAreaGraphy(wall, poleElem, newPolePts(I), isContainVerticalGirder, 1, graphy, colCrossGirder, colCrossFloor, colCrossQWall, colCrossMCD, colCrossTWall)
                                ' The result is a Collection of Collections, each holding
                                ' LevelAreaGraphy items. Each inner collection is treated as one
                                ' candidate group for test2.
                                Dim ptAreaGraphys As Collection = OrderAreaGraphysByElevation(cols)
                                If Not ptAreaGraphys Is Nothing AndAlso ptAreaGraphys.Count > 0 Then
                                    For Each poleCols As Collection In ptAreaGraphys
                                        ' Empty groups are skipped, so test2 never gets an empty
                                        ' candidate set.
                                        If poleCols.Count = 0 Then
                                            Continue For
                                        End If
                                        ' Each group is copied into OverObjClass items, the form
                                        ' test2 takes.
                                        Dim CC1 As Collection = New Collection
                                        ' Element-less items get id 0 so they can still be
                                        ' compared by elevation.
                                        For Each ccl As LevelAreaGraphy In poleCols
                                            Dim dsg1 As CptLib.OverObjClass = New CptLib.OverObjClass
                                            dsg1.obj = ccl.areaGraphy
                                            ' CInt rounds to the nearest integer, and halves go to
                                            ' the even value, so 2999.5 becomes 3000 and 2998.5
                                            ' becomes 2998.
                                            dsg1.upHeight = CInt(ccl.upheight)
                                            dsg1.downHeight = CInt(ccl.downheight)
                                            If ccl.elem Is Nothing Then
                                                dsg1.id = 0
                                            Else
                                                dsg1.id = ccl.elem.Id.IntegerValue
                                            End If
                                            CC1.Add(dsg1)
                                        Next
                                        Dim dsg As CptLib.OverObjClass = Nothing
                                        ' test2 picks at most one object from this elevation group
                                        ' for the point. When it leaves dsg as Nothing, the group
                                        ' deducts nothing.
                                        test2(pg.pt, targetLayersO, targetLayersT, targetLayersMat, CC1, dsg)

                                        If Not dsg Is Nothing Then
                                            Dim dsStyle As Integer = 0
                                            ' A deduction is made only when the picked object's
                                            ' range overlaps beg..friedEnd. The dsStyle value from
                                            ' IsCross goes into the bucket matching the class
                                            ' name. girderQZName is matched here although it is
                                            ' not in targetLayersO. A name that matches no bucket
                                            ' adds nothing, but its id is still recorded.
                                            If IsCross(beg, friedEnd, CInt(dsg.upHeight), CInt(dsg.downHeight), dsStyle) Then
                                                ' The class name comes from the element fetched by
                                                ' dsg.id. It alone decides which bucket on pg
                                                ' receives dsStyle.
                                                Dim CName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(dsg.id)), m_doc)
                                                If CName = QTGSComponentName.girderSlabName OrElse CName = QTGSComponentName.girderSlabName1 OrElse CName = QTGSComponentName.girderNiZaoName OrElse CName = QTGSComponentName.girderSlabName2 OrElse CName = QTGSComponentName.girderQZName Then
                                                    pg.girderHeight += dsStyle
                                                ElseIf CName = QTGSComponentName.boardName Then
                                                    pg.boardHeight += dsStyle
                                                ElseIf CName = QTGSComponentName.floorName OrElse CName = QTGSComponentName.floorPanelName OrElse CName = QTGSComponentName.floorZLGName OrElse CName = QTGSComponentName.floorGJBName OrElse CName = QTGSComponentName.floorYTBName OrElse CName = QTGSComponentName.floorZLBName Then
                                                    pg.MCDHeight += dsStyle
                                                ElseIf CName = QTGSComponentName.twallName1 OrElse CName = QTGSComponentName.twallName2 Then
                                                    pg.tWallHeight += dsStyle
                                                End If
                                                ' col3DCheckId is keyed by the id string. Checking
                                                ' Contains first is needed because Collection.Add
                                                ' throws on a duplicate key. An object with no
                                                ' element is stored under id 0.
                                                If Not col3DCheckId.Contains(dsg.id.ToString) Then
                                                    col3DCheckId.Add((dsg.id), dsg.id.ToString)
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                ' This check sits inside the point loop, so a column's id is
                                ' recorded only when the column produced at least one point. The
                                ' Contains test keeps it to one entry however many points there
                                ' are.
                                If Not col3DCheckId.Contains(poleElem.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add((poleElem.Id.IntegerValue), poleElem.Id.IntegerValue.ToString)
                                End If
                                ' Column points are added before crossing-wall points.
                                colGswInfo.Add(pg)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' The crossing-wall pass starts here. Its points are tested against cutObjs, so it must
        ' run after the column pass.
        If Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count <> 0 Then
            For Each twallElem As Autodesk.Revit.DB.Element In colCrossTWall
                ' Here h and h1 are Double. They are converted to Integer by CInt only for the
                ' overlap test and when beg and friedEnd are set.
                Dim h As Double = 0
                Dim h1 As Double = 0
                ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, twallElem, h, h1)
                Dim intersectResult As Integer = 0
                ' The overlap test uses the Double heights truncated by CInt. The range is then
                ' clamped to the wall band. For example, a crossing wall from 0 to 3600 against a
                ' band of 0 to 3000 gives beg = 3000.
                If BaseGraphy.IsCross(Me.upheight, Me.downHeight, CInt(h), CInt(h1), intersectResult) Then
                    ' Clamping happens only in this pass. A crossing wall's range never reaches
                    ' past the wall band, but a column's range can.
                    If h > Me.upheight Then
                        h = Me.upheight
                    End If
                    If h1 < Me.downHeight Then
                        h1 = Me.downHeight
                    End If
                    '获取边线相交点
                    Dim col As Collection = GetWallSideObj(twallElem, False)
                    ' If no side lines come back, this crossing wall gives no points, and its id
                    ' is not recorded.
                    If Not col Is Nothing Then
                        Dim newPolePts() As CadLib.PointDouble = Nothing
                        For Each gb As CadLib.GraphicsBlock In col
                            Dim sp As CadLib.PointDouble = New CadLib.PointDouble, ep As CadLib.PointDouble = New CadLib.PointDouble()
                            gb.GetBegEndPoint(sp, ep)
                            ' The parallel and endpoint logic matches the column pass, but there
                            ' are no visibility flags here, so every qualifying end is offered.
                            If GraphicsMathLib.ComponentMath.IsParallel(sp, ep, pole1_pt1, pole1_pt2) Then
                                If (GraphicsMathLib.ComponentMath.IsOnSect(sp, pole1_pt1, pole1_pt2) AndAlso GraphicsMathLib.ComponentMath.IsOnSect(ep, pole1_pt1, pole1_pt2)) Then
                                    If GraphicsMathLib.ComponentMath.IsSamePoint(sp, pole1_pt1) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(sp, pole1_pt2) Then
                                        GetPolePtOnSect(ep, newPolePts)
                                    ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(ep, pole1_pt1) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(ep, pole1_pt2) Then
                                        GetPolePtOnSect(sp, newPolePts)
                                    Else
                                        GetPolePtOnSect(sp, newPolePts)
                                        GetPolePtOnSect(ep, newPolePts)
                                    End If
                                ElseIf GraphicsMathLib.ComponentMath.IsOnSect(sp, pole1_pt1, pole1_pt2) Then
                                    GetPolePtOnSect(sp, newPolePts)
                                ElseIf GraphicsMathLib.ComponentMath.IsOnSect(ep, pole1_pt1, pole1_pt2) Then
                                    GetPolePtOnSect(ep, newPolePts)
                                End If
                                If (GraphicsMathLib.ComponentMath.IsOnSect(sp, pole2_pt1, pole2_pt2) AndAlso GraphicsMathLib.ComponentMath.IsOnSect(ep, pole2_pt1, pole2_pt2)) Then
                                    If GraphicsMathLib.ComponentMath.IsSamePoint(sp, pole2_pt1) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(sp, pole2_pt2) Then
                                        GetPolePtOnSect(ep, newPolePts)
                                    ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(ep, pole2_pt1) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(ep, pole2_pt2) Then
                                        GetPolePtOnSect(sp, newPolePts)
                                    Else
                                        GetPolePtOnSect(sp, newPolePts)
                                        GetPolePtOnSect(ep, newPolePts)
                                    End If
                                ElseIf GraphicsMathLib.ComponentMath.IsOnSect(sp, pole2_pt1, pole2_pt2) Then
                                    GetPolePtOnSect(sp, newPolePts)
                                ElseIf GraphicsMathLib.ComponentMath.IsOnSect(ep, pole2_pt1, pole2_pt2) Then
                                    GetPolePtOnSect(ep, newPolePts)
                                End If
                            End If
                        Next
                        If Not newPolePts Is Nothing Then
                            For I = 0 To newPolePts.Length - 1
                                '保存柱的最后一个点及与墙体组合
                                Dim pg As New PoleWallGswInfo
                                pg.pt = newPolePts(I)
                                ' beg and friedEnd start from the clamped range. CInt rounds, so a
                                ' clamped value of 2999.6 gives 3000.
                                Dim beg As Integer = CInt(h)
                                Dim friedEnd As Integer = CInt(h1)
                                Dim dX As Double = pg.pt.X / 304.8
                                Dim dY As Double = pg.pt.Y / 304.8
                                Dim upXYZ As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(dX, dY, Me.upheight / 304.8 + 10) 'H
                                Dim downXYZ As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(dX, dY, Me.downHeight / 304.8 - 10) ' 0
                                Dim gswLine As Autodesk.Revit.DB.Line = ComponentLib.GeometryClass.CreateLine(upXYZ, downXYZ)

                                '排除保温层
                                GetGSWUpDownHeight(wallSolid, gswLine, beg, friedEnd)
                                pg.height = beg - friedEnd
                                upXYZ = New Autodesk.Revit.DB.XYZ(dX, dY, beg / 304.8)
                                downXYZ = New Autodesk.Revit.DB.XYZ(dX, dY, friedEnd / 304.8)
                                gswLine = ComponentLib.GeometryClass.CreateLine(upXYZ, downXYZ)
                                pg.curve = gswLine
                                '吊顶去掉
                                If Not cutObjs Is Nothing Then
                                    ' A crossing-wall point is dropped when it lies inside or on
                                    ' the outline of any column footprint gathered in the column
                                    ' pass, so a spot already counted for a column is not counted
                                    ' again. This only works because the column pass runs first
                                    ' and fills cutObjs.
                                    Dim I10 As Integer = 0
                                    Dim count10 As Integer = cutObjs.Length - 1
                                    For I10 = 0 To count10
                                        If GraphicsMathLib.LayerObjectClass.IsVisible(cutObjs(I10), newPolePts(I)) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(cutObjs(I10), newPolePts(I)) Then
                                            Exit For
                                        End If
                                    Next
                                    ' I10 stays below cutObjs.Length only when the loop left
                                    ' through Exit For. With three footprints and a hit on the
                                    ' second, I10 is 1 and the point is skipped. With no hit, I10
                                    ' ends at 3 and the point is kept.
                                    If I10 < cutObjs.Length Then

                                        ' Continue For moves on to the next point. No record is
                                        ' added, and the crossing wall's id is not recorded for
                                        ' this point.
                                        Continue For
                                    End If
                                End If

                                ' Nothing goes in the last slot here, where the column pass passed
                                ' colCrossTWall.
                                Dim cols As Collection = GetLevelAreaGraphy(wall, twallElem, newPolePts(I), isContainVerticalGirder, 1, graphy, colCrossGirder, colCrossFloor, colCrossQWall, colCrossMCD, Nothing)
                                Dim ptAreaGraphys As Collection = OrderAreaGraphysByElevation(cols)
                                If Not ptAreaGraphys Is Nothing AndAlso ptAreaGraphys.Count > 0 Then
                                    For Each poleCols As Collection In ptAreaGraphys
                                        If poleCols.Count = 0 Then
                                            Continue For
                                        End If
                                        Dim CC1 As Collection = New Collection
                                        For Each ccl As LevelAreaGraphy In poleCols
                                            Dim dsg1 As CptLib.OverObjClass = New CptLib.OverObjClass
                                            dsg1.obj = ccl.areaGraphy
                                            dsg1.upHeight = CInt(ccl.upheight)
                                            dsg1.downHeight = CInt(ccl.downheight)
                                            If ccl.elem Is Nothing Then
                                                dsg1.id = 0
                                            Else
                                                dsg1.id = ccl.elem.Id.IntegerValue
                                            End If
                                            CC1.Add(dsg1)
                                        Next
                                        Dim dsg As CptLib.OverObjClass = Nothing
                                        ' test2 receives the same three name collections as in the
                                        ' column pass, so candidates are picked by the same rules.
                                        test2(pg.pt, targetLayersO, targetLayersT, targetLayersMat, CC1, dsg)

                                        If Not dsg Is Nothing Then
                                            Dim dsStyle As Integer = 0
                                            ' Deductions are measured against beg..friedEnd after
                                            ' GetGSWUpDownHeight has adjusted them, not against
                                            ' the clamped h..h1.
                                            If IsCross(beg, friedEnd, CInt(dsg.upHeight), CInt(dsg.downHeight), dsStyle) Then
                                                Dim CName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(dsg.id)), m_doc)
                                                If CName = QTGSComponentName.girderSlabName OrElse CName = QTGSComponentName.girderSlabName1 OrElse CName = QTGSComponentName.girderNiZaoName OrElse CName = QTGSComponentName.girderSlabName2 OrElse CName = QTGSComponentName.girderQZName Then
                                                    pg.girderHeight += dsStyle
                                                ElseIf CName = QTGSComponentName.boardName Then
                                                    pg.boardHeight += dsStyle
                                                ElseIf CName = QTGSComponentName.floorName OrElse CName = QTGSComponentName.floorPanelName OrElse CName = QTGSComponentName.floorZLGName OrElse CName = QTGSComponentName.floorGJBName OrElse CName = QTGSComponentName.floorYTBName OrElse CName = QTGSComponentName.floorZLBName Then
                                                    pg.MCDHeight += dsStyle
                                                ElseIf CName = QTGSComponentName.twallName1 OrElse CName = QTGSComponentName.twallName2 Then
                                                    pg.tWallHeight += dsStyle
                                                End If
                                                If Not col3DCheckId.Contains(dsg.id.ToString) Then
                                                    col3DCheckId.Add((dsg.id), dsg.id.ToString)
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                ' The crossing wall's id is added only for points that survived
                                ' the footprint filter. If every point was skipped, the id is
                                ' never recorded.
                                If Not col3DCheckId.Contains(twallElem.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add((twallElem.Id.IntegerValue), twallElem.Id.IntegerValue.ToString)
                                End If
                                colGswInfo.Add(pg)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        Dim gswLen As Double = 0
        ' gswLen starts at 0 and is filled by ReturnPoleWallGSWFormula along with the formula and
        ' curves.
        formula = ReturnPoleWallGSWFormula(colGswInfo, gswLen, listCurve)
        ' The return value is whatever ReturnPoleWallGSWFormula left in gswLen. If both passes
        ' produced no records, colGswInfo is empty when it is handed over.
        Return gswLen
    End Function

End Class
