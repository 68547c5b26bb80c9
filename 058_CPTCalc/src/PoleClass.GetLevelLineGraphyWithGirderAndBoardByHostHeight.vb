' Collects, for a linear host element, the pieces of its plan line (lineGraphy) that fall under
' crossing slabs, beams, RFQ girders, stair landings, other poles and LJY items whose height range
' overlaps the host's, and returns them as OverObjClass records tagged with heights, source
' element id and an ID_Priority. The host's own plan area decides, per crossing element, whether
' shared edges are filtered or every intersected piece is kept. Each piece is also appended to the
' ByRef wallGirderBoardLineParam, and slab hole pieces go only to colFloorHoleLevelGraphy.
' GetLenInstanceRemark appends a range label for a length, using thresholds read from a
' calculation condition.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "====================Properties===================="

#End Region

#Region "Method"
    ''' <summary>
    ''' 获取穿楼板及穿梁的线性构件下标高、上标高范围内区域内的构件
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetLevelLineGraphyWithGirderAndBoard(ByVal host As Element, ByVal xs As Double, ByVal mbGirderCondition As Double, ByVal lineGraphy As GraphicsBlock, ByVal hostUpheight As Double, ByVal hostDownheight As Double, ByVal wallGirderLineParam As List(Of OverObjClass), ByVal colPoleParam As Collection, ByVal colLJYParam As Collection, ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByVal colCrossStairs As Collection, ByVal isCalcBoardEdgeOverlay As Boolean, ByVal isCalcGirderEdgeOverlay As Boolean, ByRef wallGirderBoardLineParam As List(Of OverObjClass), ByRef colFloorHoleLevelGraphy As List(Of OverObjClass)) As List(Of OverObjClass)
        ' Result list; every accepted piece is added both here and to wallGirderBoardLineParam,
        ' except slab hole pieces, which go only to colFloorHoleLevelGraphy.
        Dim colLevelLineParam As New List(Of OverObjClass)

        ' The ByRef accumulator is only created when Nothing, so entries the caller passes in are
        ' kept and new pieces are appended after them.
        If wallGirderBoardLineParam Is Nothing Then wallGirderBoardLineParam = New List(Of OverObjClass)()
        ' Unlike the accumulator, the hole list is replaced on every call, so a caller never sees
        ' holes from an earlier host.
        colFloorHoleLevelGraphy = New List(Of OverObjClass)()

        ' With all six crossing inputs empty, the method returns at once, so wallGirderLineParam
        ' is not merged into the result in that case.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso
            (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso
            (colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0) AndAlso
            (colLJYParam Is Nothing OrElse colLJYParam.Count = 0) AndAlso
            (colPoleParam Is Nothing OrElse colPoleParam.Count = 0) AndAlso
            (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) Then Return colLevelLineParam

        Dim area As GraphicsBlock = Nothing
        ' The host's plan area is needed by every IsOverGraphy1 test below; without it no crossing
        ' can be classified, so an empty list is returned.
        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, host, area)
        If area Is Nothing Then
            Return colLevelLineParam
        End If

        Dim className As String = MemoryProperDataClass.GetComponentClassName(host, m_doc, "HSR_CLASS")
        Dim girderClass As New GriderClass()
        Dim name As String = String.Empty
        ' 穿楼板
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each element As Element In colCrossFloor
                ' invalidXs stays 1, so the second part of the next condition is false and a slab
                ' is processed only when xs is within 0.0001 of 1; its heights then come from
                ' GetBoardAbsoluteUDHeight.
                Dim invalidXs As Double = 1
                If Math.Abs(xs - 1) <= 0.0001 OrElse (IsSolidIntersect(element, curEle, True) AndAlso Math.Abs(invalidXs - 1) >= 0.0001) Then
                    Dim upHeight As Integer = 0
                    Dim downHeight As Integer = 0
                    If Math.Abs(invalidXs - 1) < 0.0001 Then
                        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, element, upHeight, downHeight)
                    Else
                        ' Fallback heights from the bounding box in the element's owner view;
                        ' Revit internal feet are multiplied by 304.8 to give millimetres.
                        Dim box As BoundingBoxXYZ = element.BoundingBox(m_doc.GetElement(element.OwnerViewId))
                        Dim curUpHeight As Double = box.Max.Z * 304.8
                        Dim curDownHeight As Double = box.Min.Z * 304.8
                        Dim curHeight As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, element)
                        If curHeight = 0 Then
                            upHeight = curUpHeight
                            downHeight = curDownHeight
                        Else
                            ' Centres a band of the type thickness on the box midpoint, e.g. top
                            ' 3000, bottom 2700, thickness 200 gives up (3000+2700+200)/2 = 2950
                            ' and down 2750; assigning to Integer rounds to whole millimetres.
                            upHeight = (curUpHeight + curDownHeight + curHeight) / 2
                            downHeight = (curUpHeight + curDownHeight - curHeight) / 2
                        End If
                    End If
                    ' Only slabs whose vertical range overlaps the host's range between
                    ' hostDownheight and hostUpheight contribute lines.
                    If IsCross(hostUpheight, hostDownheight, upHeight, downHeight) Then
                        Dim areaObj As GraphicsBlock = GetBoardBottomAreaObj(element) '获取底边area
                        If areaObj Is Nothing Then
                            Continue For
                        End If

                        Dim coverLineObjs() As GraphicsBlock = Nothing '获取相交线
                        ' coverLineObjs receives the parts of the host line lying inside the
                        ' slab's bottom area; Nothing means no overlap and the slab is skipped.
                        GetOverObj1Graphy(CadObj, lineGraphy, areaObj, coverLineObjs)
                        If coverLineObjs Is Nothing Then
                            Continue For
                        End If
                        ' When the slab area overlaps the host area, pieces may be filtered for
                        ' shared edges; otherwise every intersected piece is kept as an inner
                        ' line.
                        If IsOverGraphy1(area, areaObj) Then '剪力墙的分隔
                            '求壁与梁板底面的共边
                            Dim notOverGraphys() As GraphicsBlock = Nothing
                            ' With board edge overlap switched off, notOverGraphys holds the parts
                            ' of the slab area outside the host area; a piece survives only if it
                            ' overlaps one of them, so edges lying wholly on the host area are
                            ' dropped. If the call yields Nothing, all pieces are kept.
                            If Not isCalcBoardEdgeOverlay Then '不计算板共边时求不相交的部分
                                GetNotOverGraphy1(CadObj, areaObj, area, notOverGraphys)
                            End If
                            For Each lineObj As GraphicsBlock In coverLineObjs
                                If Not isCalcBoardEdgeOverlay AndAlso notOverGraphys IsNot Nothing Then
                                    Dim isCalc As Boolean = True
                                    For Each item As GraphicsBlock In notOverGraphys
                                        If IsOverGraphy(item, lineObj) Then
                                            isCalc = False
                                            Exit For
                                        End If
                                    Next
                                    If isCalc Then
                                        Continue For
                                    End If
                                End If

                                ' The same OverObjClass instance is added to both lists, so a
                                ' later change through one list shows in the other.
                                Dim lp As New OverObjClass()
                                lp.obj = lineObj
                                lp.upHeight = upHeight
                                lp.downHeight = downHeight
                                lp.id = element.Id.IntegerValue
                                lp.priority = ID_Priority.Board
                                colLevelLineParam.Add(lp)
                                wallGirderBoardLineParam.Add(lp)
                            Next
                        Else
                            '筒内部的线
                            For Each lineObj As GraphicsBlock In coverLineObjs
                                Dim lp As New OverObjClass()
                                lp.obj = lineObj
                                lp.upHeight = upHeight
                                lp.downHeight = downHeight
                                lp.id = element.Id.IntegerValue
                                lp.priority = ID_Priority.Board
                                colLevelLineParam.Add(lp)
                                wallGirderBoardLineParam.Add(lp)
                            Next
                        End If
                        '求楼板洞的分隔情况
                        Dim colHoleLineObjs As Collection = girderClass.GetHoleObj(m_doc, m_app, element)
                        If colHoleLineObjs IsNot Nothing AndAlso colHoleLineObjs.Count > 0 Then
                            For Each holeArea As GraphicsBlock In colHoleLineObjs
                                Call GetOverObj1Graphy(CadObj, lineGraphy, holeArea, coverLineObjs)
                                If coverLineObjs IsNot Nothing AndAlso IsOverGraphy1(area, holeArea) Then
                                    For Each coverObj As GraphicsBlock In coverLineObjs
                                        If IsOnObjPath(holeArea, coverObj) Then Continue For
                                        Dim lp As New OverObjClass()
                                        lp.obj = coverObj
                                        lp.upHeight = upHeight
                                        lp.downHeight = downHeight
                                        lp.id = element.Id.IntegerValue
                                        lp.priority = ID_Priority.Board
                                        ' Hole pieces are kept apart from colLevelLineParam so the
                                        ' caller can treat them separately, but they still join
                                        ' the shared accumulator.
                                        colFloorHoleLevelGraphy.Add(lp)
                                        wallGirderBoardLineParam.Add(lp)
                                    Next
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If
        '穿梁
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each element As Element In colCrossGirder
                Dim xs1 As Double = 1
                ' Only curve-located beams get a coefficient from GetGirderXS; any other location
                ' leaves xs1 at 1.
                If TypeOf (element.Location) Is LocationCurve Then
                    xs1 = GriderClass.GetGirderXS(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, element), element)
                End If
                ' A beam is processed when the host coefficient xs is about 1, or when the beam's
                ' own coefficient differs from 1 by at least 0.0001.
                If Math.Abs(xs - 1) <= 0.0001 OrElse Math.Abs(xs1 - 1) >= 0.0001 Then
                    Dim h As Double = 0
                    Dim b As Double = 0
                    Call MemoryProperDataClass.GetGriderHeight(m_doc, element, b, h)
                    ' Section filter: with b = 200 and h = 500 the product is 100000, and a beam
                    ' at or below mbGirderCondition is skipped, so only larger sections add lines.
                    If h * b <= mbGirderCondition Then Continue For '当梁的截面面积大于给定条件时，才求出筒内的梁线

                    Dim upHeight As Integer = 0
                    Dim downHeight As Integer = 0
                    If Math.Abs(xs1 - 1) < 0.0001 Then
                        ' Note the argument order: this call fills downHeight before upHeight.
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, element, downHeight, upHeight)
                    Else
                        Dim baseZ As Double = 0
                        Call MemoryProperDataClass.GetGriderHeight(m_doc, element, baseZ, 0)
                        Dim box As BoundingBoxXYZ = element.BoundingBox(m_doc.GetElement(element.OwnerViewId))
                        Dim curUpHeight As Double = box.Max.Z * 304.8
                        Dim curDownHeight As Double = box.Min.Z * 304.8
                        ' A zero value from GetGriderHeight keeps the raw box extents; otherwise a
                        ' band of that size is centred on the box midpoint, as for slabs.
                        If baseZ = 0 Then
                            upHeight = curUpHeight
                            downHeight = curDownHeight
                        Else
                            upHeight = (curUpHeight + curDownHeight + baseZ) / 2
                            downHeight = (curUpHeight + curDownHeight - baseZ) / 2
                        End If
                    End If
                    ' Same overlap test as for slabs, with the beam range given first.
                    If IsCross(upHeight, downHeight, hostUpheight, hostDownheight) Then
                        Dim areaObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, element)
                        ' The location line is replaced by an extended one computed against the
                        ' other crossing beams; a Nothing result skips the beam.
                        areaObj = girderClass.GetExtendGirderLocation(areaObj, element, colCrossGirder)
                        If areaObj Is Nothing Then
                            Continue For
                        End If
                        Dim girderHeight As Integer = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, element, 0, girderHeight, m_app)
                        ' A plan area is built from the location line using half of the value
                        ' filled by GetGriderHeight, e.g. 300 gives 150; "/" yields a Double, so
                        ' 301 gives 150.5.
                        Dim graphyObj As GraphicsBlock = BaseGraphy.GetAreaObj(areaObj, girderHeight / 2)
                        If graphyObj Is Nothing Then
                            Continue For
                        End If
                        Dim coverLineObjs() As GraphicsBlock = Nothing '获取相交线
                        GetOverObj1Graphy(CadObj, lineGraphy, graphyObj, coverLineObjs)
                        If coverLineObjs Is Nothing Then
                            Continue For
                        End If
                        If IsOverGraphy1(area, graphyObj) Then '剪力墙的分隔
                            '求壁与梁板底面的共边
                            For Each lineObj As GraphicsBlock In coverLineObjs
                                If Not isCalcGirderEdgeOverlay Then
                                    Dim overGraphys() As GraphicsBlock = Nothing
                                    ' The host/beam overlap regions are recomputed for each piece
                                    ' with the same inputs, so the result is the same on every
                                    ' pass of this loop.
                                    GetOverGraphy(CadObj, area, graphyObj, overGraphys)
                                    If overGraphys IsNot Nothing AndAlso overGraphys.Count <> 0 Then
                                        Dim isCoverArea As Boolean = False
                                        For Each item As GraphicsBlock In overGraphys
                                            If IsOnObjPath(item, lineObj) Then
                                                isCoverArea = True
                                                Exit For
                                            End If
                                        Next
                                        ' A piece is dropped only when it lies on the path of an
                                        ' overlap region and also on the beam area's own path,
                                        ' i.e. it is an edge shared by host and beam.
                                        If isCoverArea AndAlso IsOnObjPath(graphyObj, lineObj) Then '因alais里边求子线的时候允许求搭接和不搭接的线，所以要再过滤
                                            Continue For
                                        End If
                                    End If
                                End If
                                Dim lp As New OverObjClass()
                                lp.obj = lineObj
                                lp.upHeight = upHeight
                                lp.downHeight = downHeight
                                lp.id = element.Id.IntegerValue
                                lp.priority = ID_Priority.Girder
                                colLevelLineParam.Add(lp)
                                wallGirderBoardLineParam.Add(lp)
                            Next
                        Else
                            '筒内部的线
                            For Each lineObj As GraphicsBlock In coverLineObjs
                                Dim lp As New OverObjClass()
                                lp.obj = lineObj
                                lp.upHeight = upHeight
                                lp.downHeight = downHeight
                                lp.id = element.Id.IntegerValue
                                lp.priority = ID_Priority.Girder
                                colLevelLineParam.Add(lp)
                                wallGirderBoardLineParam.Add(lp)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        '穿RFQ梁
        If colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count > 0 Then
            For Each item As GirderInfo In colCrossRFQGirder
                Dim xs1 As Double = 1
                ' xs1 is fixed at 1 here, so RFQ girders are processed only when xs is within
                ' 0.0001 of 1.
                If Math.Abs(xs - 1) <= 0.0001 OrElse Math.Abs(xs1 - 1) >= 0.0001 Then
                    Dim h As Double = item.width
                    Dim b As Double = item.height
                    ' The size filter for RFQ girders uses the precomputed leftSideArea instead of
                    ' a width times height product.
                    If item.leftSideArea <= mbGirderCondition Then Continue For '当梁的面积大于给定条件时，才求出筒内的梁线

                    ' Heights come straight from the GirderInfo; assigning to Integer rounds them
                    ' to whole units.
                    Dim upHeight As Integer = item.upHeight
                    Dim downHeight As Integer = item.downHeight

                    ' Unlike the other blocks, a non-overlapping girder is skipped with Continue
                    ' For rather than by nesting.
                    If Not IsCross(upHeight, downHeight, hostUpheight, hostDownheight) Then
                        Continue For
                    End If
                    Dim areaObj As GraphicsBlock = item.areaObj
                    If areaObj Is Nothing Then
                        Continue For
                    End If
                    Dim coverLineObjs() As GraphicsBlock = Nothing '获取相交线
                    GetOverObj1Graphy(CadObj, lineGraphy, areaObj, coverLineObjs)
                    If coverLineObjs Is Nothing Then
                        Continue For
                    End If
                    If IsOverGraphy1(area, areaObj) Then '剪力墙的分隔
                        '求壁与梁板底面的共边
                        For Each lineObj As GraphicsBlock In coverLineObjs
                            If Not isCalcGirderEdgeOverlay Then
                                Dim overGraphys() As GraphicsBlock = Nothing
                                ' The same shared-edge filter as for beams, applied to the
                                ' girder's stored area object.
                                GetOverGraphy(CadObj, area, areaObj, overGraphys)
                                If overGraphys IsNot Nothing AndAlso overGraphys.Count <> 0 Then
                                    Dim isCoverArea As Boolean = False
                                    For Each ogItem As GraphicsBlock In overGraphys
                                        If IsOnObjPath(ogItem, lineObj) Then
                                            isCoverArea = True
                                            Exit For
                                        End If
                                    Next
                                    If isCoverArea AndAlso IsOnObjPath(areaObj, lineObj) Then '因alais里边求子线的时候允许求搭接和不搭接的线，所以要再过滤
                                        Continue For
                                    End If
                                End If
                            End If
                            Dim lp As New OverObjClass()
                            lp.obj = lineObj
                            lp.upHeight = upHeight
                            lp.downHeight = downHeight
                            ' RFQ records carry the id stored in GirderInfo, not a Revit
                            ' ElementId.
                            lp.id = item.id
                            lp.priority = ID_Priority.RFQGirder
                            colLevelLineParam.Add(lp)
                            wallGirderBoardLineParam.Add(lp)
                        Next
                    Else
                        '筒内部的线
                        For Each lineObj As GraphicsBlock In coverLineObjs
                            Dim lp As New OverObjClass()
                            lp.obj = lineObj
                            lp.upHeight = upHeight
                            lp.downHeight = downHeight
                            lp.id = item.id
                            lp.priority = ID_Priority.RFQGirder
                            colLevelLineParam.Add(lp)
                            wallGirderBoardLineParam.Add(lp)
                        Next
                    End If
                End If
            Next
        End If
        '穿楼梯，平台板
        If colCrossStairs IsNot Nothing AndAlso colCrossStairs.Count <> 0 Then
            For Each item As StairsLanding In colCrossStairs
                Dim stairs As Stairs = item.GetStairs()
                ' The landing heights are measured from the bottom of the parent stair's bounding
                ' box in its owner view.
                Dim stairsHeight As BoundingBoxXYZ = stairs.BoundingBox(m_doc.GetElement(stairs.OwnerViewId))
                ' Two length parameters are read by raw BuiltInParameter value and converted from
                ' feet to millimetres.
                Dim upHeightStairs As Double = item.Parameter(CType(-1151501, BuiltInParameter)).AsDouble() * 304.8
                Dim downheightStairs As Double = item.Parameter(CType(-1151507, BuiltInParameter)).AsDouble() * 304.8
                ' Top = stair box bottom + first parameter, bottom = top − second parameter; e.g.
                ' bottom 3000, 1500 and 200 give up 4500 and down 4300.
                Dim upheightAll As Double = stairsHeight.Min.Z * 304.8 + upHeightStairs
                Dim downheightAll As Double = upheightAll - downheightStairs

                ' Rounded Integer copies are used only for the overlap test; the records below
                ' store the unrounded Double values.
                Dim upHeight As Integer = upheightAll
                Dim downHeight As Integer = downheightAll
                If IsCross(upHeight, downHeight, hostUpheight, hostDownheight) Then
                    ' The landing's plan outline is what the host line is cut against; without it
                    ' the landing is skipped.
                    Dim stairsLandingArea As GraphicsBlock = StairClass.GetStairsLandingAreaGraphy(m_doc, m_app, item)
                    If stairsLandingArea Is Nothing Then
                        Continue For
                    End If
                    Dim coverLineObjs() As GraphicsBlock = Nothing '获取相交线
                    GetOverObj1Graphy(CadObj, lineGraphy, stairsLandingArea, coverLineObjs)
                    If coverLineObjs Is Nothing Then
                        Continue For
                    End If
                    If IsOverGraphy1(area, stairsLandingArea) Then '剪力墙的分隔
                        '求壁与梁板底面的共边
                        For Each lineObj As GraphicsBlock In coverLineObjs
                            Dim lp As New OverObjClass()
                            lp.obj = lineObj
                            lp.upHeight = upheightAll
                            lp.downHeight = downheightAll
                            lp.id = item.Id.IntegerValue
                            lp.priority = ID_Priority.StairsLanding
                            colLevelLineParam.Add(lp)
                            wallGirderBoardLineParam.Add(lp)
                        Next
                    Else
                        '筒内部的线
                        For Each lineObj As GraphicsBlock In coverLineObjs
                            Dim lp As New OverObjClass()
                            lp.obj = lineObj
                            lp.upHeight = upheightAll
                            lp.downHeight = downheightAll
                            lp.id = item.Id.IntegerValue
                            lp.priority = ID_Priority.StairsLanding
                            colLevelLineParam.Add(lp)
                            wallGirderBoardLineParam.Add(lp)
                        Next
                    End If
                End If
            Next
        End If
        If colPoleParam IsNot Nothing AndAlso colPoleParam.Count > 0 Then
            For Each item As LevelAreaGraphy In colPoleParam
                ' Here the host's own range is tested against each other pole's range, and the
                ' stored heights are those of the other pole.
                Dim upHeight As Integer = hostUpheight
                Dim downHeight As Integer = hostDownheight

                If IsCross(upHeight, downHeight, item.upheight, item.downheight) Then
                    Dim coverLineObjs() As GraphicsBlock = Nothing '获取相交线
                    GetOverObj1Graphy(CadObj, lineGraphy, item.areaGraphy, coverLineObjs)
                    ' An empty array is also treated as no crossing here, unlike the slab, beam
                    ' and landing blocks.
                    If coverLineObjs Is Nothing OrElse coverLineObjs.Length = 0 Then Continue For
                    If IsOverGraphy1(area, item.areaGraphy) Then '剪力墙的分隔
                        '过滤实体与实体的共边
                        For Each line As GraphicsBlock In coverLineObjs
                            ' Of two poles sharing an edge, only one keeps it: with current id 500
                            ' and other id 300 the edge piece is skipped, with 300 and 500 it is
                            ' kept.
                            If curEle.Id.IntegerValue > item.elem.Id.IntegerValue AndAlso IsOnObjPath(item.areaGraphy, line) Then Continue For
                            Dim lp As New OverObjClass()
                            lp.obj = line
                            lp.upHeight = item.upheight
                            lp.downHeight = item.downheight
                            lp.id = item.elem.Id.IntegerValue
                            lp.priority = ID_Priority.Pole
                            colLevelLineParam.Add(lp)
                            wallGirderBoardLineParam.Add(lp)
                        Next
                    Else
                        '筒内部的线
                        For Each lineObj As GraphicsBlock In coverLineObjs
                            Dim lp As New OverObjClass()
                            lp.obj = lineObj
                            lp.upHeight = item.upheight
                            lp.downHeight = item.downheight
                            lp.id = item.elem.Id.IntegerValue
                            lp.priority = ID_Priority.Pole
                            colLevelLineParam.Add(lp)
                            wallGirderBoardLineParam.Add(lp)
                        Next
                    End If
                End If
            Next
        End If
        '穿楼梯预留孔
        If colLJYParam IsNot Nothing AndAlso colLJYParam.Count > 0 Then
            For Each item As LevelLineGraphy In colLJYParam
                ' LJY items are matched purely by line crossing, with no height test and no host
                ' area classification.
                Dim crossLineObj As GraphicsBlock = LayerObjectClass.GetCrossPartObj(item.lineGraphy, lineGraphy)
                ' No crossing part means the item contributes nothing.
                If crossLineObj Is Nothing Then Continue For
                Dim lp As New OverObjClass()
                lp.obj = crossLineObj
                lp.upHeight = item.upheight
                lp.downHeight = item.downheight
                lp.id = item.elem.Id.IntegerValue
                lp.priority = ID_Priority.LJY
                colLevelLineParam.Add(lp)
                wallGirderBoardLineParam.Add(lp)
            Next
        End If

        ' An empty accumulator, counting any entries the caller passed in, returns before wall
        ' girder lines are merged in.
        If wallGirderBoardLineParam Is Nothing OrElse wallGirderBoardLineParam.Count = 0 Then
            Return colLevelLineParam
        End If
        If wallGirderLineParam IsNot Nothing AndAlso wallGirderLineParam.Count > 0 Then
            For Each item As OverObjClass In wallGirderLineParam
                ' Entries with id 0 or Nothing are ignored; the others are relabelled WallGirder
                ' and added to the result only, not to the accumulator.
                If item Is Nothing OrElse item.id = 0 Then Continue For
                item.priority = ID_Priority.WallGirder
                colLevelLineParam.Add(item)
            Next
        End If
        Return colLevelLineParam
    End Function
    ''' <summary>
    ''' 获取所在情况
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="colCalcCondition"></param>
    ''' <param name="len"></param>
    ''' <param name="remark"></param>
    ''' <remarks></remarks>
    Private Sub GetLenInstanceRemark(ByVal key As String, ByVal colCalcCondition As Collection, ByVal len As Double, ByRef remark As String)
        ' No conditions or a non-positive length leave remark unchanged.
        If colCalcCondition Is Nothing OrElse colCalcCondition.Count = 0 OrElse len <= 0 Then Return
        ' Rounds to two decimals, halves away from zero, before comparing; e.g. 1.125 becomes
        ' 1.13.
        len = Math.Round(len, 2, MidpointRounding.AwayFromZero)
        Dim value As String = String.Empty
        Dim values() As String = Nothing
        ' The condition value is a list of thresholds separated by full-width "；" if one is
        ' present, otherwise by ";".
        If key <> "" AndAlso colCalcCondition.Contains(key) Then
            value = CType(colCalcCondition(key), CalcCondition).value
            If value.Length > 0 Then
                If value.Contains("；") Then
                    values = value.Split("；")
                Else
                    values = value.Split(";")
                End If
            End If
        End If
        ' A missing key or empty value yields no values, so nothing is appended.
        If values Is Nothing OrElse values.Length <= 0 Then Return
        ' Thresholds are converted with CDbl at each comparison, so a non-numeric entry throws
        ' here or below; with "1;2;3" and len 0.5 the remark gains "≤1；".
        If len <= CDbl(values(0)) Then
            remark += "≤" + values(0) + "；"
            Return
        End If
        ' Above the last threshold, e.g. len 4 with "1;2;3", the remark gains ">3；"; with a single
        ' threshold "2" a length is always labelled either "≤2；" or ">2；".
        If len > CDbl(values(values.GetUpperBound(0))) Then
            remark += ">" + values(values.GetUpperBound(0)) + "；"
            Return
        End If
        Dim index As Integer
        ' Each pair of neighbouring thresholds is checked; with "1;2;3" and len 2.5, i = 1 matches
        ' and "2-3；" is appended. The loop does not stop at the first match, and remark is
        ' appended to, never replaced.
        For i As Integer = 0 To values.Length - 2
            index = i + 1
            If len > CDbl(values(i)) AndAlso len <= CDbl(values(index)) Then
                remark += values(i) + "-" + values(index) + "；"
            End If
        Next
    End Sub
#End Region

End Class
