' Works out two take-offs for the current board element (curEle, CurGraphy) in the shared
' decoration class. GetDoorShadowArea goes through the family instances that cross the board and
' keeps those that overlap it in height or sit near its mid-height. For each one whose location
' line runs parallel to, and close to, a bottom edge of the board, it adds overlap length times
' (host wall thickness − flowArea). GetWalllByfloorGroud1 filters the crossing walls by height and
' builds a band around each wall's extended midline. It clips the board outline, or a given line,
' to that band, adds the clipped lengths, and passes each piece to CalcMCDLen to total door/window
' lengths and areas. Both methods record element ids in col3DCheckId, keyed by the id string.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitLib
Imports System.Math

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns the summed area halved, or 0 when colCrossMCD is Nothing or empty; col3DCheckId
    ''' gains the id of each instance that added area.
    ''' </summary>
    Private Function GetDoorShadowArea(ByVal colCrossMCD As Collection, ByRef col3DCheckId As Collection) As Double
        Dim mjArea As Double = 0
        If colCrossMCD IsNot Nothing AndAlso colCrossMCD.Count <> 0 Then
            Dim BoardMinHeight As Double = 0
            Dim BoardMaxHeight As Double = 0
            Dim downSpace As Double = 0
            If (TypeOf (curEle) Is Floor) Then
                ' The parameter comes back in feet, and 304.8 converts it to millimetres before
                ' the 2 is taken off; for example −0.5 ft gives −152.4 − 2 = −154.4.
                downSpace = curEle.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble * 304.8 - 2
            Else
                If curEle.Parameter(BuiltInParameter.CEILING_HEIGHTABOVELEVEL_PARAM) Is Nothing Then
                    downSpace = 0
                Else
                    downSpace = curEle.Parameter(BuiltInParameter.CEILING_HEIGHTABOVELEVEL_PARAM).AsDouble * 304.8 - 2
                End If
            End If
            ' Only a downward offset is kept: a parameter of 1 ft gives 302.8, which is clamped to
            ' 0, while 0 ft gives −2 and stays −2.
            If downSpace > 0 Then downSpace = 0
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, BoardMinHeight, BoardMaxHeight)
            For Each cdtElem As Element In colCrossMCD
                If (TypeOf cdtElem Is FamilyInstance) Then
                    Dim mcdMinHeight As Double = 0
                    Dim mcdMaxHeight As Double = 0
                    MemoryProperDataClass.GetMCDRealUDHeight(m_doc, cdtElem, mcdMinHeight, mcdMaxHeight)
                    ' Assigning a Double to an Integer rounds to the nearest whole number, so
                    ' IsCross compares whole-millimetre ranges while the mid-height tests below
                    ' still use the unrounded Doubles.
                    Dim offMinHeight As Integer = BoardMinHeight
                    Dim offMaxHeight As Integer = BoardMaxHeight
                    Dim meMinHeight As Integer = mcdMinHeight
                    Dim meMaxHeight As Integer = mcdMaxHeight
                    Dim value As Integer = 0
                    ' An instance also passes if its top, as is or lowered by downSpace, lies
                    ' within 52 of the board's mid-height; for a board from 0 to 200 (mid 100), a
                    ' top at 140 passes because |140 − 100| = 40.
                    If IsCross(offMinHeight, offMaxHeight, meMinHeight, meMaxHeight, value) OrElse
                        Abs(mcdMaxHeight - (BoardMaxHeight + BoardMinHeight) / 2) <= 52 OrElse Abs(mcdMaxHeight + downSpace - (BoardMaxHeight + BoardMinHeight) / 2) <= 52 Then

                        Dim bottomLineObj As Collection = BaseGraphy.TransAreaobjToLineObj(BaseGraphy.GetBoardBottomAreaObj(curEle))
                        ' With no bottom edges the method returns at once with whatever has been
                        ' added so far, skipping the halving at the end.
                        If bottomLineObj Is Nothing OrElse bottomLineObj.Count = 0 Then Return mjArea
                        Dim strSgqd As String = RevitDBOClass.GetProperValue(cdtElem, m_doc, "2r?44i0l7.12:74")
                        Dim flowArea As Double = 0
                        ' flowArea is read from the instance's type, not the instance, and stays 0
                        ' unless the text is numeric; it is subtracted from the host thickness in
                        ' every area added below.
                        Dim mStr As String = RevitDBOClass.GetProperValue(m_doc.GetElement(cdtElem.GetTypeId), m_doc, "2r?44i0l7.64c")
                        If mStr IsNot Nothing AndAlso IsNumeric(mStr) Then
                            flowArea = CDbl(mStr)
                        End If
                        Dim towPtlist As Collection
                        ' Instances with this property value are split into several level lines by
                        ' ConstructMLCLocation, and each line gets its own height test; every
                        ' other instance uses one location line from ConstructDoorWindowLocation.
                        If strSgqd = "2:96d29b=375l1=12840" Then
                            towPtlist = BaseGraphy.ConstructMLCLocation(m_doc, cdtElem)
                            For Each tObj As LevelLineGraphy In towPtlist
                                ' The level line's own heights replace the instance-wide ones, so
                                ' the same height test as above is run again for each line.
                                mcdMinHeight = tObj.upheight
                                mcdMaxHeight = tObj.downheight
                                offMinHeight = BoardMinHeight
                                offMaxHeight = BoardMaxHeight
                                meMinHeight = mcdMinHeight
                                meMaxHeight = mcdMaxHeight
                                value = 0
                                If IsCross(offMinHeight, offMaxHeight, meMinHeight, meMaxHeight, value) OrElse
                                    Abs(mcdMaxHeight - (BoardMaxHeight + BoardMinHeight) / 2) <= 52 OrElse Abs(mcdMaxHeight + downSpace - (BoardMaxHeight + BoardMinHeight) / 2) <= 52 Then
                                    Dim doorLineObj As CadLib.GraphicsBlock = tObj.lineGraphy
                                    Dim hostElem As Element = CType(cdtElem, FamilyInstance).Host
                                    If hostElem IsNot Nothing AndAlso doorLineObj IsNot Nothing Then
                                        Dim hostPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, hostElem)
                                        For Each obj As GraphicsBlock In bottomLineObj
                                            If LayerObjectClass.IsParallelObj(obj, doorLineObj) Then
                                                Dim towobjDist = GetTowObjDist(obj, doorLineObj)
                                                ' A bottom edge counts only if it lies within half
                                                ' the host thickness plus 10 of the door line; with
                                                ' a 200 host the limit is 110, so a distance of 100
                                                ' passes.
                                                If (towobjDist - hostPly / 2 - 10 <= 0) Then
                                                    Dim parPt As New PointDouble
                                                    Dim endPt As New PointDouble
                                                    obj.GetBegEndPoint(parPt, endPt)
                                                    ' The door line is moved by that distance toward the
                                                    ' edge's start point so the overlap is measured
                                                    ' along the edge itself.
                                                    Dim cDistx = LayerObjectClass.GetCrossPartLen(LayerObjectClass.GetMoveObj(doorLineObj, towobjDist, parPt), obj)
                                                    ' Very short overlaps are dropped: 900 × 200 =
                                                    ' 180000 passes, but 4 × 200 = 800 does not.
                                                    If cDistx * hostPly >= 1000 Then
                                                        ' With an overlap of 900, host thickness 200 and
                                                        ' flowArea 20, this adds 900 × 180 = 162000.
                                                        mjArea = mjArea + cDistx * (hostPly - flowArea)
                                                        ' Checking by key first matters because
                                                        ' Collection.Add throws on a duplicate key, and one
                                                        ' instance can match several edges or level lines.
                                                        If Not col3DCheckId.Contains(cdtElem.Id.IntegerValue.ToString) Then col3DCheckId.Add(cdtElem.Id.IntegerValue, cdtElem.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        Else
                            Dim doorLineObj As CadLib.GraphicsBlock = BaseGraphy.ConstructDoorWindowLocation(m_doc, cdtElem)
                            Dim hostElem As Element = CType(cdtElem, FamilyInstance).Host
                            If hostElem IsNot Nothing AndAlso doorLineObj IsNot Nothing Then
                                Dim hostPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, hostElem)
                                For Each obj As GraphicsBlock In bottomLineObj
                                    If LayerObjectClass.IsParallelObj(obj, doorLineObj) Then
                                        Dim towobjDist = GetTowObjDist(obj, doorLineObj)
                                        If (towobjDist - hostPly / 2 - 10 <= 0) Then
                                            Dim parPt As New PointDouble
                                            Dim endPt As New PointDouble
                                            obj.GetBegEndPoint(parPt, endPt)
                                            Dim cDistx = LayerObjectClass.GetCrossPartLen(LayerObjectClass.GetMoveObj(doorLineObj, towobjDist, parPt), obj)
                                            If cDistx * hostPly >= 1000 Then
                                                If Not col3DCheckId.Contains(cdtElem.Id.IntegerValue.ToString) Then col3DCheckId.Add(cdtElem.Id.IntegerValue, cdtElem.Id.IntegerValue.ToString)
                                                mjArea = mjArea + cDistx * (hostPly - flowArea)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If

                    End If
                End If
            Next
            ' The total is halved before returning; 162000 added in total gives 81000.
            Return mjArea / 2

        End If
        Return mjArea
    End Function

    ''' <summary>
    ''' Adds into the ByRef totals mcdLen, fszcLen, windowArea and windowsideArea, and passes
    ''' formula and windowsideFormula straight through to CalcMCDLen; when qjLineObj is Nothing the
    ''' board outline CurGraphy is clipped instead of that line.
    ''' </summary>
    Private Sub GetWalllByfloorGroud1(ByVal colCrossWall As Collection, ByVal ldmElem As Element,
                                       ByVal doc As Document, ByVal app As Application,
                                       ByVal qjHeight As Integer,
                                       ByVal DedMcmPRECISION As Double,
                                       ByRef mcdLen As Double, ByRef fszcLen As Double, ByRef windowArea As Double, ByRef formula As String, ByRef windowsideArea As Double,
                                       ByRef windowsideFormula As String, ByRef col3DCheckId As Collection, ByVal qjLineObj As CadLib.GraphicsBlock,
                                       ByVal qjElem As Element)
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Exit Sub

        Dim attachMinHeight As Integer = 0
        Dim attachMaxHeight As Integer = 0
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ldmElem, attachMinHeight, attachMaxHeight)
        ' ldmPly uses qjElem, not ldmElem, and it widens each wall band below.
        Dim ldmPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, qjElem)
        For Each cdtElem As Element In colCrossWall
            If (TypeOf cdtElem Is Wall) Then
                Dim meMinHeight As Integer = 0
                Dim meMaxHeight As Integer = 0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, cdtElem, meMinHeight, meMaxHeight)
                ' With no qjElem, a wall is kept only if its bottom is above the ldmElem bottom
                ' and either its top is within 10 of that bottom or the two height ranges pass
                ' IsCross.
                If qjElem Is Nothing Then
                    If meMinHeight <= attachMinHeight Then Continue For
                    Dim value As Integer = 0
                    If Not (Abs(meMaxHeight - attachMinHeight) < 10 OrElse IsCross(attachMinHeight, attachMaxHeight, meMinHeight, meMaxHeight, value)) Then Continue For
                Else
                    Dim qjMinHeight As Double = 0
                    Dim qjMaxHeight As Double = 0
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, qjElem, qjMinHeight, qjMaxHeight)
                    Dim value As Integer = 0
                    ' With a qjElem, the wall only has to pass IsCross against that element's
                    ' height range.
                    If Not IsCross(qjMinHeight, qjMaxHeight, meMinHeight, meMaxHeight, value) Then Continue For
                End If
                Dim areaObj As CadLib.GraphicsBlock = BaseGraphy.ConstructWallAreaObj(cdtElem)
                Dim midLineObj As CadLib.GraphicsBlock = BaseGraphy.GetWallMidlineObj(cdtElem)
                If midLineObj IsNot Nothing Then
                    Dim meply As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, cdtElem)
                    midLineObj = ExtendWallMidLineGraphy(cdtElem, midLineObj, False)
                    If midLineObj IsNot Nothing Then
                        ' The band's half-width is the mean of the two thicknesses plus
                        ' DedMcmPRECISION, rounded by CInt; for 200 and 100 with 5 this gives 155.
                        ' If the midline cannot be extended, the area object from
                        ' ConstructWallAreaObj is used as it is.
                        areaObj = BaseGraphy.GetAreaObj(midLineObj, CInt((meply + ldmPly) / 2 + DedMcmPRECISION))
                    End If

                    If OverlayClass.IsOverGraphy(CurGraphy, areaObj) Then
                        If qjLineObj Is Nothing Then
                            If TypeOf CurGraphy Is UnionBlock Then
                                Dim UnionCurGraphy As UnionBlock = CType(CurGraphy, UnionBlock)
                                ' UnionBlock.data is walked from 1 to Count, which matches the
                                ' 1-based indexing of a VB Collection.
                                For i As Integer = 1 To UnionCurGraphy.data.Count
                                    Dim tarr() As GraphicsBlock = Nothing
                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CType(UnionCurGraphy.data(i), CadLib.GraphicsBlock), areaObj, tarr)
                                    If tarr IsNot Nothing Then
                                        For Each obj As GraphicsBlock In tarr
                                            If obj IsNot Nothing Then
                                                ' A clipped piece counts if it runs parallel to the
                                                ' wall midline, or if it does not lie on the board
                                                ' outline's own path.
                                                If LayerObjectClass.IsParallelObj(obj, midLineObj) OrElse
                                                    Not OverlayClass.IsOnObjPath(CurGraphy, obj) Then
                                                    Dim tdistLen As Double = obj.CalcLen
                                                    fszcLen += tdistLen
                                                    Dim hostLineGraphy As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, cdtElem)
                                                    Dim pt1 As New PointDouble
                                                    Dim pt2 As New PointDouble
                                                    hostLineGraphy.GetBegEndPoint(pt1, pt2)
                                                    Dim pt3 As New PointDouble
                                                    Dim pt4 As New PointDouble
                                                    obj.GetBegEndPoint(pt3, pt4)
                                                    ' The piece is moved onto the wall's component line,
                                                    ' by the distance from its line to that line's start
                                                    ' point, so CalcMCDLen measures it along the wall;
                                                    ' the distance is rounded to an Integer.
                                                    Dim moveDist As Integer = ComponentMath.GetPtToLine(pt3, pt4, pt1)
                                                    Dim secondGraphy = LayerObjectClass.GetMoveObj(obj, moveDist, pt1)
                                                    ' windowArea1 starts at 0 for each call so that only
                                                    ' this piece's window area is added to the running
                                                    ' windowArea.
                                                    Dim windowArea1 As Double = 0
                                                    mcdLen += CalcMCDLen(cdtElem, secondGraphy, qjHeight, DedMcmPRECISION, windowArea1, formula, windowsideArea, windowsideFormula, col3DCheckId, qjElem)
                                                    windowArea += windowArea1
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Else
                            ' Clipping qjLineObj applies no parallel or on-path filter, so every
                            ' non-null piece inside the band is counted.
                            Dim tarr() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, qjLineObj, areaObj, tarr)
                            If tarr IsNot Nothing Then
                                For Each obj As GraphicsBlock In tarr
                                    If obj IsNot Nothing Then
                                        Dim tdistLen As Double = obj.CalcLen
                                        fszcLen += tdistLen
                                        Dim hostLineGraphy As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, cdtElem)
                                        Dim pt1 As New PointDouble
                                        Dim pt2 As New PointDouble
                                        hostLineGraphy.GetBegEndPoint(pt1, pt2)
                                        Dim pt3 As New PointDouble
                                        Dim pt4 As New PointDouble
                                        obj.GetBegEndPoint(pt3, pt4)
                                        Dim moveDist As Integer = ComponentMath.GetPtToLine(pt3, pt4, pt1)
                                        Dim secondGraphy = LayerObjectClass.GetMoveObj(obj, moveDist, pt1)
                                        Dim windowArea1 As Double = 0
                                        mcdLen += CalcMCDLen(cdtElem, secondGraphy, qjHeight, DedMcmPRECISION, windowArea1, formula, windowsideArea, windowsideFormula, col3DCheckId, qjElem)
                                        windowArea += windowArea1
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Drops the last character, which is taken to be a trailing separator, and wraps the rest
        ' in brackets, so "1.2+3.4+" becomes "[1.2+3.4]"; an empty or Nothing formula is left
        ' unchanged.
        If formula IsNot Nothing AndAlso formula.Length > 0 Then formula = "[" & formula.Substring(0, formula.Length - 1) & "]"
    End Sub

End Class
