' Works out how much of the nearby walls, poles and several YZZ, YZL, YZQ and YZB component kinds
' overlap one pole in plan and in height, and adds area-times-overlap totals for each kind.
' GetPoleWallVolume drives the work. It asks GetLevelAreaGraphyWithWallAndpole for every candidate
' element whose height range meets the host's and whose 2D outline overlaps the host outline. It
' then groups those hits with OrderAreaGraphysByElevation and passes each group, together with the
' pole's own footprint, to GetOverObjWithoutRepeat. The pieces that come back are classified by
' component class name and summed into the ByRef totals, while col3DCheckId collects the id of
' every element that counted. Heights are compared as whole millimetres taken from Revit's
' internal feet, and both methods read the model through the shared m_doc field.
Imports System.Windows.Forms.Application
Imports Autodesk.Revit
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices

Imports CADLib
Imports System.Convert
Imports ElevationLib
Imports CptLib
Imports GraphicsMathLib
Imports RevitGeometryLib
Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "电杆突出墙面的工作面积计算"

    '计算一个电杆周围墙体的体积
    Private Sub GetPoleWallVolume(ByVal pole As Element, ByVal poleAreaGraphy As GraphicsBlock,
                                  ByVal abUpheight As Double, ByVal abDownheight As Double,
                                  ByVal colCrossYZZ As Collection, ByVal colCrossYZL As Collection,
                                  ByVal colCrossYZQ As Collection, ByVal colCrossPole As Collection,
                                  ByVal colCrossTwall As Collection, ByRef poleAndtwallParam As List(Of OverObjClass),
                                  ByRef yzzVol As Double, ByRef yzlVol As Double, ByRef yzqVol As Double,
                                  ByRef poleVol As Double, ByRef twallVol As Double, ByRef col3DCheckId As Collection, ByRef yzbVol As Double,
                                 ByVal colCrossYZB As Collection, ByRef yzneqVol As Double)
        ' Only the pole and wall totals are reset here; yzzVol, yzlVol, yzqVol, yzbVol and
        ' yzneqVol are only ever added to, so whatever the caller passes in is carried forward.
        poleVol = 0
        twallVol = 0

        ' Work happens only when at least one of the six candidate collections holds elements;
        ' with all of them Nothing or empty, col3DCheckId and poleAndtwallParam are left
        ' untouched.
        If (colCrossTwall IsNot Nothing AndAlso colCrossTwall.Count <> 0) OrElse (colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0) OrElse (colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count <> 0) OrElse (colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count <> 0) OrElse (colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0) OrElse (colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count <> 0) Then
            ' These name sets are keyed by the component class name itself and handed to
            ' GetOverObjWithoutRepeat as the window-type, pole-type and wall-type groups;
            ' Collection.Add throws on a duplicate key, so a name must appear only once per set.
            Dim colYZBWK As New Collection()
            colYZBWK.Add(CAD_ElementClass._YZB二维口, CAD_ElementClass._YZB二维口, Nothing, Nothing)
            colYZBWK.Add(CAD_ElementClass._YZB二维玻可开下悬, CAD_ElementClass._YZB二维玻可开下悬, Nothing, Nothing)
            colYZBWK.Add(CAD_ElementClass._YZB二维玻可开上悬, CAD_ElementClass._YZB二维玻可开上悬, Nothing, Nothing)
            colYZBWK.Add(CAD_ElementClass._YZB二维玻可开中轴, CAD_ElementClass._YZB二维玻可开中轴, Nothing, Nothing)
            colYZBWK.Add(CAD_ElementClass._YZB二维玻, CAD_ElementClass._YZB二维玻, Nothing, Nothing)
            colYZBWK.Add(CAD_ElementClass._YZB二维玻防火, CAD_ElementClass._YZB二维玻防火, Nothing, Nothing)

            Dim colPole As New Collection()
            colPole.Add(CAD_ElementClass._YDGC, CAD_ElementClass._YDGC, Nothing, Nothing)
            colPole.Add(CAD_ElementClass._YDMT, CAD_ElementClass._YDMT, Nothing, Nothing)
            colPole.Add(CAD_ElementClass._YDJD, CAD_ElementClass._YDJD, Nothing, Nothing)

            Dim colTwall As New Collection()
            colTwall.Add(CAD_ElementClass._YDTQ, CAD_ElementClass._YDTQ, Nothing, Nothing)
            colTwall.Add(CAD_ElementClass._YDPMT, CAD_ElementClass._YDPMT, Nothing, Nothing)

            ' An xs of 1 keeps the wall branch active inside GetLevelAreaGraphyWithWallAndpole;
            ' the call also replaces poleAndtwallParam with a fresh list of every candidate that
            ' passed the height and outline tests.
            Dim areaInfos As List(Of LevelAreaGraphy) = GetLevelAreaGraphyWithWallAndpole(pole, 1, poleAreaGraphy, colCrossYZZ, colCrossYZL, colCrossYZQ, colCrossPole, colCrossTwall, poleAndtwallParam, colCrossYZB)
            ' Candidates are split into groups by elevation so each group is overlapped against
            ' the pole on its own; a Nothing or empty result leaves every total untouched.
            Dim areaInfosArray As List(Of List(Of LevelAreaGraphy)) = OrderAreaGraphysByElevation(areaInfos)

            If areaInfosArray IsNot Nothing AndAlso areaInfosArray.Count > 0 Then
                ' The pole itself, with the caller's absolute top and bottom, is the reference
                ' object that every group is overlapped against.
                Dim curOverObj As New OverObjClass()
                curOverObj.Obj = poleAreaGraphy
                curOverObj.upHeight = abUpheight
                curOverObj.downHeight = abDownheight
                curOverObj.Id = pole.Id.IntegerValue
                ' Groups are handled independently, so an element that lands in more than one
                ' group can add to a total once per group, though its id is recorded only once.
                For Each areaInfoObjs As List(Of LevelAreaGraphy) In areaInfosArray
                    If areaInfoObjs.Count <> 0 Then

                        '对每个建筑面积的建筑对象遍历统计其工作面积值
                        Dim ToverObjClass As List(Of OverObjClass) = New List(Of OverObjClass)
                        ' Each candidate is wrapped with its outline, its millimetre top and
                        ' bottom, and its element id; the id is what lets the class name be looked
                        ' up again after overlapping.
                        For Each areaInfoObj As LevelAreaGraphy In areaInfoObjs
                            Dim overObj As OverObjClass = New OverObjClass
                            overObj.Obj = areaInfoObj.areaGraphy
                            overObj.upHeight = areaInfoObj.upheight
                            overObj.downHeight = areaInfoObj.downheight
                            overObj.Id = areaInfoObj.elem.Id.IntegerValue
                            ToverObjClass.Add(overObj)
                        Next

                        Dim w_areaIndex As List(Of OverObjClass) = Nothing
                        ' w_areaIndex starts as Nothing and is filled ByRef; only the pieces it
                        ' returns are counted, and Nothing or an empty list means the group adds
                        ' nothing.
                        GetOverObjWithoutRepeat(curOverObj, colYZBWK, colPole, colTwall, Nothing, Nothing, ToverObjClass, w_areaIndex)

                        If w_areaIndex IsNot Nothing AndAlso w_areaIndex.Count > 0 Then
                            For Each w_overObjClass As OverObjClass In w_areaIndex
                                ' A piece with Id 0 carries no element, so it cannot be classified
                                ' and is skipped.
                                If CBool(IsDBNull(w_overObjClass.Id)) = False AndAlso w_overObjClass.Id <> 0 Then
                                    Dim nCross As Integer = 0
                                    ' A piece counts only if its height range meets the pole's
                                    ' abUpheight/abDownheight range; the nCross value filled in by
                                    ' IsCross multiplies the piece's area, so a piece with
                                    ' CalcArea 2 and nCross 3 adds 6 to its total.
                                    If IsCross(abUpheight, abDownheight, w_overObjClass.upHeight, w_overObjClass.downHeight, nCross) Then
                                        ' The class name is read again from the live element by
                                        ' id, so the branch chosen depends on the element's class
                                        ' name and not on which input collection it came from.
                                        Dim sComponentName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(w_overObjClass.Id)), m_doc)

                                        ' Each class name feeds one total: _YDTQ and _YDPMT feed
                                        ' twallVol; _YDGC, _YDMT, _二维包设备 and _YDJD feed poleVol;
                                        ' the _YZB names feed yzzVol, yzlVol, yzqVol, yzbVol and
                                        ' yzneqVol as the branches below show; any other name adds
                                        ' to no total but is still recorded in col3DCheckId.
                                        If sComponentName = CAD_ElementClass._YDTQ OrElse sComponentName = CAD_ElementClass._YDPMT Then
                                            twallVol += w_overObjClass.Obj.CalcArea * nCross
                                        ElseIf sComponentName = CAD_ElementClass._YDGC OrElse sComponentName = CAD_ElementClass._YDMT OrElse sComponentName = CAD_ElementClass._二维包设备 OrElse sComponentName = CAD_ElementClass._YDJD Then
                                            poleVol += w_overObjClass.Obj.CalcArea * nCross
                                        ElseIf sComponentName = CAD_ElementClass._YZB二维口 Then
                                            yzzVol += w_overObjClass.Obj.CalcArea * nCross
                                        ElseIf sComponentName = CAD_ElementClass._YZB二维玻可开下悬 Then
                                            yzlVol += w_overObjClass.Obj.CalcArea * nCross
                                        ElseIf sComponentName = CAD_ElementClass._YZB二维玻可开上悬 OrElse sComponentName = CAD_ElementClass._YZB二维玻可开中轴 Then
                                            yzqVol += w_overObjClass.Obj.CalcArea * nCross
                                        ElseIf sComponentName = CAD_ElementClass._YZB二维玻 Then
                                            yzbVol += w_overObjClass.Obj.CalcArea * nCross
                                        ElseIf sComponentName = CAD_ElementClass._YZB二维玻防火 Then
                                            yzneqVol += w_overObjClass.Obj.CalcArea * nCross
                                        End If

                                        ' Ids are keyed by their string form, so an element that
                                        ' appears in several groups or pieces is recorded once;
                                        ' col3DCheckId must already exist when this runs.
                                        If Not col3DCheckId.Contains(w_overObjClass.Id.ToString) Then
                                            col3DCheckId.Add(w_overObjClass.Id, w_overObjClass.Id.ToString)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    '针对每个区域，获取其相交的墙，柱，立面文字等Graphy和标高信息
    Public Function GetLevelAreaGraphyWithWallAndpole(ByVal host As Element, ByVal xs As Double, ByVal areaGraphy As GraphicsBlock, ByVal colCrossYZZ As Collection, ByVal colCrossYZL As Collection, ByVal colCrossYZQ As Collection, ByVal colCrossPole As Collection, ByVal colCrossTwall As Collection, ByRef poleandtwallParam As List(Of OverObjClass), ByVal colCrossYZB As Collection) As List(Of LevelAreaGraphy)
        ' Both outputs start empty on every call, so poleandtwallParam never keeps entries from an
        ' earlier call.
        Dim areaInfos As List(Of LevelAreaGraphy) = New List(Of LevelAreaGraphy)
        poleandtwallParam = New List(Of OverObjClass)
        ' Returns the empty list at once when no candidate collection has elements, without
        ' reading the host's heights.
        If ((colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0) AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) AndAlso (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0)) Then Return areaInfos
        Dim fatherWall_up As Double = 0
        Dim fatherWall_down As Double = 0
        ' The host's absolute top and bottom come from the pole or wall height helper, chosen by
        ' its class name; a host that Judgement treats as neither keeps 0 for both, and every
        ' candidate is then tested against that 0..0 range.
        Dim sName As String = MemoryProperDataClass.GetComponentClassName(host, m_doc)
        Dim jud As New Judgement
        If jud.IsPole(sName) Then
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, host, fatherWall_up, fatherWall_down)
        ElseIf jud.IsWall(sName) Then
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, host, fatherWall_up, fatherWall_down)
        End If

        ' Walls are processed first, then poles, YZZ, YZB, YZQ twice, and YZL; both output lists
        ' keep that order.
        If colCrossTwall IsNot Nothing AndAlso colCrossTwall.Count <> 0 Then
            '对于每个墙都判断是否存在标高关系，如果存在则按照标高统计工作面积，不存在则按照墙高统计面积
            For Each elem As Element In colCrossTwall
                Dim curXs As Double = 1.0R
                ' curXs is fixed at 1, so any xs that differs from 1 by more than 0.0001 skips
                ' every wall: an xs of 1 keeps walls, while an xs of 0.5 keeps none.
                If Math.Abs(xs - 1.0R) > 0.0001 AndAlso Math.Abs(curXs - 1.0R) < 0.0001 Then Continue For
                Dim _upHeight As Integer = 0
                Dim _downHight As Integer = 0
                If Math.Abs(curXs - 1.0R) < 0.0001 Then
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(elem.Document, elem, _upHeight, _downHight)
                Else
                    Dim curElemBox As BoundingBoxXYZ = elem.get_BoundingBox(DirectCast(m_doc.GetElement(elem.OwnerViewId), View))
                    Dim dMax As Double = curElemBox.Max.Z * 304.8
                    Dim dMin As Double = curElemBox.Min.Z * 304.8
                    _upHeight = dMax
                    _downHight = dMin
                End If

                '判断区域高度与该面积范围是否存在交集，不存在则舍弃
                Dim nCross As Integer = 0
                ' A wall whose height range does not meet the host's range is dropped before its
                ' outline is built.
                If IsCross(fatherWall_up, fatherWall_down, _upHeight, _downHight, nCross) = False Then Continue For

                ' Walls for which GetWallGraphy returns no outline are skipped, as are walls whose
                ' outline IsOverGraphy1 reports as not overlapping the host area.
                Dim curGraphy As GraphicsBlock = GetWallGraphy(elem)
                If curGraphy Is Nothing Then Continue For
                '计算该区域面积范围内能覆盖到的范围
                If OverlayClass.IsOverGraphy1(areaGraphy, curGraphy) = False Then Continue For '不相交
                ' Each accepted element is recorded twice with the same outline, heights and
                ' element: once in poleandtwallParam for the caller and once in the returned list
                ' that is later grouped by elevation.
                Dim overObj As OverObjClass = New OverObjClass
                overObj.Obj = curGraphy
                overObj.upHeight = _upHeight
                overObj.downHeight = _downHight
                overObj.Id = elem.Id.IntegerValue
                poleandtwallParam.Add(overObj)
                Dim areaInfo As LevelAreaGraphy = New LevelAreaGraphy()
                areaInfo.areaGraphy = curGraphy
                areaInfo.upheight = _upHeight
                areaInfo.downheight = _downHight
                areaInfo.elem = elem
                areaInfos.Add(areaInfo)
            Next
        End If
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0 Then
            For Each ele_pole As Element In colCrossPole
                Dim _upHeight As Integer = 0
                Dim _downHight As Integer = 0
                ' Pole heights are read through m_doc, whereas the wall heights above are read
                ' through each wall's own Document.
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, ele_pole, _upHeight, _downHight)
                '判断区域高度与该面积范围是否存在交集，不存在则舍弃
                Dim nCross As Integer = 0
                If IsCross(fatherWall_up, fatherWall_down, _upHeight, _downHight, nCross) = False Then Continue For

                Dim curGraphy As GraphicsBlock = Nothing
                ' GetComponentAreaGraphy returns the pole outline through its ByRef curGraphy
                ' argument.
                MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, ele_pole, curGraphy)
                If OverlayClass.IsOverGraphy1(areaGraphy, curGraphy) = False Then Continue For '不相交
                Dim overObj As OverObjClass = New OverObjClass
                overObj.Obj = curGraphy
                overObj.upHeight = _upHeight
                overObj.downHeight = _downHight
                overObj.Id = ele_pole.Id.IntegerValue
                poleandtwallParam.Add(overObj)
                Dim areaInfo As LevelAreaGraphy
                areaInfo = New LevelAreaGraphy()
                areaInfo.areaGraphy = curGraphy
                areaInfo.upheight = _upHeight
                areaInfo.downheight = _downHight
                areaInfo.elem = ele_pole
                areaInfos.Add(areaInfo)
            Next
        End If
        '添加加柱到areaInfos集合
        If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count <> 0 Then
            ' For these solid-based kinds, the element's plan outline is the lowest bottom face of
            ' its solid, taken from GetSolidLowBottomFace; an element for which the getter returns
            ' no solid is skipped.
            For Each elem As Element In colCrossYZZ
                '获取柱的solid
                Dim elemSolid As Solid = GetYZZSolid(elem)
                If elemSolid Is Nothing Then
                    Continue For
                End If
                Dim box As BoundingBoxXYZ = elemSolid.GetBoundingBox
                ' Bounding-box Z plus the box transform's origin Z gives the model height in feet;
                ' multiplying by 304.8 turns it into millimetres, and assigning to Integer rounds,
                ' so a Max.Z of 3.2808 with origin 0 gives 999.99, stored as 1000.
                Dim _upHeight As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                Dim _downHight As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                '判断区域高度与该面积范围是否存在交集，不存在则舍弃
                Dim nCross As Integer = 0
                If IsCross(fatherWall_up, fatherWall_down, _upHeight, _downHight, nCross) = False Then Continue For
                Dim curGraphy As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(elemSolid)
                If OverlayClass.IsOverGraphy1(areaGraphy, curGraphy) = False Then Continue For '不相交
                Dim overObj As OverObjClass = New OverObjClass
                overObj.Obj = curGraphy
                overObj.upHeight = _upHeight
                overObj.downHeight = _downHight
                overObj.Id = elem.Id.IntegerValue
                poleandtwallParam.Add(overObj)
                Dim areaInfo As LevelAreaGraphy = New LevelAreaGraphy()
                areaInfo.areaGraphy = curGraphy
                areaInfo.upheight = _upHeight
                areaInfo.downheight = _downHight
                areaInfo.elem = elem
                areaInfos.Add(areaInfo)
            Next
        End If
        '添加双玻窗到areaInfos集合
        If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count <> 0 Then
            ' Follows the same steps as the column loop, using GetYZBSolid to obtain the solid.
            For Each elem As Element In colCrossYZB
                '获取双玻窗的solid
                Dim elemSolid As Solid = GetYZBSolid(elem)
                If elemSolid Is Nothing Then
                    Continue For
                End If
                Dim box As BoundingBoxXYZ = elemSolid.GetBoundingBox
                Dim _upHeight As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                Dim _downHight As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                '判断区域高度与该面积范围是否存在交集，不存在则舍弃
                Dim nCross As Integer = 0
                If IsCross(fatherWall_up, fatherWall_down, _upHeight, _downHight, nCross) = False Then Continue For
                Dim curGraphy As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(elemSolid)
                If OverlayClass.IsOverGraphy1(areaGraphy, curGraphy) = False Then Continue For '不相交
                Dim overObj As OverObjClass = New OverObjClass
                overObj.Obj = curGraphy
                overObj.upHeight = _upHeight
                overObj.downHeight = _downHight
                overObj.Id = elem.Id.IntegerValue
                poleandtwallParam.Add(overObj)
                Dim areaInfo As LevelAreaGraphy = New LevelAreaGraphy()
                areaInfo.areaGraphy = curGraphy
                areaInfo.upheight = _upHeight
                areaInfo.downheight = _downHight
                areaInfo.elem = elem
                areaInfos.Add(areaInfo)
            Next
        End If

        '添加腰线窗到areaInfos集合
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0 Then
            ' colCrossYZQ is walked here and again in the next loop with a different solid getter,
            ' so one element can add two entries with the same Id, one for each solid found.
            For Each elem As Element In colCrossYZQ
                '获取腰线窗的solid
                Dim elemSolid As Solid = GetYZQSolid(elem)
                If elemSolid Is Nothing Then
                    Continue For
                End If
                Dim box As BoundingBoxXYZ = elemSolid.GetBoundingBox
                Dim _upHeight As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                Dim _downHight As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                '判断区域高度与该面积范围是否存在交集，不存在则舍弃
                Dim nCross As Integer = 0
                If IsCross(fatherWall_up, fatherWall_down, _upHeight, _downHight, nCross) = False Then Continue For
                Dim curGraphy As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(elemSolid)
                If OverlayClass.IsOverGraphy1(areaGraphy, curGraphy) = False Then Continue For '不相交
                Dim overObj As OverObjClass = New OverObjClass
                overObj.Obj = curGraphy
                overObj.upHeight = _upHeight
                overObj.downHeight = _downHight
                overObj.Id = elem.Id.IntegerValue
                poleandtwallParam.Add(overObj)
                Dim areaInfo As LevelAreaGraphy = New LevelAreaGraphy()
                areaInfo.areaGraphy = curGraphy
                areaInfo.upheight = _upHeight
                areaInfo.downheight = _downHight
                areaInfo.elem = elem
                areaInfos.Add(areaInfo)
            Next
        End If
        '添加腰线窗挂墙板到areaInfos集合
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0 Then
            ' This second pass over colCrossYZQ uses GetYZQBWSolid; an element without this second
            ' solid adds only the entry from the previous loop.
            For Each elem As Element In colCrossYZQ
                '获取腰线窗挂墙板的solid
                Dim elemSolid As Solid = GetYZQBWSolid(elem)
                If elemSolid Is Nothing Then
                    Continue For
                End If
                Dim box As BoundingBoxXYZ = elemSolid.GetBoundingBox
                Dim _upHeight As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                Dim _downHight As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                '判断区域高度与该面积范围是否存在交集，不存在则舍弃
                Dim nCross As Integer = 0
                If IsCross(fatherWall_up, fatherWall_down, _upHeight, _downHight, nCross) = False Then Continue For
                Dim curGraphy As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(elemSolid)
                If OverlayClass.IsOverGraphy1(areaGraphy, curGraphy) = False Then Continue For '不相交
                Dim overObj As OverObjClass = New OverObjClass
                overObj.Obj = curGraphy
                overObj.upHeight = _upHeight
                overObj.downHeight = _downHight
                overObj.Id = elem.Id.IntegerValue
                poleandtwallParam.Add(overObj)
                Dim areaInfo As LevelAreaGraphy = New LevelAreaGraphy()
                areaInfo.areaGraphy = curGraphy
                areaInfo.upheight = _upHeight
                areaInfo.downheight = _downHight
                areaInfo.elem = elem
                areaInfos.Add(areaInfo)
            Next
        End If

        '添加梁到areaInfos集合
        If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
            ' Beams use GetYZLSolid and go through the same height and outline steps as the loops
            ' above.
            For Each elem As Element In colCrossYZL
                Dim elemSolid As Solid = GetYZLSolid(elem)
                If elemSolid Is Nothing Then
                    Continue For
                End If

                Dim box As BoundingBoxXYZ = elemSolid.GetBoundingBox
                Dim _upHeight As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                Dim _downHight As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                '判断区域高度与该面积范围是否存在交集，不存在则舍弃
                Dim nCross As Integer = 0
                If IsCross(fatherWall_up, fatherWall_down, _upHeight, _downHight, nCross) = False Then Continue For
                Dim curGraphy As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(elemSolid)
                ' A beam whose bottom face yields no outline is skipped before the overlap test.
                If curGraphy Is Nothing Then Continue For
                If OverlayClass.IsOverGraphy1(areaGraphy, curGraphy) = False Then Continue For '不相交
                Dim overObj As OverObjClass = New OverObjClass
                overObj.Obj = curGraphy
                overObj.upHeight = _upHeight
                overObj.downHeight = _downHight
                overObj.Id = elem.Id.IntegerValue
                poleandtwallParam.Add(overObj)
                Dim areaInfo As LevelAreaGraphy = New LevelAreaGraphy()
                areaInfo.areaGraphy = curGraphy
                areaInfo.upheight = _upHeight
                areaInfo.downheight = _downHight
                areaInfo.elem = elem
                areaInfos.Add(areaInfo)
            Next
        End If

        ' Assigning to the function name sets the return value; the list is empty when no
        ' candidate passes the height and outline tests.
        GetLevelAreaGraphyWithWallAndpole = areaInfos
    End Function
#End Region
End Class
