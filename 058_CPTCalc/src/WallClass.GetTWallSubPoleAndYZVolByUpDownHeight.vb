' Works out how much of a wall's plan area is taken up by components that cross it within the
' wall's height range, and adds those areas into accumulators the caller passes by reference. Each
' component set is filtered by vertical overlap and by plan overlap with the wall's area shape.
' Each component that passes is wrapped as an OverObjClass entry in objParam, tagged with a
' priority. The entries are grouped by OrderAreaGraphysByElevation1 and cut against the wall shape
' through GetOverObjWithoutRepeat, so overlapping components are not counted twice. Each covered
' piece is added to a total chosen by its priority and class name, its id goes into colSubVolPole
' and col3DCheckId, and its shape is appended to PoleObjs.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADLib
Imports CptLib
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports LockClass
Imports LockClass.UseLock
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' The accumulators are only ever added to here, so the caller must zero them before a first
    ''' call. What they gather is area times the type1 factor from IsCross, not a height-based
    ''' volume. Wall heights are compared as integers rounded with CInt.
    ''' </summary>
    Private Sub GetTWallSubPoleAndYZVol(ByVal wallUpheight As Double, ByVal wallDownheight As Double,
                                        ByVal colCrossYZL As Collection, ByVal colCrossPole As Collection,
                                        ByVal colCrossMCD As Collection, ByVal colCrossRFQPole As List(Of PoleInfo),
                                        ByVal colCrossHJD As Collection, ByRef PoleObjs() As GraphicsBlock,
                                        ByRef yzlVol As Double, ByRef poleVol As Double, ByRef rfqPoleVol As Double,
                                        ByRef hjdVol As Double, ByRef objParam As Collection,
                                        ByRef col3DCheckId As Collection,
                                        ByRef yzqVol As Double, ByVal colCrossYZQ As Collection,
                                        ByRef yzbVol As Double, ByVal colCrossYZB As Collection,
                                        ByRef yzneqVol As Double, ByRef yzzVol As Double, ByVal colCrossYZZ As Collection)
        ' objParam is ByRef and is appended to, so a caller may pass Nothing. Entries already in
        ' it join the ordering and cutting below alongside the new ones.
        If objParam Is Nothing Then
            objParam = New Collection
        End If
        ' Work starts only when at least one of the listed sets holds items. colCrossMCD is not in
        ' this test, so MCD components on their own never reach the cutting step.
        If (Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count <> 0) OrElse (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) OrElse (Not colCrossRFQPole Is Nothing AndAlso colCrossRFQPole.Count <> 0) OrElse (Not colCrossHJD Is Nothing AndAlso colCrossHJD.Count <> 0) OrElse (Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count <> 0) OrElse (Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count <> 0) OrElse (Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count <> 0) Then
            ' The wall's plan area shape, built from curEle and CurGraphy, is what every component
            ' is tested and cut against. When it cannot be built, nothing is added to any total.
            Dim mwallArea As GraphicsBlock = GetWallGraphy(curEle, CurGraphy)
            If Not mwallArea Is Nothing Then
                ' Each pole must pass four filters in order: height overlap, a shape from
                ' GetComponentAreaGraphy, a positive area, and plan overlap with the wall. Any
                ' failure skips only that pole.
                If Not colCrossPole Is Nothing Then '收集柱子，记录构件信息和原始面积图元
                    For Each ele As Element In colCrossPole
                        Dim judge1 As New Judgement
                        Dim beginHeight As Integer = 0
                        Dim endHeight As Integer = 0
                        ' Fills beginHeight and endHeight as integers; they are stored unchanged
                        ' as the entry's upHeight and downHeight.
                        GetPoleAbsoluteUDHeight(m_doc, ele, beginHeight, endHeight)
                        Dim type1 As Integer = 0
                        ' This range check uses the class members upheight and downHeight, not the
                        ' wallUpheight and wallDownheight parameters. type1 is not used here; it
                        ' is worked out again for each piece later.
                        If Not IsCross(upheight, downHeight, beginHeight, endHeight, type1) Then
                            Continue For
                        End If
                        Dim areaobj As GraphicsBlock = Nothing
                        If Not GetComponentAreaGraphy(m_doc, m_app, ele, areaobj) Then
                            Continue For
                        End If
                        ' A shape with zero or negative area could add nothing to a total, so it
                        ' is dropped before the overlap test.
                        If areaobj Is Nothing OrElse areaobj.CalcArea() <= 0 Then
                            Continue For
                        End If
                        If Not OverlayClass.IsOverGraphy1(areaobj, mwallArea) Then
                            Continue For
                        End If
                        Dim cpobj As OverObjClass = New OverObjClass
                        cpobj.obj = areaobj
                        cpobj.id = ele.Id.IntegerValue
                        cpobj.upHeight = beginHeight
                        cpobj.downHeight = endHeight
                        ' Priority 3 marks a pole entry, and the same number selects the poleVol
                        ' branch when pieces are summed below.
                        cpobj.priority = 3
                        objParam.Add(cpobj) '将柱子信息以面积图元和构件ID方式记录在OverObjClass中
                    Next
                End If
                If Not colCrossMCD Is Nothing Then '收集目次带，记录构件信息和原始面积图元
                    For Each ele As Element In colCrossMCD
                        Dim beginHeight As Integer = 0
                        Dim endHeight As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetComponentClassName(ele, m_doc, g.sh("目次带"))
                        ' Same filter chain as for the poles, but the heights come from
                        ' GetMCDRealUDHeight.
                        ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, ele, beginHeight, endHeight)
                        Dim type1 As Integer = 0
                        If Not IsCross(upheight, downHeight, beginHeight, endHeight, type1) Then
                            Continue For
                        End If
                        Dim areaobj As GraphicsBlock = Nothing
                        If Not GetComponentAreaGraphy(m_doc, m_app, ele, areaobj) Then
                            Continue For
                        End If
                        If areaobj Is Nothing OrElse areaobj.CalcArea() <= 0 Then
                            Continue For
                        End If
                        If Not OverlayClass.IsOverGraphy1(areaobj, mwallArea) Then
                            Continue For
                        End If
                        Dim cpobj As OverObjClass = New OverObjClass
                        cpobj.obj = areaobj
                        cpobj.id = ele.Id.IntegerValue
                        cpobj.upHeight = beginHeight
                        cpobj.downHeight = endHeight
                        ' No summing branch below handles priority 2, so these entries feed no
                        ' total. They still take part in the cutting, and their pieces still have
                        ' their ids recorded and their shapes appended to PoleObjs.
                        cpobj.priority = 2
                        objParam.Add(cpobj) '将带信息以面积图元和构件ID方式记录在OverObjClass中
                    Next
                End If
                ' These are PoleInfo records that already carry heights, id and area shape, so no
                ' element lookup or shape building is needed.
                If Not colCrossRFQPole Is Nothing Then '收集柱子，记录构件信息和原始面积图元
                    For Each pInfo As PoleInfo In colCrossRFQPole
                        Dim judge1 As New Judgement
                        ' CInt rounds the stored Double heights to the nearest integer, with
                        ' halves going to the even neighbour: 1200.5 becomes 1200 and 1201.5
                        ' becomes 1202.
                        Dim beginHeight As Integer = CInt(pInfo.upHeight)
                        Dim endHeight As Integer = CInt(pInfo.downHeight)
                        Dim type1 As Integer = 0
                        If Not IsCross(upheight, downHeight, beginHeight, endHeight, type1) Then
                            Continue For
                        End If
                        Dim areaobj As GraphicsBlock = pInfo.areaObj
                        If areaobj Is Nothing OrElse areaobj.CalcArea() <= 0 Then
                            Continue For
                        End If
                        If Not OverlayClass.IsOverGraphy1(areaobj, mwallArea) Then
                            Continue For
                        End If
                        Dim cpobj As OverObjClass = New OverObjClass
                        cpobj.obj = areaobj
                        cpobj.id = pInfo.id
                        cpobj.upHeight = beginHeight
                        cpobj.downHeight = endHeight
                        ' Priority 4 sends the covered pieces to rfqPoleVol rather than poleVol.
                        cpobj.priority = 4
                        objParam.Add(cpobj) '将柱子信息以面积图元和构件ID方式记录在OverObjClass中
                    Next
                End If
                ' GoTo continueFor1 jumps to the label at the end of the loop body and works as
                ' Continue For. Only elements whose class name equals the g.sh value checked below
                ' are kept.
                If Not colCrossHJD Is Nothing AndAlso colCrossHJD.Count > 0 Then '收集坡口焊道，记录构件信息和原始面积图元
                    For Each ele As Element In colCrossHJD
                        Dim className As String = GetComponentClassName(ele, m_doc, g.sh("目次带"))
                        If className <> g.sh("防火墙") Then
                            GoTo continueFor1
                        End If
                        Dim beginHeight As Double = 0
                        Dim endHeight As Double = 0
                        ' A FilledRegion is given the wall's own height range. Other elements read
                        ' theirs from GetComponentElevation as Doubles.
                        If TypeOf ele Is FilledRegion Then
                            beginHeight = wallUpheight
                            endHeight = wallDownheight
                        Else
                            GetComponentElevation(m_doc, ele, beginHeight, endHeight)
                        End If
                        Dim type1 As Integer = 0
                        ' Here the component range comes first and the wall range second, the
                        ' reverse of the order in the other sets' calls.
                        If Not IsCross(CInt(beginHeight), CInt(endHeight), CInt(wallUpheight), CInt(wallDownheight), type1) Then
                            GoTo continueFor1
                        End If
                        Dim areaobj As GraphicsBlock = Nothing
                        ' The shape comes from GetUpGraphy, and unlike the other sets its area is
                        ' not checked for being positive.
                        areaobj = GetUpGraphy(m_doc, m_app, ele)
                        If areaobj Is Nothing Then
                            GoTo continueFor1
                        End If
                        ' A FilledRegion is accepted without any plan test. Any other element must
                        ' lie fully inside the wall shape, a stricter rule than the partial
                        ' overlap used for the other sets.
                        If TypeOf ele Is FilledRegion OrElse LayerObjectClass.IsFullContain(mwallArea, areaobj) Then
                            Dim cpobj As OverObjClass = New OverObjClass
                            cpobj.obj = areaobj
                            cpobj.id = ele.Id.IntegerValue
                            cpobj.upHeight = CInt(beginHeight)
                            cpobj.downHeight = CInt(endHeight)
                            cpobj.priority = 5
                            objParam.Add(cpobj) '将坡口焊道信息以面积图元和构件ID方式记录在OverObjClass中
                        End If
continueFor1:
                    Next
                End If
                ' The solid-based loops below share one pattern. Each builds the solid, takes its
                ' vertical extent in millimetres and tests it against the wall range. It then uses
                ' the solid's lowest bottom face as the plan shape.
                If Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count > 0 Then
                    For Each ele As Element In colCrossYZZ
                        Dim mSolid As Solid = GetYZZSolid(ele)
                        If mSolid Is Nothing Then Continue For
                        Dim mBox As BoundingBoxXYZ = mSolid.GetBoundingBox
                        ' Revit reports lengths in feet, and 304.8 converts them to millimetres.
                        ' The box is local to its Transform, so the origin's Z is added to give
                        ' model heights. Example: Max.Z of 2 ft with origin Z of 1 ft gives CInt(3
                        ' × 304.8) = 914.
                        Dim maxZ As Integer = CInt((mBox.Max.Z + mBox.Transform.Origin.Z) * 304.8)
                        Dim minZ As Integer = CInt((mBox.Min.Z + mBox.Transform.Origin.Z) * 304.8)
                        Dim type1 As Integer = 0
                        If Not IsCross(CInt(wallUpheight), CInt(wallDownheight), maxZ, minZ, type1) Then Continue For
                        Dim bottomFace As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(mSolid)
                        If bottomFace Is Nothing Then Continue For
                        ' Here the wall shape is passed first and the face second, the reverse of
                        ' the order used for the poles, MCD and PoleInfo sets.
                        If Not OverlayClass.IsOverGraphy1(mwallArea, bottomFace) Then Continue For
                        Dim cpobj As New OverObjClass
                        cpobj.obj = bottomFace
                        cpobj.upHeight = maxZ
                        cpobj.downHeight = minZ
                        cpobj.id = ele.Id.IntegerValue
                        ' Priority 1 entries are split into totals later by class name, not by the
                        ' collection they came from.
                        cpobj.priority = 1 '优先级按一般构件来
                        objParam.Add(cpobj) '将盈亏土信息以面积图元和构件ID方式记录在OverObjClass中
                    Next
                End If
                ' Same pattern with GetYZLSolid; which total the pieces reach is again decided by
                ' class name below.
                If Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count > 0 Then
                    For Each ele As Element In colCrossYZL
                        Dim mSolid As Solid = GetYZLSolid(ele)
                        If mSolid Is Nothing Then Continue For
                        Dim mBox As BoundingBoxXYZ = mSolid.GetBoundingBox
                        Dim maxZ As Integer = CInt((mBox.Max.Z + mBox.Transform.Origin.Z) * 304.8)
                        Dim minZ As Integer = CInt((mBox.Min.Z + mBox.Transform.Origin.Z) * 304.8)
                        Dim type1 As Integer = 0
                        If Not IsCross(CInt(wallUpheight), CInt(wallDownheight), maxZ, minZ, type1) Then Continue For
                        Dim bottomFace As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(mSolid)
                        If bottomFace Is Nothing Then Continue For
                        If Not OverlayClass.IsOverGraphy1(mwallArea, bottomFace) Then Continue For
                        Dim cpobj As New OverObjClass
                        cpobj.obj = bottomFace
                        cpobj.upHeight = maxZ
                        cpobj.downHeight = minZ
                        cpobj.id = ele.Id.IntegerValue
                        cpobj.priority = 1 '优先级按一般构件来
                        objParam.Add(cpobj) '将盈亏土信息以面积图元和构件ID方式记录在OverObjClass中
                    Next
                End If
                ' Same pattern with GetYZBSolid.
                If Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count > 0 Then
                    For Each ele As Element In colCrossYZB
                        Dim mSolid As Solid = GetYZBSolid(ele)
                        If mSolid Is Nothing Then Continue For
                        Dim mBox As BoundingBoxXYZ = mSolid.GetBoundingBox
                        Dim maxZ As Integer = CInt((mBox.Max.Z + mBox.Transform.Origin.Z) * 304.8)
                        Dim minZ As Integer = CInt((mBox.Min.Z + mBox.Transform.Origin.Z) * 304.8)
                        Dim type1 As Integer = 0
                        If Not IsCross(CInt(wallUpheight), CInt(wallDownheight), maxZ, minZ, type1) Then Continue For
                        Dim bottomFace As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(mSolid)
                        If bottomFace Is Nothing Then Continue For
                        If Not OverlayClass.IsOverGraphy1(mwallArea, bottomFace) Then Continue For
                        Dim cpobj As New OverObjClass
                        cpobj.obj = bottomFace
                        cpobj.upHeight = maxZ
                        cpobj.downHeight = minZ
                        cpobj.id = ele.Id.IntegerValue
                        cpobj.priority = 1 '优先级按一般构件来
                        objParam.Add(cpobj) '将盈亏土信息以面积图元和构件ID方式记录在OverObjClass中
                    Next
                End If
                If Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count > 0 Then
                    For Each ele As Element In colCrossYZQ
                        ' Same pattern with GetYZQSolid.
                        Dim mSolid As Solid = GetYZQSolid(ele)
                        If mSolid Is Nothing Then Continue For
                        Dim mBox As BoundingBoxXYZ = mSolid.GetBoundingBox
                        Dim maxZ As Integer = CInt((mBox.Max.Z + mBox.Transform.Origin.Z) * 304.8)
                        Dim minZ As Integer = CInt((mBox.Min.Z + mBox.Transform.Origin.Z) * 304.8)
                        Dim type1 As Integer = 0
                        If Not IsCross(CInt(wallUpheight), CInt(wallDownheight), maxZ, minZ, type1) Then Continue For
                        Dim bottomFace As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(mSolid)
                        If bottomFace Is Nothing Then Continue For
                        If Not OverlayClass.IsOverGraphy1(mwallArea, bottomFace) Then Continue For
                        Dim cpobj As New OverObjClass
                        cpobj.obj = bottomFace
                        cpobj.upHeight = maxZ
                        cpobj.downHeight = minZ
                        cpobj.id = ele.Id.IntegerValue
                        cpobj.priority = 1 '优先级按一般构件来
                        objParam.Add(cpobj) '将盈亏土信息以面积图元和构件ID方式记录在OverObjClass中
                    Next
                End If
                ' colCrossYZQ is walked a second time with GetYZQBWSolid. One element can
                ' therefore add two priority 1 entries with the same id, one for each solid.
                If Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count > 0 Then
                    For Each ele As Element In colCrossYZQ
                        Dim mSolid As Solid = GetYZQBWSolid(ele)
                        If mSolid Is Nothing Then Continue For
                        Dim mBox As BoundingBoxXYZ = mSolid.GetBoundingBox
                        Dim maxZ As Integer = CInt((mBox.Max.Z + mBox.Transform.Origin.Z) * 304.8)
                        Dim minZ As Integer = CInt((mBox.Min.Z + mBox.Transform.Origin.Z) * 304.8)
                        Dim type1 As Integer = 0
                        If Not IsCross(CInt(wallUpheight), CInt(wallDownheight), maxZ, minZ, type1) Then Continue For
                        Dim bottomFace As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(mSolid)
                        If bottomFace Is Nothing Then Continue For
                        If Not OverlayClass.IsOverGraphy1(mwallArea, bottomFace) Then Continue For
                        Dim cpobj As New OverObjClass
                        cpobj.obj = bottomFace
                        cpobj.upHeight = maxZ
                        cpobj.downHeight = minZ
                        cpobj.id = ele.Id.IntegerValue
                        cpobj.priority = 1 '优先级按一般构件来
                        objParam.Add(cpobj) '将盈亏土信息以面积图元和构件ID方式记录在OverObjClass中
                    Next
                End If


                ' Each item returned is itself a Collection of OverObjClass entries, which is what
                ' the loop below expects.
                Dim objParamList As Collection = OrderAreaGraphysByElevation1(objParam)
                ' The wall becomes an OverObjClass with its rounded height range and its own id,
                ' and every group is cut against it.
                Dim wallOverObj As New OverObjClass
                wallOverObj.obj = mwallArea
                wallOverObj.upHeight = CInt(wallUpheight)
                wallOverObj.downHeight = CInt(wallDownheight)
                wallOverObj.id = curEle.Id.IntegerValue
                If Not objParamList Is Nothing AndAlso objParamList.Count > 0 Then
                    For Each objSubParam As Collection In objParamList
                        Dim colOver As Collection = Nothing
                        '对墙体图元组进行挖减，返回被这个矩形覆盖的图元的OverObjClass信息，这里的图元是用于做构件面积的面积图元，并非用于显示的图元
                        GetOverObjWithoutRepeat(wallOverObj, objSubParam, colOver)
                        If Not colOver Is Nothing AndAlso colOver.Count > 0 Then
                            For Each cpobj As OverObjClass In colOver
                                ' Pieces with an id of 0 are skipped, so they never reach the
                                ' totals, the id collections or PoleObjs.
                                If Not IsDBNull(cpobj.id) AndAlso cpobj.id <> 0 Then
                                    Dim type1 As Integer = 0
                                    ' type1 is worked out again from the piece's heights against
                                    ' the wall's, and it multiplies each area added below. For
                                    ' example, a piece of area 0.4 with type1 equal to 1 adds 0.4
                                    ' to its total.
                                    If IsCross(CInt(wallUpheight), CInt(wallDownheight), cpobj.upHeight, cpobj.downHeight, type1) Then
                                        ' The class name is looked up for every piece, though only
                                        ' priority 1 uses it. A priority 1 piece whose class name
                                        ' matches none of the g.sh values below adds to no total.
                                        Dim compClassName As String = GetComponentClassName(m_doc.GetElement(New ElementId(cpobj.id)), m_doc, g.sh("目次带"))
                                        If cpobj.priority = 3 Then '此时的OverObjClass信息代表的是一个柱子信息
                                            poleVol += cpobj.obj.CalcArea * type1 '计算此时柱子面积
                                        ElseIf cpobj.priority = 4 Then
                                            rfqPoleVol += cpobj.obj.CalcArea * type1 '计算此时柱子面积
                                        ElseIf cpobj.priority = 5 Then '此时的OverObjClass信息代表的是一个坡口焊道信息
                                            hjdVol += cpobj.obj.CalcArea * type1 '计算此时坡口焊道面积
                                        ElseIf cpobj.priority = 1 Then
                                            If compClassName = g.sh("盈土") Then
                                                yzlVol += cpobj.obj.CalcArea * type1
                                            ElseIf compClassName = g.sh("碳化硅盈土") OrElse compClassName = g.sh("碳化硅亏土") Then
                                                yzqVol += cpobj.obj.CalcArea * type1
                                            ElseIf compClassName = g.sh("玻璃盈土") Then
                                                yzbVol += cpobj.obj.CalcArea * type1
                                            ElseIf compClassName = g.sh("钕铁硼盈土") Then
                                                yzneqVol += cpobj.obj.CalcArea * type1
                                            ElseIf compClassName = g.sh("石墨") Then
                                                yzzVol += cpobj.obj.CalcArea * type1
                                            End If
                                        End If
                                        ' VB Collection.Add raises an error on a duplicate key, so
                                        ' Contains on the string id guards both id sets, and each
                                        ' id is stored once. colSubVolPole is not declared in this
                                        ' method, so its contents outlive this call.
                                        If Not colSubVolPole.Contains(CStr(cpobj.id)) Then
                                            colSubVolPole.Add(cpobj.id, CStr(cpobj.id))
                                        End If
                                        If Not col3DCheckId.Contains(CStr(cpobj.id)) Then
                                            col3DCheckId.Add(cpobj.id, CStr(cpobj.id))
                                        End If
                                        ' PoleObjs grows by one slot per piece, whatever the
                                        ' piece's priority, not only for poles.
                                        If PoleObjs Is Nothing Then
                                            ReDim PoleObjs(0)
                                        Else
                                            ' The old Length is used as the new upper bound, and
                                            ' Preserve keeps the earlier items. Example: an array
                                            ' of length 2 gets bounds 0 to 2.
                                            ReDim Preserve PoleObjs(PoleObjs.Length)
                                        End If
                                        ' The new piece goes into the slot just added, for example
                                        ' index 2 after growing from length 2.
                                        PoleObjs(PoleObjs.Length - 1) = cpobj.obj
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        End If
    End Sub

End Class
