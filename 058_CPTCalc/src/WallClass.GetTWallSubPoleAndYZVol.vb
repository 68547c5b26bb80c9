' Works out how much volume the parts crossing one wall take up inside it, split by kind, and adds
' it to the ByRef totals. Each candidate collection is scanned in turn. An item is kept when its
' height range meets the relevant range and its outline meets the wall outline, and it becomes an
' OverObjClass entry in objParam tagged with a priority. Only after all entries are gathered are
' they sorted into elevation layers and stripped of repeated area against the wall, so each kept
' part adds area times overlapping height to one total and has its id and outline recorded.
Imports System.Windows
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports CptLib
Imports GraphicsMathLib
Imports ElevationLib.MemoryProperDataClass

Partial Public Class WallClass
    Inherits BaoWenDecorateBase


    '每个子立体都一个外表面投影面积，所以要记录

    '等外墙面求出后，再求内表面
    Private Sub GetTWallSubPoleAndYZVol(colCrossYZL As Collection, colCrossPole As Collection,
                                                   colCrossMCD As Collection, colCrossRFQPole As List(Of PoleInfo),
                                                   colCrossHJD As Collection, isUltra As Boolean,
                                                   ByRef PoleObjs As GraphicsBlock(),
                                                   ByRef yzlVol As Double, ByRef poleVol As Double,
                                                   ByRef rfqPoleVol As Double, ByRef hjdVol As Double,
                                                   ByRef objParam As Collection,
                                                   ByRef col3DCheckId As Collection, ByRef yzqVol As Double,
                                                   colCrossYZQ As Collection, ByRef yzbVol As Double,
                                                   colCrossYZB As Collection, ByRef yzneqVol As Double,
                                                   ByRef yzzVol As Double, colCrossYZZ As Collection)
        ' Entries are appended to the caller's collection, so any entries it already holds are
        ' sorted and counted along with the new ones.
        If objParam Is Nothing Then objParam = New Collection
        '墙上所有穿墙设备
        '第一遍求外表
        If (colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count <> 0) OrElse
           (colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0) OrElse
           (colCrossRFQPole IsNot Nothing AndAlso colCrossRFQPole.Count <> 0) OrElse
           (colCrossHJD IsNot Nothing AndAlso colCrossHJD.Count <> 0) OrElse
           (colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0) OrElse
           (colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count <> 0) OrElse
           (colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count <> 0) Then
            ' The body runs only when at least one of the seven tested collections holds an item;
            ' colCrossMCD is not part of that test, so MCD items alone do not start it. The wall
            ' outline built from curEle and CurGraphy is the reference for every outline test
            ' below and for the wall entry used in layering.
            Dim wallHead As GraphicsBlock = GetWallGraphy(curEle, CurGraphy)
            ' Leaving here skips every step below, so the volumes and id lists stay as the
            ' caller passed them.
            If wallHead Is Nothing Then GoTo CONTINUENEXT
            '内表面和一次设备 由!UD.IsCross_调整为手凿检测，因为墙顶和高度和聚焦线上有差异 
            Dim dWallHUpHeight As Double = 0.0#
            Dim dWallHDnHeight As Double = 0.0#
            ' The wall's absolute top and bottom are written into the two doubles, which start at
            ' 0, so a lookup that assigns nothing leaves a zero-height range.
            GetWallAbsoluteUDHeight(m_doc, curEle, dWallHUpHeight, dWallHDnHeight)
            If isUltra Then
                ' In the ultra case the wall must be taller than CGCondition, and its bottom
                ' is raised by that amount before any crossing test. With a margin of 100, a
                ' wall from 0 to 3000 is treated as 100 to 3000.
                If dWallHUpHeight <= dWallHDnHeight + CGCondition Then GoTo CONTINUENEXT
                ' The raised bottom feeds every later test on the wall heights: the concrete beam,
                ' YZZ, YZL, YZB and YZQ checks, the final volume check and the wall entry. The
                ' pole, MCD and RFQ loops compare against upheight and downHeight instead, so the
                ' raise does not reach them.
                dWallHDnHeight += CGCondition
            End If

            ' A pole passes three gates in order. Its absolute height range must overlap upheight
            ' to downHeight. GetComponentAreaGraphy must succeed with an outline of positive area.
            ' That outline must then pass IsOverGraphy1 against the wall outline.
            If colCrossPole IsNot Nothing Then
                For Each obj As Element In colCrossPole
                    Dim ud As New Judgement
                    Dim curPoleUpHeight As Integer = 0
                    Dim curPoleDownHeight As Integer = 0
                    '所以，仅仅的是考虑绝对标高，但是绝对标高在特殊工况，成立的
                    '在立面图上，此问题尤为突出，所以连续设备也不能应用绝对标高
                    GetPoleAbsoluteUDHeight(m_doc, obj, curPoleUpHeight, curPoleDownHeight)
                    ' Only the Boolean result of IsCross matters in these gathering loops; the
                    ' height that is multiplied into a volume is recomputed against the wall's own
                    ' range after layering.
                    Dim iCrossHeight As Integer = 0
                    '重叠的长度
                    If IsCross(upheight, downHeight, curPoleUpHeight, curPoleDownHeight, iCrossHeight) Then
                        Dim poleGra As GraphicsBlock = Nothing
                        If GetComponentAreaGraphy(m_doc, m_app, obj, poleGra) Then
                            ' Outlines with zero or negative area are skipped because they
                            ' would add nothing to the area-times-height volume.
                            If poleGra IsNot Nothing AndAlso Not (poleGra.CalcArea <= 0) Then
                                If OverlayClass.IsOverGraphy1(poleGra, wallHead) Then
                                    Dim param As New OverObjClass
                                    param.obj = poleGra
                                    ' Element ids are stored as integers; later they become string
                                    ' keys in the id collections and are turned back into an
                                    ' ElementId to look up the class name.
                                    param.id = obj.Id.IntegerValue
                                    param.upHeight = curPoleUpHeight
                                    param.downHeight = curPoleDownHeight
                                    ' Priority marks the kind of part for the volume split
                                    ' below: 1 inner surface, 2 MCD, 3 pole, 4 RFQ pole, 5
                                    ' concrete beam.
                                    param.priority = 3
                                    objParam.Add(param)
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' MCD items take their range from GetMCDRealUDHeight rather than the absolute lookup
            ' used for poles, then pass the same area and outline gates.
            If colCrossMCD IsNot Nothing Then
                For Each obj As Element In colCrossMCD
                    Dim iCurMcdUpHeight As Integer = 0
                    Dim iCurMcdDownHeight As Integer = 0
                    GetComponentClassName(obj, m_doc)
                    GetMCDRealUDHeight(m_doc, obj, iCurMcdUpHeight, iCurMcdDownHeight)

                    Dim iCrossHeight As Integer = 0
                    '重叠的长度
                    If IsCross(upheight, downHeight, iCurMcdUpHeight, iCurMcdDownHeight, iCrossHeight) Then
                        Dim mcdGra As GraphicsBlock = Nothing
                        If GetComponentAreaGraphy(m_doc, m_app, obj, mcdGra) Then
                            If mcdGra IsNot Nothing AndAlso Not (mcdGra.CalcArea <= 0) Then
                                If OverlayClass.IsOverGraphy1(mcdGra, wallHead) Then
                                    Dim param As New OverObjClass
                                    param.obj = mcdGra
                                    param.id = obj.Id.IntegerValue
                                    param.upHeight = iCurMcdUpHeight
                                    param.downHeight = iCurMcdDownHeight
                                    ' Priority 2 matches no branch in the volume split, so MCD
                                    ' entries add no volume; they still go through the layered
                                    ' removal and, if kept, are recorded in the id lists and
                                    ' PoleObjs.
                                    param.priority = 2
                                    objParam.Add(param)
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            If colCrossRFQPole IsNot Nothing Then
                For Each pole As PoleInfo In colCrossRFQPole
                    Dim ud As New Judgement
                    ' CInt rounds half to even, so a height of 1500.5 becomes 1500 and 1501.5
                    ' becomes 1502.
                    Dim curPoleUpHeight As Integer = CInt(pole.upHeight)
                    Dim curPoleDownHeight As Integer = CInt(pole.downHeight)
                    Dim iCrossHeight As Integer = 0
                    '重叠的长度
                    If IsCross(upheight, downHeight, curPoleUpHeight, curPoleDownHeight, iCrossHeight) Then
                        ' RFQ poles come with their outline and heights already set, so no
                        ' element lookup is needed. Heights are rounded with CInt to match the
                        ' other integer ranges.
                        Dim poleGra As GraphicsBlock = pole.areaObj
                        ' No lookup can fail here; an RFQ pole without an outline or with zero or
                        ' negative area is simply passed over.
                        If poleGra IsNot Nothing AndAlso Not (poleGra.CalcArea <= 0) Then
                            If OverlayClass.IsOverGraphy1(poleGra, wallHead) Then
                                Dim param As New OverObjClass
                                param.obj = poleGra
                                ' pole.id goes through the same ElementId lookup and string-key
                                ' handling later as the ids taken from elements.
                                param.id = pole.id
                                param.upHeight = curPoleUpHeight
                                param.downHeight = curPoleDownHeight
                                param.priority = 4
                                objParam.Add(param)
                            End If
                        End If
                    End If
                Next
            End If

            ' Besides being non-Nothing the collection must be non-empty, and the class name then
            ' decides whether a beam is considered at all.
            If colCrossHJD IsNot Nothing AndAlso colCrossHJD.Count > 0 Then
                For Each beam As Element In colCrossHJD
                    ' Only beams whose class name is concrete are considered; any other class
                    ' in this collection is ignored.
                    If GetComponentClassName(beam, m_doc) = "混凝土" Then
                        '板底的梁不再裁剪
                        '比较梁和墙的相交区域，只裁剪相交区域，从立面图上看
                        '只裁剪梁在墙面上那一块，无论是顶上裁剪，还是于墙靠外面裁剪
                        Dim dbeamUpHEight As Double = 0.0#
                        Dim dBeamDnHeight As Double = 0.0#
                        ' A filled region takes the wall's own heights, so the height test
                        ' always passes for it, and it also skips the full-containment check
                        ' below.
                        If TypeOf beam Is FilledRegion Then
                            dbeamUpHEight = dWallHUpHeight
                            dBeamDnHeight = dWallHDnHeight
                        Else
                            ' Other beams get their top and bottom from GetComponentElevation as
                            ' doubles, rounded with CInt both for the crossing test and when
                            ' stored.
                            GetComponentElevation(m_doc, beam, dbeamUpHEight, dBeamDnHeight)
                        End If

                        ' Here the beam range is passed first and the wall range second, the
                        ' reverse of the YZ loops. For a wall from 100 to 3000 and a beam from
                        ' 2800 to 3200 the ranges meet, so the beam goes on to the outline test.
                        Dim iCrossHeight As Integer = 0
                        '重叠的长度
                        If IsCross(CInt(dbeamUpHEight), CInt(dBeamDnHeight),
                                   CInt(dWallHUpHeight), CInt(dWallHDnHeight), iCrossHeight) Then
                            Dim hjdGra As GraphicsBlock = Nothing
                            '用梁的包围盒做界面，求梁区域，因相同部分，已经切割了
                            hjdGra = GetUpGraphy(m_doc, m_app, beam)
                            ' A missing outline drops the beam; no area check is made on beam
                            ' outlines, unlike the pole, MCD and RFQ loops.
                            If hjdGra IsNot Nothing Then
                                ' A concrete beam counts only if its top outline lies wholly
                                ' inside the wall outline; partial overlap is dropped.
                                If TypeOf beam Is FilledRegion OrElse LayerObjectClass.IsFullContain(wallHead, hjdGra) Then
                                    Dim param As New OverObjClass
                                    param.obj = hjdGra
                                    param.id = beam.Id.IntegerValue
                                    param.upHeight = CInt(dbeamUpHEight)
                                    param.downHeight = CInt(dBeamDnHeight)
                                    param.priority = 5
                                    objParam.Add(param)
                                End If
                            End If
                        End If

                    End If
                Next
            End If

            '内表面既在墙顶上，又不在这条墙上,将不考虑
            If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count > 0 Then
                ' Each YZZ element yields a solid through GetYZZSolid. An element without a solid
                ' or without a lowest bottom face is skipped with Continue For, so the loop moves
                ' on to the next element.
                For Each yzz As Element In colCrossYZZ
                    Dim yzzSld As Solid = GetYZZSolid(yzz)
                    If yzzSld Is Nothing Then Continue For
                    Dim yzzBox As BoundingBoxXYZ = yzzSld.GetBoundingBox
                    ' Revit reports lengths in feet, so adding the transform origin gives the
                    ' absolute Z in feet and multiplying by 304.8 gives millimetres; a box top
                    ' of 10 ft at origin 0 becomes 3048. CInt then rounds to the nearest whole
                    ' millimetre.
                    Dim yzzUpHei As Integer = CInt((yzzBox.Max.Z + yzzBox.Transform.Origin.Z) * 304.8)
                    Dim yzzDownHei As Integer = CInt((yzzBox.Min.Z + yzzBox.Transform.Origin.Z) * 304.8)
                    ' The wall range comes first and the solid's range second. A solid from 2900
                    ' to 3300 against a wall from 100 to 3000 still crosses and is kept.
                    Dim iCrossHeight As Integer = 0
                    '墙在凿子内部的判断 
                    If Not IsCross(CInt(dWallHUpHeight), CInt(dWallHDnHeight), yzzUpHei, yzzDownHei, iCrossHeight) Then Continue For
                    ' The outline used for area is the solid's lowest bottom face, so its volume
                    ' is later taken as that face's area times the height overlapping the wall.
                    Dim yzzGraph As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzzSld)
                    If yzzGraph Is Nothing Then Continue For
                    ' The wall outline is passed first here, the reverse of the pole, MCD and
                    ' RFQ loops; keep the argument order.
                    If OverlayClass.IsOverGraphy1(wallHead, yzzGraph) Then
                        Dim yzzparam As New OverObjClass
                        yzzparam.obj = yzzGraph
                        yzzparam.upHeight = yzzUpHei
                        yzzparam.downHeight = yzzDownHei
                        yzzparam.id = yzz.Id.IntegerValue
                        ' Every YZZ, YZL, YZB and YZQ entry gets priority 1. Which total receives
                        ' its volume is decided later by the element's class name, not by the
                        ' collection it came from.
                        yzzparam.priority = 1
                        objParam.Add(yzzparam)
                    End If
                Next
            End If
            ' YZL elements follow the same steps as the YZZ loop, with GetYZLSolid supplying the
            ' solid.
            If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
                For Each yl As Element In colCrossYZL
                    Dim ylSld As Solid = GetYZLSolid(yl)
                    If ylSld Is Nothing Then Continue For
                    Dim YlBox As BoundingBoxXYZ = ylSld.GetBoundingBox
                    Dim YlUpHei As Integer = CInt((YlBox.Max.Z + YlBox.Transform.Origin.Z) * 304.8)
                    Dim YlDnHei As Integer = CInt((YlBox.Min.Z + YlBox.Transform.Origin.Z) * 304.8)
                    Dim iCrossHeight As Integer = 0
                    '墙在凿子内部的判断 
                    If Not IsCross(CInt(dWallHUpHeight), CInt(dWallHDnHeight), YlUpHei, YlDnHei, iCrossHeight) Then Continue For
                    Dim ylGraph As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(ylSld)
                    If ylGraph Is Nothing Then Continue For
                    If OverlayClass.IsOverGraphy1(wallHead, ylGraph) Then
                        Dim ylparam As New OverObjClass
                        ylparam.obj = ylGraph
                        ylparam.upHeight = YlUpHei
                        ylparam.downHeight = YlDnHei
                        ylparam.id = yl.Id.IntegerValue
                        ylparam.priority = 1
                        objParam.Add(ylparam)
                    End If
                Next
            End If
            ' YZB elements repeat the same steps with GetYZBSolid; the variable names shared with
            ' the YZL loop do not change the result.
            If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count > 0 Then
                For Each yzb As Element In colCrossYZB
                    Dim yzbSld As Solid = GetYZBSolid(yzb)
                    If yzbSld Is Nothing Then Continue For
                    Dim yzbBox As BoundingBoxXYZ = yzbSld.GetBoundingBox
                    Dim yzbUpHei As Integer = CInt((yzbBox.Max.Z + yzbBox.Transform.Origin.Z) * 304.8)
                    Dim yzbDnHei As Integer = CInt((yzbBox.Min.Z + yzbBox.Transform.Origin.Z) * 304.8)
                    Dim iCrossHeight As Integer = 0
                    '墙在凿子内部的判断 
                    If Not IsCross(CInt(dWallHUpHeight), CInt(dWallHDnHeight), yzbUpHei, yzbDnHei, iCrossHeight) Then Continue For
                    Dim ylGraph As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzbSld)
                    If ylGraph Is Nothing Then Continue For
                    If OverlayClass.IsOverGraphy1(wallHead, ylGraph) Then
                        Dim ylparam As New OverObjClass
                        ylparam.obj = ylGraph
                        ylparam.upHeight = yzbUpHei
                        ylparam.downHeight = yzbDnHei
                        ylparam.id = yzb.Id.IntegerValue
                        ylparam.priority = 1
                        objParam.Add(ylparam)
                    End If
                Next
            End If
            ' YZQ elements repeat the same steps with GetYZQSolid.
            If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count > 0 Then
                For Each yzq As Element In colCrossYZQ
                    Dim yzqSld As Solid = GetYZQSolid(yzq)
                    If yzqSld Is Nothing Then Continue For
                    Dim yzqBox As BoundingBoxXYZ = yzqSld.GetBoundingBox
                    Dim yzqUpHei As Integer = CInt((yzqBox.Max.Z + yzqBox.Transform.Origin.Z) * 304.8)
                    Dim yzqDnHei As Integer = CInt((yzqBox.Min.Z + yzqBox.Transform.Origin.Z) * 304.8)
                    Dim iCrossHeight As Integer = 0
                    '墙在凿子内部的判断 
                    If Not IsCross(CInt(dWallHUpHeight), CInt(dWallHDnHeight), yzqUpHei, yzqDnHei, iCrossHeight) Then Continue For
                    Dim ylGraph As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzqSld)
                    If ylGraph Is Nothing Then Continue For
                    If OverlayClass.IsOverGraphy1(wallHead, ylGraph) Then
                        Dim ylparam As New OverObjClass
                        ylparam.obj = ylGraph
                        ylparam.upHeight = yzqUpHei
                        ylparam.downHeight = yzqDnHei
                        ylparam.id = yzq.Id.IntegerValue
                        ylparam.priority = 1
                        objParam.Add(ylparam)
                    End If
                Next
            End If

            ' This loop goes over the same elements as the one above but takes the solid from
            ' GetYZQBWSolid. Its entries carry the same id and priority 1, so their volume is
            ' counted under the same class name.
            If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count > 0 Then
                For Each yzq As Element In colCrossYZQ
                    ' Because both solids carry one id, the Contains checks leave a single key for
                    ' the element in each id collection, while PoleObjs gets a slot for each kept
                    ' entry.
                    Dim yzqSld As Solid = GetYZQBWSolid(yzq)
                    If yzqSld Is Nothing Then Continue For
                    Dim yzqBox As BoundingBoxXYZ = yzqSld.GetBoundingBox
                    Dim yzqUpHei As Integer = CInt((yzqBox.Max.Z + yzqBox.Transform.Origin.Z) * 304.8)
                    Dim yzqDnHei As Integer = CInt((yzqBox.Min.Z + yzqBox.Transform.Origin.Z) * 304.8)
                    Dim iCrossHeight As Integer = 0
                    '墙在凿子内部的判断 
                    If Not IsCross(CInt(dWallHUpHeight), CInt(dWallHDnHeight), yzqUpHei, yzqDnHei, iCrossHeight) Then Continue For
                    Dim ylGraph As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzqSld)
                    If ylGraph Is Nothing Then Continue For
                    If OverlayClass.IsOverGraphy1(wallHead, ylGraph) Then
                        Dim ylparam As New OverObjClass
                        ylparam.obj = ylGraph
                        ylparam.upHeight = yzqUpHei
                        ylparam.downHeight = yzqDnHei
                        ylparam.id = yzq.Id.IntegerValue
                        ylparam.priority = 1
                        objParam.Add(ylparam)
                    End If
                Next
            End If

            '排序，从上到下，进行分层
            Dim colAreaObj As Collection = OrderAreaGraphysByElevation1(objParam)
            ' The wall itself is put in as an entry with its absolute heights, so repeated
            ' area is removed against the wall outline too.
            Dim wallTmpOverObj As New OverObjClass
            ' The wall entry is not added to objParam and no priority is set on it, so it never
            ' appears in the sorted layers itself; it is handed to each layer's comparison
            ' separately.
            wallTmpOverObj.obj = wallHead
            wallTmpOverObj.upHeight = CInt(dWallHUpHeight)
            wallTmpOverObj.downHeight = CInt(dWallHDnHeight)
            wallTmpOverObj.id = curEle.Id.IntegerValue
            '一层一层的删除相同的部分
            If colAreaObj IsNot Nothing AndAlso colAreaObj.Count > 0 Then
                ' Each item of the sorted result is itself a collection, one layer.
                ' GetOverObjWithoutRepeat compares that layer with the wall entry and fills
                ' objCanUseArea, and only entries in objCanUseArea are counted.
                For Each col As Collection In colAreaObj
                    Dim objCanUseArea As Collection = Nothing
                    GetOverObjWithoutRepeat(wallTmpOverObj, col, objCanUseArea)
                    If objCanUseArea IsNot Nothing AndAlso objCanUseArea.Count > 0 Then
                        For Each param As OverObjClass In objCanUseArea
                            '只要设备，不要墙,定义区域够大，是片面的，将再也定义不了更大的，以此为准

                            If Not IsDBNull(param.id) AndAlso param.id <> 0 Then
                                ' hei comes back from IsCross on the wall's range and the entry's
                                ' range and is the height factor for every volume below. With a
                                ' hei of 500 and an area of 2, 1000 is added.
                                Dim hei As Integer = 0
                                '墙本身的判断，设备已经在简单相交中判断过了
                                If IsCross(CInt(dWallHUpHeight), CInt(dWallHDnHeight),
                                           param.upHeight, param.downHeight, hei) Then
                                    ' The class name is looked up for every counted entry but
                                    ' is only used to split the priority 1 volumes.
                                    Dim upComName As String = GetComponentClassName(m_doc.GetElement(New ElementId(param.id)), m_doc)
                                    '将考虑，插座优先级
                                    If param.priority = 3 Then
                                        ' Each branch adds to exactly one total, so a kept entry
                                        ' is counted once. Priority 2 entries and priority 1
                                        ' entries with an unlisted class name add nothing.
                                        poleVol += param.obj.CalcArea * hei
                                    ElseIf param.priority = 4 Then
                                        rfqPoleVol += param.obj.CalcArea * hei
                                    ElseIf param.priority = 5 Then
                                        hjdVol += param.obj.CalcArea * hei
                                    ElseIf param.priority = 1 Then
                                        ' These are exact string comparisons, so the class name
                                        ' returned for the element must equal one of them
                                        ' character for character to reach a total.
                                        If upComName = "内表面凿子" Then
                                            yzlVol += param.obj.CalcArea * hei
                                        ElseIf upComName = "内表面套入式墙板" OrElse upComName = "内表面单面墙板" Then
                                            yzqVol += param.obj.CalcArea * hei
                                        ElseIf upComName = "内表面板条" Then
                                            yzbVol += param.obj.CalcArea * hei
                                        ElseIf upComName = "内表面外墙内侧保温层" Then
                                            yzneqVol += param.obj.CalcArea * hei
                                        ElseIf upComName = "内表面凿子(顶部)" Then
                                            yzzVol += param.obj.CalcArea * hei
                                        End If

                                    End If

                                    '不可以，两个柱子，如果柱子相同，编号也相等，那么我们只计算一个，少计算了一个
                                    If Not colSubVolPole.Contains(CType(param.id, String)) Then
                                        ' Collection.Add raises an error when the key already
                                        ' exists, so the Contains check lets the same id be met
                                        ' more than once; the key is the id as a string.
                                        colSubVolPole.Add(param.id, CType(param.id, String))
                                    End If
                                    '不可以，两个柱子，如果柱子相同，编号也相等，那么我们只计算一个，少计算了一个
                                    If Not col3DCheckId.Contains(CType(param.id, String)) Then
                                        ' col3DCheckId is used directly and is not created here,
                                        ' unlike objParam, so the caller must pass an existing
                                        ' collection.
                                        col3DCheckId.Add(param.id, CType(param.id, String))
                                    End If
                                    ' The array grows by one slot per counted part. ReDim
                                    ' Preserve with the old length as the upper bound keeps
                                    ' the earlier items, and an unset array starts with a
                                    ' single slot.
                                    If PoleObjs Is Nothing Then
                                        ReDim PoleObjs(0)
                                    Else
                                        ReDim Preserve PoleObjs(PoleObjs.Length)
                                    End If
                                    '调用参照，不能写在外面，见nested
                                    PoleObjs(PoleObjs.Length - 1) = param.obj
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End If
' Every early exit lands on this label, after which the sub ends with the ByRef values as they
' stood at that point.
CONTINUENEXT:
    End Sub
End Class
