' Works out how much of a wall's current cross-section is taken up by poles that cross it. It
' handles two sources: Revit elements in colCrossPole and prebuilt PoleInfo records in
' colCrossRFQPole. For each pole whose height range overlaps the wall and whose plan area overlaps
' the wall outline, it chooses between counting the overlap as length or as volume. The choice
' depends on the wall's parallel mid lines, the pole's area type and whether the overlap covers
' the full wall height. Totals come back through the return value and ByRef arguments, and the
' poles that were kept are appended to shared collections.
Imports AdWindows
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Grid
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI

Imports CadLib
Imports CadLib.CAD
Imports CptLib
Imports CptLib.LogClass
Imports CPTCalc.BaoWenRVT
Imports CPTCalc.SubMainCal
Imports ElevationLib.MemoryProperDataClass
Imports Graphics2DLib.Graphics2D
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.VectorMath

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "属性"

#Region "杆件"

    ''' <summary>
    ''' Returns only the regular pole length; the other totals go out through poleVol, rfqPolelen
    ''' and rfqPoleVol. PoleObjs is appended to rather than reset, so it keeps anything the caller
    ''' passed in. col3DCheckId must already exist, because the method calls Contains on it without
    ''' creating it.
    ''' </summary>
    Private Function CalcPoleLen(colCrossPole As Collection, colCrossRFQPole As List(Of PoleInfo), cutObj As GraphicsBlock, isUltra As Boolean, ByRef PoleObjs() As GraphicsBlock, ByRef poleVol As Double, ByRef rfqPolelen As Double, ByRef rfqPoleVol As Double, ByRef colPoleAreaObj As Collection, ByRef col3DCheckId As Collection) As Double
        Dim polelen As Double = 0
        poleVol = 0
        rfqPolelen = 0
        rfqPoleVol = 0
        ' The colSubVolPole field is recreated on every call, so it holds only ids of poles that
        ' added volume during this call.
        colSubVolPole = New Collection
        ' When both inputs are empty, the method returns before colPoleAreaObj is replaced, so the
        ' caller's collection is left as it was.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            If colCrossRFQPole Is Nothing OrElse colCrossRFQPole.Count = 0 Then Return 0
        End If
        colPoleAreaObj = New Collection

        ' These mid lines decide the length-or-volume split below; when there are none, every
        ' overlapping pole is counted as length.
        Dim parallelLines1() As GraphicsBlock = GetWallSideParallelMidLine(curEle, False)
        Dim cutWallGraphy As GraphicsBlock = GetWallGraphy(curEle)
        Dim wallwidth As Double = 0
        If TypeOf curEle Is Wall Then wallwidth = CType(curEle, Wall).Width

        Dim tempAreaObj As GraphicsBlock
        If colCrossPole Is Nothing = False Then
            For Each pEle As Element In colCrossPole
                Dim ju As New Judgement

                Dim UpH As Integer = 0
                Dim DownH As Integer = 0
                Dim polebottomH As Double = UpH
                Dim poletopH As Double = DownH
                ' The absolute heights are filled in by reference and then rounded to integers
                ' with CInt. Both are needed for the overlap test.
                GetPoleAbsoluteUDHeight(m_doc, pEle, polebottomH, poletopH)
                DownH = CInt(poletopH)
                UpH = CInt(polebottomH)

                Dim OverlayHeight As Integer = 0
                ' Poles whose height range does not cross the wall's upheight/downHeight band are
                ' skipped. OverlayHeight is the figure later used to size any volume.
                If Not IsCross(upheight, downHeight, UpH, DownH, OverlayHeight) Then Continue For

                Dim areapolelen As Double = 0.0
                Dim polebottomUpH() As GraphicsBlock = Nothing
                tempAreaObj = Nothing

                If GetComponentAreaGraphy(m_doc, m_app, pEle, tempAreaObj) = False Then Continue For
                ' A pole with no area graphic or a zero area is skipped before any overlap work.
                If tempAreaObj Is Nothing OrElse tempAreaObj.CalcArea <= 0 Then Continue For

                If IsOverGraphy1(tempAreaObj, cutWallGraphy) = False Then Continue For

                ' Sums the lengths of the pieces where the pole area overlaps the current wall
                ' graphic. This sum is what gets added when the pole is counted as length.
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tempAreaObj, polebottomUpH)
                If polebottomUpH Is Nothing = False Then
                    For Each pBlock As GraphicsBlock In polebottomUpH
                        areapolelen += pBlock.CalcLen
                    Next
                End If

                Dim hasPoleVol As Boolean = False

                ' When IsGZZMYC is true, nothing is added to any total, but the pole is still
                ' recorded in PoleObjs and colPoleAreaObj further down.
                If ju.IsGZZMYC(m_doc, pEle, tempAreaObj) = True Then
                Else
                    If parallelLines1 Is Nothing OrElse parallelLines1.Length = 0 Then
                        polelen += areapolelen
                        If Not col3DCheckId.Contains(pEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(pEle.Id.IntegerValue, pEle.Id.IntegerValue.ToString)
                    Else
                        Dim has3DModel As Boolean = False
                        ' has3DModel becomes true as soon as any mid line is not over the pole
                        ' area.
                        For Each pLine As GraphicsBlock In parallelLines1
                            If IsLineOverAreaGraphy(pLine, tempAreaObj) = False Then
                                has3DModel = True
                                Exit For
                            End If
                        Next

                        ' For AbsoluteModel poles, a further test can clear has3DModel when the
                        ' pole origin sits on every mid line.
                        If has3DModel = True AndAlso PoleBase.GetElemAreaType(m_doc, pEle) = AbsoluteModel Then
                            Dim poleGraphy As GraphicsBlock = Nothing
                            GetGraphy(m_doc, m_app, pEle, poleGraphy)

                            Dim polePrecord As Double = 0
                            If poleGraphy IsNot Nothing Then
                                ' polePrecord is a radius derived from the pole's plan area. It
                                ' serves as the tolerance for the distance test below.
                                polePrecord = GetPoleRadius(pEle, poleGraphy.CalcArea)
                            End If

                            Dim poleOrgPos As New PointDouble

                            Dim location As Location = pEle.Location
                            If TypeOf location Is LocationPoint Then
                                Dim ptFoot As XYZ = CType(location, LocationPoint).Point

                                If ptFoot IsNot Nothing Then
                                    ' The Revit location point is in feet and is scaled by foot2mm
                                    ' to match the graphic coordinates.
                                    poleOrgPos = New PointDouble(ptFoot.X * CadLib.BaseConstrants.foot2mm, ptFoot.Y * CadLib.BaseConstrants.foot2mm)
                                End If
                            End If

                            If IsPtDblNothing(poleOrgPos) = False Then
                                Dim isLine As Boolean = True
                                For Each pLine As GraphicsBlock In parallelLines1
                                    Dim blkPt1 As PointDouble
                                    Dim blkPt2 As PointDouble
                                    blkPt1 = Nothing
                                    blkPt2 = Nothing
                                    pLine.GetBegEndPoint(blkPt1, blkPt2)

                                    If IsPtDblNothing(blkPt1) = False AndAlso IsPtDblNothing(blkPt2) = False Then
                                        Dim blkToOrgDis As Double = GetPtToLine(blkPt1, blkPt2, poleOrgPos)
                                        ' A line counts as off the pole only when the distance
                                        ' beats the radius by at least 1. With radius 200, a
                                        ' distance of 200.5 keeps isLine true, while 250 clears
                                        ' it. Lines missing an end point are ignored.
                                        If blkToOrgDis > polePrecord AndAlso Math.Abs(blkToOrgDis - polePrecord) >= 1 Then
                                            isLine = False
                                            Exit For
                                        End If
                                    End If
                                Next

                                ' A pole centred on all mid lines is treated as not 3D, so it
                                ' falls to the wall-height test.
                                If isLine = True Then has3DModel = False
                            End If
                        End If
                        If has3DModel = True Then
                            If isUltra Then
                                ' In ultra mode the bottom is raised by CGCondition first. With
                                ' DownH 2000 and UpH 2050 and a CGCondition of 100, the pole is
                                ' dropped. With UpH 3000, DownH becomes 2100 and the overlap is
                                ' recomputed. A skip here also leaves the pole out of PoleObjs.
                                If DownH + CGCondition >= UpH Then Continue For
                                DownH += CGCondition
                                If Not IsCross(upheight, downHeight, UpH, DownH, OverlayHeight) Then Continue For
                            End If
                            ' The volume is the plan overlap with the wall outline multiplied
                            ' through OverlayHeight.
                            poleVol += GetOverlayVolume(tempAreaObj, cutWallGraphy, OverlayHeight)
                            hasPoleVol = True
                            If Not col3DCheckId.Contains(pEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(pEle.Id.IntegerValue, pEle.Id.IntegerValue.ToString)
                        Else
                            Dim wallHeight As Double = GetWallHeight(m_doc, curEle)

                            ' An overlap within 1 of the wall height is counted as length. For
                            ' example, with a wall of 3000, an overlap of 2999.5 adds length, but
                            ' an overlap of 1500 adds volume.
                            If Math.Abs(OverlayHeight - wallHeight) < 1 Then
                                polelen += areapolelen
                            Else
                                If isUltra Then
                                    If DownH + CGCondition >= UpH Then Continue For
                                    DownH += CGCondition
                                    If Not IsCross(upheight, downHeight, UpH, DownH, OverlayHeight) Then Continue For
                                End If
                                poleVol += GetOverlayVolume(tempAreaObj, cutWallGraphy, OverlayHeight)
                                hasPoleVol = True
                            End If
                            If Not col3DCheckId.Contains(pEle.Id.IntegerValue.ToString) Then col3DCheckId.Add(pEle.Id.IntegerValue, pEle.Id.IntegerValue.ToString)
                        End If
                    End If
                End If

                ' Regular pole ids are added without a Contains check, keyed by the id string.
                If hasPoleVol Then
                    colSubVolPole.Add(pEle.Id.IntegerValue, CStr(pEle.Id.IntegerValue))
                End If

                ' The array grows by one slot per kept pole, and that new slot receives the area
                ' graphic.
                If PoleObjs Is Nothing Then
                    ReDim PoleObjs(0)
                Else
                    ReDim Preserve PoleObjs(PoleObjs.Length)
                End If
                PoleObjs(PoleObjs.Length - 1) = tempAreaObj
                ' The recorded downHeight is the value after any ultra-mode raise.
                Dim pole As New OverObjClass
                pole.obj = tempAreaObj
                pole.id = pEle.Id.IntegerValue
                pole.upHeight = UpH
                pole.downHeight = DownH
                colPoleAreaObj.Add(pole)
            Next
        End If
        ' RFQ poles follow the same steps, with these differences. Their heights, area and type
        ' come from PoleInfo, and there is no IsGZZMYC test. Their results go to rfqPolelen and
        ' rfqPoleVol.
        If colCrossRFQPole Is Nothing = False Then
            For Each rfqpole As PoleInfo In colCrossRFQPole
                Dim ju As New Judgement
                Dim UpH As Integer = rfqpole.upHeight
                Dim DownH As Integer = rfqpole.downHeight

                Dim OverlayHeight As Integer = 0
                If Not IsCross(upheight, downHeight, UpH, DownH, OverlayHeight) Then Continue For

                Dim areapolelen As Double = 0.0
                Dim polebottomUpH() As GraphicsBlock = Nothing
                tempAreaObj = rfqpole.areaObj
                If tempAreaObj Is Nothing OrElse tempAreaObj.CalcArea <= 0 Then Continue For

                If IsOverGraphy1(tempAreaObj, cutWallGraphy) = False Then Continue For

                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tempAreaObj, polebottomUpH)
                If polebottomUpH Is Nothing = False Then
                    For Each pBlock As GraphicsBlock In polebottomUpH
                        areapolelen += pBlock.CalcLen
                    Next
                End If

                Dim hasPoleVol As Boolean = False

                If parallelLines1 Is Nothing OrElse parallelLines1.Length = 0 Then
                    rfqPolelen += areapolelen

                    If Not col3DCheckId.Contains(rfqpole.id.ToString) Then col3DCheckId.Add(rfqpole.id, rfqpole.id.ToString)
                Else
                    Dim has3DModel As Boolean = False
                    For Each pLine As GraphicsBlock In parallelLines1
                        If IsLineOverAreaGraphy(pLine, tempAreaObj) = False Then
                            has3DModel = True
                            Exit For
                        End If
                    Next

                    If has3DModel = True AndAlso rfqpole.areaType = AbsoluteModel Then
                        Dim poleGraphy As GraphicsBlock = rfqpole.areaObj

                        Dim polePrecord As Double = 0
                        If poleGraphy IsNot Nothing Then
                            ' There is no element here, so Nothing is passed and the radius comes
                            ' from the area alone.
                            polePrecord = GetPoleRadius(Nothing, poleGraphy.CalcArea)
                        End If

                        ' The pole origin is taken from the area's bounding rectangle, not from a
                        ' Revit location.
                        Dim poleOrgPos As PointDouble = GetOriginPtByMbr(poleGraphy.DblMbr)

                        If IsPtDblNothing(poleOrgPos) = False Then
                            Dim isLine As Boolean = True
                            For Each pLine As GraphicsBlock In parallelLines1
                                Dim blkPt1 As New PointDouble
                                Dim blkPt2 As New PointDouble

                                pLine.GetBegEndPoint(blkPt1, blkPt2)

                                If IsPtDblNothing(blkPt1) = False AndAlso IsPtDblNothing(blkPt2) = False Then
                                    Dim blkToOrgDis As Double = GetPtToLine(blkPt1, blkPt2, poleOrgPos)
                                    If blkToOrgDis > polePrecord AndAlso Math.Abs(blkToOrgDis - polePrecord) >= 1 Then
                                        isLine = False
                                        Exit For
                                    End If
                                End If
                            Next

                            If isLine = True Then has3DModel = False
                        End If
                    End If

                    If has3DModel = True Then
                        If isUltra Then
                            If DownH + CGCondition >= UpH Then Continue For
                            DownH += CGCondition
                            If Not IsCross(upheight, downHeight, UpH, DownH, OverlayHeight) Then Continue For
                        End If
                        rfqPoleVol += GetOverlayVolume(tempAreaObj, cutWallGraphy, OverlayHeight)
                        hasPoleVol = True

                        If Not col3DCheckId.Contains(rfqpole.id.ToString) Then col3DCheckId.Add(rfqpole.id, rfqpole.id.ToString)
                    Else
                        Dim wallHeight As Double = GetWallHeight(m_doc, curEle)
                        If Math.Abs(OverlayHeight - wallHeight) < 1 Then
                            rfqPolelen += areapolelen
                        Else
                            If isUltra Then
                                If DownH + CGCondition >= UpH Then Continue For
                                DownH += CGCondition
                                If Not IsCross(upheight, downHeight, UpH, DownH, OverlayHeight) Then Continue For
                            End If
                            rfqPoleVol += GetOverlayVolume(tempAreaObj, cutWallGraphy, OverlayHeight)
                            hasPoleVol = True
                        End If
                        If Not col3DCheckId.Contains(rfqpole.id.ToString) Then col3DCheckId.Add(rfqpole.id, rfqpole.id.ToString)
                    End If
                End If

                ' Unlike the regular loop, this checks first, so an RFQ id already recorded
                ' earlier in this call is not added twice.
                If hasPoleVol AndAlso colSubVolPole.Contains(CStr(rfqpole.id)) = False Then
                    colSubVolPole.Add(rfqpole.id, CStr(rfqpole.id))
                End If

                If PoleObjs Is Nothing Then
                    ReDim PoleObjs(0)
                Else
                    ReDim Preserve PoleObjs(PoleObjs.Length)
                End If
                PoleObjs(PoleObjs.Length - 1) = tempAreaObj
                Dim pole As New OverObjClass
                pole.obj = tempAreaObj
                pole.id = rfqpole.id
                pole.upHeight = UpH
                pole.downHeight = DownH
                colPoleAreaObj.Add(pole)
            Next
        End If

        ' The RFQ length is not included here; callers read it from rfqPolelen.
        Return polelen
    End Function

#End Region

#End Region

End Class
