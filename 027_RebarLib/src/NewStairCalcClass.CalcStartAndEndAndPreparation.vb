' Prepares the geometry for the stair run calculation and picks landing girders and walls by
' intersecting plan lines with outline segments and arcs. CalcPreparation intersects the run's
' plan line with the run's top graphics and lifts each hit to its elevation. From those points it
' builds a StairCalcParaClass: start and end points, direction vectors and the sine, cosine and
' tangent of the slope. CalcStartAndEndXyz, CalcNewBegAndEndXyz and CalcStartAndEnd then use those
' parameters to move points onto or along the run solid. CalcOffsetHeight caches its result in
' _offsetHeight for later calls. Millimetre lengths are divided by 304.8 to get Revit's internal
' feet.
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI
Imports System.Runtime.InteropServices
Imports Autodesk.Revit
Imports System.Math
Imports Autodesk.Revit.Creation
Imports CADLib
Imports Func


Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Stores a point and its girder info in dic as a Collection (point first, girderInfo second)
    ''' under "0ddText" for xyz1 and "0uuText" for xyz2. A point that IsSameXYZ matches to its
    ''' reference is not stored, and any earlier entry under that key stays.
    ''' </summary>
    Private Sub SetStartAndEnd(
            ByRef dic As Dictionary(Of String, Collection), ang As Double, girderInfo As GirderInfoClass,
            xyz1 As XYZ, xyz2 As XYZ, begXyz As XYZ, endXyz As XYZ)
        ' With ang exactly zero, xyz1 is checked against begXyz and xyz2 against endXyz; with any
        ' other angle, including negative ones, the pairing is swapped.
        If ang = 0 Then
            If Not ThreeDCalcClass.IsSameXYZ(xyz1, begXyz) Then
                Dim xyzCol1 As New Collection
                xyzCol1.Add(xyz1)
                xyzCol1.Add(girderInfo)
                ' Replacing an existing key instead of calling Add keeps one entry per key,
                ' because Dictionary.Add throws on a duplicate key.
                If dic.ContainsKey("0ddText") Then
                    dic("0ddText") = xyzCol1
                Else
                    dic.Add("0ddText", xyzCol1)
                End If
            End If

            If Not ThreeDCalcClass.IsSameXYZ(xyz2, endXyz) Then
                Dim xyzCol3 As New Collection
                xyzCol3.Add(xyz2)
                xyzCol3.Add(girderInfo)
                If dic.ContainsKey("0uuText") Then
                    dic("0uuText") = xyzCol3
                Else
                    dic.Add("0uuText", xyzCol3)
                End If
            End If
        Else
            If Not ThreeDCalcClass.IsSameXYZ(xyz1, endXyz) Then
                Dim xyzCol1 As New Collection
                xyzCol1.Add(xyz1)
                xyzCol1.Add(girderInfo)
                If dic.ContainsKey("0ddText") Then
                    dic("0ddText") = xyzCol1
                Else
                    dic.Add("0ddText", xyzCol1)
                End If
            End If

            If Not ThreeDCalcClass.IsSameXYZ(xyz2, begXyz) Then
                Dim xyzCol3 As New Collection
                xyzCol3.Add(xyz2)
                xyzCol3.Add(girderInfo)
                If dic.ContainsKey("0uuText") Then
                    dic("0uuText") = xyzCol3
                Else
                    dic.Add("0uuText", xyzCol3)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True with resultSecXyz set to the closest intersection of curve with the solid of
    ''' the first usable girder, in collection order, that the curve actually hits. girderInfo is
    ''' overwritten for every girder examined, so after a False result it holds the last one looked
    ''' up, or is unchanged if none passed the filter.
    ''' </summary>
    Private Function GetCurveToSolidRemote(
            GirderCol As Collection, curve As Curve, ByRef girderInfo As GirderInfoClass,
            ByRef resultSecXyz As XYZ) As Boolean
        If GirderCol Is Nothing OrElse GirderCol.Count = 0 Then
            Return False
        End If

        For Each ele As Element In GirderCol
            If Not IsCanGetGirderInfo(ele) Then Continue For
            ' Ids of girders that pass IsCanGetGirderInfo must be keys of IntersectEleDic, because
            ' the indexer throws for a missing key.
            girderInfo = IntersectEleDic(ele.Id.IntegerValue)
            Dim xyz As XYZ = RebarFunc.GraphicOperation.GetTheClosestIntersection(curve, girderInfo.solid)
            If ThreeDCalcClass.IsXYZDblNothing(xyz) Then
                Continue For
            Else
                resultSecXyz = xyz
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Drops calcPara's start and end straight down by moveLen (feet) and cuts that segment with
    ''' the run solid. It then shifts the two hits along the slope. diffLen is subtracted first,
    ''' e.g. moveLen 0.5 and diffLen 0.2 give a 0.3 ft drop. If the difference is negative, the drop
    ''' becomes (strudDeep - tdbhc) / SinValue converted from millimetres.
    ''' </summary>
    Private Sub CalcStartAndEndXyz(
            moveLen As Double, calcPara As StairCalcParaClass, ByRef startXyz As XYZ, ByRef endXyz As XYZ, Optional diffLen As Double = 0)
        If moveLen - diffLen < 0 Then
            moveLen = (strudDeep - tdbhc) / calcPara.SinValue / 304.8
        Else
            moveLen -= diffLen
        End If

        startXyz = ThreeDCalcClass.GetExpendPt(calcPara.startXyz, New XYZ(0, 0, -1), moveLen)
        endXyz = ThreeDCalcClass.GetExpendPt(calcPara.endXyz, New XYZ(0, 0, -1), moveLen)
        ' Only the first two returned hits are used.
        Dim xyzList As List(Of XYZ) _
            = RebarFunc.GraphicOperation.GetOrderIntersectXyz(Line.CreateBound(startXyz, endXyz), calcPara.Solid)

        ' The start is pushed along lineVert by tdbhc / CosValue and the end is pulled back
        ' against lineVert by tdbhc / SinValue, both converted to feet.
        Dim moveLen1 As Double = tdbhc / calcPara.SinValue / 304.8
        Dim moveLen2 As Double = tdbhc / calcPara.CosValue / 304.8

        ' With fewer than two hits, startXyz and endXyz stay at the dropped points computed above.
        If xyzList.Count < 2 Then Return
        ' The hit with the smaller Z always becomes the start, whatever order the intersection
        ' list returns.
        If xyzList(0).Z > xyzList(1).Z Then
            startXyz = ThreeDCalcClass.GetExpendPt(xyzList(1), calcPara.lineVert, moveLen2)
            endXyz = ThreeDCalcClass.GetExpendPt(xyzList(0), -calcPara.lineVert, moveLen1)
        Else
            startXyz = ThreeDCalcClass.GetExpendPt(xyzList(0), calcPara.lineVert, moveLen2)
            endXyz = ThreeDCalcClass.GetExpendPt(xyzList(1), -calcPara.lineVert, moveLen1)
        End If
    End Sub

    ''' <summary>
    ''' Converts moveLen from millimetres into a slope-scaled drop in feet and runs
    ''' CalcStartAndEndXyz with no diffLen, e.g. 150 with SinValue 0.5 gives 150 / 0.5 / 304.8 ≈
    ''' 0.984 ft.
    ''' </summary>
    Private Sub CalcNewBegAndEndXyz(moveLen As Double, calcPara As StairCalcParaClass, ByRef startXyz As XYZ, ByRef endXyz As XYZ)
        Dim moveLen1 As Double = moveLen / calcPara.SinValue / 304.8

        CalcStartAndEndXyz(moveLen1, calcPara, startXyz, endXyz)
    End Sub

    ''' <summary>
    ''' Slides startXyz along lineVert until its Z reaches a target level; endXyz is passed in but
    ''' never changed. CosValue is the cosine of the slope's angle from vertical, so vertical gap /
    ''' CosValue is the distance along the slope line that covers the gap. Example: Z 10.0, target
    ''' 9.5, CosValue 0.5 gives a 1.0 ft move against lineVert.
    ''' </summary>
    Private Sub CalcStartAndEnd(stairRun As StairRunClass, calcPara As StairCalcParaClass, ByRef startXyz As XYZ, ByRef endXyz As XYZ)
        Dim moveLen As Double

        ' For runs after the first that have IsTmBeg set, the target level is lowered by a further
        ' tbHeight.
        If index > 1 AndAlso stairRun.IsTmBeg Then

            Dim newZ As Double = stairRun.lowTopZ - stairRun.tbHeight / 304.8 - tdbhc * calcPara.SinValue / 304.8
            ' An exact match leaves the point alone; any other difference, however small, moves
            ' it.
            If startXyz.Z = newZ Then
            ElseIf startXyz.Z > newZ Then
                moveLen = startXyz.Z - newZ
                startXyz = ThreeDCalcClass.GetExpendPt(startXyz, -calcPara.lineVert, moveLen / calcPara.CosValue)
            Else
                moveLen = newZ - startXyz.Z
                startXyz = ThreeDCalcClass.GetExpendPt(startXyz, calcPara.lineVert, moveLen / calcPara.CosValue)
            End If
        Else
            Dim newZ As Double = stairRun.lowTopZ - tdbhc * calcPara.SinValue / 304.8
            If startXyz.Z = newZ Then
            ElseIf startXyz.Z > newZ Then
                moveLen = startXyz.Z - newZ
                startXyz = ThreeDCalcClass.GetExpendPt(startXyz, -calcPara.lineVert, moveLen / calcPara.CosValue)
            Else
                moveLen = newZ - startXyz.Z
                startXyz = ThreeDCalcClass.GetExpendPt(startXyz, calcPara.lineVert, moveLen / calcPara.CosValue)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when midTopDic is Nothing or when fewer than two elevation points can be
    ''' built. Otherwise the points from midTopDic define the slope line, which is extended by the
    ''' run's plan length at both ends and offset sideways to form the calculation line.
    ''' </summary>
    Private Function CalcPreparation(
            runCurve As Curve, runLine As GraphicsBlock, borderHeight As Double, stairRun As StairRunClass,
            heightClass As RebarFunc.StairDataClass.StairsMaxMinClass) As StairCalcParaClass

        If stairRun.midTopDic Is Nothing Then
            Return Nothing
        End If

        Dim tbLen As Double = Sqrt(stairRun.tbHeight ^ 2 + stairRun.tbWidth ^ 2)
        Dim tbCos As Double = stairRun.tbWidth / tbLen
        Dim tbSin As Double = stairRun.tbHeight / tbLen
        Dim tbTan As Double = stairRun.tbWidth / stairRun.tbHeight

        ''#0.三维文字所在位置
        Dim pt1 As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(runCurve.GetEndPoint(0))
        ' pt1 and pt2 are the run curve's end points converted to PointDouble, used as the plan
        ' line to intersect.
        Dim pt2 As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(runCurve.GetEndPoint(1))

        Dim destPtArr() As XYZ = Nothing
        Dim runTopObj As GraphicsBlock = Nothing
        ' destPtArr is filled in midTopDic's enumeration order, so its first and last entries
        ' decide the direction of lineVert below.
        For Each pair As KeyValuePair(Of Double, GraphicsBlock()) In stairRun.midTopDic
            ' runTopObj is built only once: from the last value list when index is 1, otherwise
            ' from the first.
            If runTopObj Is Nothing Then
                Dim blockList As List(Of GraphicsBlock()) = stairRun.midTopDic.Values.ToList
                If index = 1 Then
                    runTopObj = ConstructGraphy(blockList(blockList.Count - 1))
                Else
                    runTopObj = ConstructGraphy(blockList(0))
                End If
            End If
            Dim resultPt1 As New PointDouble
            Dim resultPt2 As New PointDouble
            Dim shortDis As Double = Double.MaxValue
            Dim textPt As New PointDouble

            Dim topObjArr() As GraphicsBlock = pair.Value

            For Each item As GraphicsBlock In topObjArr
                item.GetBegEndPoint(resultPt1, resultPt2)
                Dim temPt As PointDouble = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(pt1, pt2,
                                                                                          resultPt1,
                                                                                          resultPt2)
                If GraphicsMathLib.ComponentMath.IsPtDblNothing(temPt) Then
                    Continue For
                End If

                Dim dis As Double = 0
                ' The nearest crossing is measured from pt2 when index is 1 and from pt1
                ' otherwise, so each case picks the hit closest to a different end of the run.
                If index = 1 Then
                    dis = GraphicsMathLib.ComponentMath.CalcDistance(pt2, temPt)
                Else
                    dis = GraphicsMathLib.ComponentMath.CalcDistance(pt1, temPt)
                End If

                If dis < shortDis Then
                    shortDis = dis
                    textPt = temPt
                End If
            Next

            Dim destPt As XYZ = Nothing
            If index = 1 Then
                ' The key is multiplied by 304.8 to give a millimetre elevation, e.g. 3.0 becomes
                ' 914.4. For runs other than index 1 the point is lowered by one tbHeight.
                destPt = RebarFunc.GraphicOperation.PointDoubleToXYZ(textPt, pair.Key * 304.8)
            Else
                destPt = RebarFunc.GraphicOperation.PointDoubleToXYZ(textPt, pair.Key * 304.8 - stairRun.tbHeight)
            End If

            ' The array grows by one slot per dictionary entry, and ReDim Preserve keeps the
            ' earlier points.
            If destPtArr Is Nothing Then
                ReDim destPtArr(0)
            Else
                ReDim Preserve destPtArr(UBound(destPtArr) + 1)
            End If

            destPtArr(UBound(destPtArr)) = destPt

        Next

        ' At least two points are needed to define a direction.
        If destPtArr Is Nothing OrElse destPtArr.Length < 2 Then
            Return Nothing
        End If

        ''#1.通过线段求三维文字段线段
        Dim linLen As Double = GraphicsMathLib.ComponentMath.CalcDistance(pt1, pt2) / 304.8
        ' lineVert is the unnormalised first-to-last vector. The endpoints are pushed outward
        ' along it by linLen, the run's plan length in feet.
        Dim lineVert As XYZ = destPtArr(UBound(destPtArr)) - destPtArr(0)
        Dim spt As XYZ = ThreeDCalcClass.GetExpendPt(destPtArr(0), -lineVert, linLen)
        Dim ept As XYZ = ThreeDCalcClass.GetExpendPt(destPtArr(UBound(destPtArr)), lineVert, linLen)
        ' lineD is the horizontal projection of the extended line and is passed to
        ' CalcOffsetHeight.
        Dim lineD As XYZ = New XYZ(ept.X - spt.X, ept.Y - spt.Y, 0)

        ''#2.求本段梯板线方向
        Dim varList As New List(Of Curve)
        ' vec1 lies one foot above ept, so the two curves span the vertical plane through the
        ' slope line. The negated normal of that plane is the sideways direction used to shift the
        ' line.
        Dim vec1 As XYZ = ThreeDCalcClass.GetExpendPt(ept, New XYZ(0, 0, 1), 1)
        varList.Add(Line.CreateBound(spt, ept))
        varList.Add(Line.CreateBound(ept, vec1))
        Dim moveVert As XYZ = -GetLayerNormal(varList, True)
        ' The sideways offset is tdWidth / 2 - tdbhc in millimetres, e.g. 1200 and 20 give 580 mm
        ' ≈ 1.903 ft.
        Dim sp1 As XYZ = ThreeDCalcClass.GetExpendPt(spt, moveVert, (stairRun.tdWidth / 2 - tdbhc) / 304.8)
        Dim ep1 As XYZ = ThreeDCalcClass.GetExpendPt(ept, moveVert, (stairRun.tdWidth / 2 - tdbhc) / 304.8)
        ' A second plane through spt, sp1 and ep1 supplies bevalVert, which is flipped below so
        ' that its Z is never negative.
        varList = New List(Of Curve)
        varList.Add(Line.CreateBound(spt, sp1))
        varList.Add(Line.CreateBound(sp1, ep1))

        ''#3.求三层做法扩展辅助线
        Dim bevalVert As XYZ = GetLayerNormal(varList, True)
        Dim lineFF As XYZ = ep1 - sp1

        If bevalVert.Z < 0 Then
            bevalVert = -bevalVert
        End If

        ' The stored moveVert is the opposite of the direction used to offset sp1 and ep1.
        moveVert = -moveVert

        ' angA is measured from +Z, e.g. lineFF (2, 0, 1) gives about 63.4°, sin ≈ 0.894 and cos ≈
        ' 0.447.
        Dim angA As Double = lineFF.AngleTo(New XYZ(0, 0, 1))
        Dim sinA As Double = Sin(angA)
        Dim cosA As Double = Cos(angA)
        Dim tanA As Double = Tan(angA)
        Dim offsetHeight As Double = CalcOffsetHeight(stairRun, heightClass, runTopObj, lineD)
        Dim calcPara As New StairCalcParaClass
        calcPara.startXyz = sp1
        calcPara.endXyz = ep1
        calcPara.offsetHeight = offsetHeight
        calcPara.moveVert = moveVert
        calcPara.lineVert = lineFF
        calcPara.bevalVert = bevalVert
        calcPara.SinValue = sinA
        calcPara.CosValue = cosA
        calcPara.TanValue = tanA
        calcPara.Solid = stairRun.solid
        calcPara.spt = RevitCXConversionLib.TransformGraphy.XYToPointDouble(spt)
        calcPara.ept = RevitCXConversionLib.TransformGraphy.XYToPointDouble(ept)

        Return calcPara
    End Function

    ''' <summary>
    ''' Computes the offset once and caches it in _offsetHeight, where zero means not yet computed.
    ''' A vertical line through the point GetOriginPtByMbr gives for runTopObj's bounds is cut with
    ''' the run solid. The distance between the first two hits, less half of tbHeight, is the
    ''' result. Example: hits 0.8 ft apart and tbHeight 150 give 0.8 - 75 / 304.8 ≈ 0.554 ft. Fewer
    ''' than two hits return 0 and nothing is cached.
    ''' </summary>
    Private Function CalcOffsetHeight(
            stairRun As StairRunClass, heightClass As RebarFunc.StairDataClass.StairsMaxMinClass,
            runTopObj As GraphicsBlock, spVert As XYZ) As Double
        If _offsetHeight = 0 Then
            Dim startPt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(runTopObj.DblMbr)
            ' The 10 ft margins beyond heightClass's max and min Z make the line reach past the
            ' solid at both ends.
            Dim highPt As New XYZ(startPt.X / 304.8, startPt.Y / 304.8, heightClass.MaxXYZ.Z + 10)
            Dim lowPt As New XYZ(startPt.X / 304.8, startPt.Y / 304.8, heightClass.MinXYZ.Z - 10)
            Dim vertLine As Curve = Line.CreateBound(lowPt, highPt)
            Dim pointList As List(Of XYZ) _
                = RebarFunc.GraphicOperation.GetOrderIntersectXyz(vertLine, stairRun.solid)
            If pointList.Count < 2 Then
                Return 0
            End If

            Dim varHeight As Double = ThreeDCalcClass.CalcDistance(pointList(0), pointList(1))
            _offsetHeight = varHeight - stairRun.tbHeight / 2 / 304.8
        End If

        Return _offsetHeight
    End Function

    ''' <summary>
    ''' Returns 0 for anything that is not Stairs, and 0 when the built-in parameter with the given
    ''' numeric id is missing. It returns -333 when no run lines are available. Otherwise the result
    ''' is the end-to-begin angle of the first run line minus 90, e.g. 180 becomes 90.
    ''' </summary>
    Public Function CalcStairRoateAngle(ele As Element, lineRunCol As Collection) As Double
        Dim angle As Double = 0
        If TypeOf (ele) Is Stairs Then
            If ele.Parameter(CType(-1013440, BuiltInParameter)) Is Nothing Then
                Return 0
            End If
            If lineRunCol Is Nothing Then
                ' Because lineRunCol is passed ByVal, the collection filled here is not passed
                ' back to the caller.
                lineRunCol = New Collection
                GetStairRunLine(PubModule.doc, ele, lineRunCol)
            End If
            If lineRunCol Is Nothing OrElse lineRunCol.Count = 0 Then
                Return -333
            End If

            If lineRunCol IsNot Nothing Then
                ' VB Collection indexing is 1-based, so item 1 is the first run line.
                Dim firstRun As GraphicsBlock = lineRunCol(1)
                Dim begPt As New PointDouble
                Dim endPt As New PointDouble
                firstRun.GetBegEndPoint(begPt, endPt)
                Dim varAng As Double = GraphicsMathLib.ComponentMath.GetLineAngle(endPt, begPt)
                angle = varAng - 90
            End If


        End If

        Return angle
    End Function

    ''' <summary>
    ''' Picks the outline segment whose crossing lies farthest from spt in the direction of ept and
    ''' returns that segment's girder collection. With no crossings maxIndex stays -1, and the
    ''' result is Nothing unless -1 is a key.
    ''' </summary>
    Private Function GetStairLandingGirder(landClass As StairLandClass, spt As PointDouble, ept As PointDouble) As Collection
        Dim perpLineInfo As Dictionary(Of Integer, Double) = GetDestLineIndex(landClass.oriObj, spt, ept)
        '判断线段最上面的基点
        ''#1.首先求出最大值
        Dim maxLen As Double = Double.MinValue
        Dim maxIndex As Integer = -1
        For Each pair In perpLineInfo
            If pair.Value > maxLen Then
                maxLen = pair.Value
                maxIndex = pair.Key
            End If
        Next

        ''#2.线重新排序以后最大的基点
        Dim destGirderCol As Collection = Nothing
        If landClass.landGirderDic.ContainsKey(maxIndex) Then
            destGirderCol = landClass.landGirderDic(maxIndex)
        End If

        Return destGirderCol
    End Function


    ''' <summary>
    ''' Gathers, for every crossed outline segment, its girder collection and then its wall
    ''' collection. The result is a Collection of Collections, empty when nothing is crossed or
    ''' nothing is mapped.
    ''' </summary>
    Private Function GetStairLandGirder(landClass As StairLandClass, spt As PointDouble, ept As PointDouble) As Collection
        Dim perpLineInfo As Dictionary(Of Integer, Double) = GetDestLineIndex(landClass.oriObj, spt, ept)
        Dim desGroup As New Collection
        For Each pair In perpLineInfo
            ' This local index hides the class-level index used elsewhere.
            Dim index As Integer = pair.Key
            If landClass.landGirderDic.ContainsKey(index) Then
                desGroup.Add(landClass.landGirderDic(index))
            End If

            If landClass.landWallDic.ContainsKey(index) Then
                desGroup.Add(landClass.landWallDic(index))
            End If
        Next

        Return desGroup
    End Function


    ''' <summary>
    ''' Maps each 1-based item index of topObj, which must be a UnionBlock or the cast throws, to
    ''' the distance from sPt to where the line sPt–ePt crosses that item. A polyline hit must lie
    ''' on its segment. A polyline hit must also lie on the sPt-to-ePt side of sPt.
    ''' </summary>
    Private Function GetDestLineIndex(
            topObj As GraphicsBlock, sPt As PointDouble, ePt As PointDouble) As Dictionary(Of Integer, Double)
        Dim resultDic As New Dictionary(Of Integer, Double)
        Dim varCount As Integer = (CType(topObj, UnionBlock)).data.Count
        For i As Integer = 1 To varCount
            Dim step_i As GraphicsBlock = CType(topObj, UnionBlock).data.Item(i)
            If TypeOf step_i Is PolyLineBlock Then
                Dim pt1 As New PointDouble
                Dim pt2 As New PointDouble
                step_i.GetBegEndPoint(pt1, pt2)
                Dim intersecPt As PointDouble = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(pt1, pt2, sPt, ePt)
                If GraphicsMathLib.ComponentMath.IsPtDblNothing(intersecPt) Then
                    Continue For
                End If

                If Not GraphicsMathLib.ComponentMath.IsOnSect(intersecPt, pt1, pt2) Then
                    Continue For
                End If

                Dim bangle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(sPt, ePt)
                Dim angle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(sPt, intersecPt)
                ' A hit behind sPt has an angle from sPt opposite to sPt→ePt, so it is skipped.
                If Not GraphicsMathLib.ComponentMath.IsSameAngle1(bangle, angle) Then
                    Continue For
                End If

                Dim len As Double = GraphicsMathLib.ComponentMath.CalcDistance(intersecPt, sPt)
                resultDic.Add(i, len)
            ElseIf TypeOf step_i Is ArcBlock Then
                ' For arcs, only the first intersection that lies on the arc is kept, and no
                ' direction check is made.
                Dim arcObj As ArcBlock = CType(step_i, ArcBlock)
                Dim originPt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(step_i.DblMbr)
                Dim radi As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(step_i.DblMbr)
                Dim pointArr() As PointDouble = Nothing
                GraphicsMathLib.ComponentMath.GetArcLineIntersectPt(
                    sPt, ePt, originPt, radi, arcObj.StartAng, arcObj.EndAng, pointArr)
                If pointArr Is Nothing OrElse pointArr.Length = 0 Then
                    Continue For
                End If

                For Each item As PointDouble In pointArr
                    If Not GraphicsMathLib.ComponentMath.IsOnArc(item, arcObj) Then
                        Continue For
                    End If

                    Dim len As Double = GraphicsMathLib.ComponentMath.CalcDistance(item, sPt)
                    resultDic.Add(i, len)
                    Exit For
                Next
            End If
        Next

        Return resultDic
    End Function

    ''' <summary>
    ''' Collects the same per-item crossing distances as GetDestLineIndex, without the direction
    ''' filter, and returns the largest. If nothing is crossed the result is Double.MinValue.
    ''' </summary>
    Private Function GetDestLinePt(topObj As GraphicsBlock, sPt As PointDouble, ePt As PointDouble, maxMbr As Double) As Double
        Dim resultDic As New Dictionary(Of Integer, Double)
        Dim resultLen As Double
        Dim varCount As Integer = (CType(topObj, UnionBlock)).data.Count

        For i As Integer = 1 To varCount
            Dim step_i As GraphicsBlock = CType(topObj, UnionBlock).data.Item(i)
            If TypeOf step_i Is PolyLineBlock Then
                Dim pt1 As New PointDouble
                Dim pt2 As New PointDouble
                step_i.GetBegEndPoint(pt1, pt2)
                Dim intersecPt As PointDouble = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(pt1, pt2, sPt, ePt)
                If GraphicsMathLib.ComponentMath.IsPtDblNothing(intersecPt) Then
                    Continue For
                End If

                If Not GraphicsMathLib.ComponentMath.IsOnSect(intersecPt, pt1, pt2) Then
                    Continue For
                End If

                Dim len As Double = GraphicsMathLib.ComponentMath.CalcDistance(intersecPt, sPt)
                resultDic.Add(i, len)
            ElseIf TypeOf step_i Is ArcBlock Then
                Dim arcObj As ArcBlock = CType(step_i, ArcBlock)
                Dim originPt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(step_i.DblMbr)
                Dim radi As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(step_i.DblMbr)
                Dim pointArr() As PointDouble = Nothing
                GraphicsMathLib.ComponentMath.GetArcLineIntersectPt(
                    sPt, ePt, originPt, radi, arcObj.StartAng, arcObj.EndAng, pointArr)
                If pointArr Is Nothing OrElse pointArr.Length = 0 Then
                    Continue For
                End If

                For Each item As PointDouble In pointArr
                    If Not GraphicsMathLib.ComponentMath.IsOnArc(item, arcObj) Then
                        Continue For
                    End If

                    Dim len As Double = GraphicsMathLib.ComponentMath.CalcDistance(item, sPt)
                    resultDic.Add(i, len)
                    Exit For
                Next
            End If
        Next

        resultLen = Double.MinValue
        For Each pair In resultDic
            If pair.Value > resultLen Then
                resultLen = pair.Value
            End If
        Next

        Return resultLen
    End Function

    ''' <summary>
    ''' Collects one crossing point per polyline or arc item, in the same way as GetDestLinePt. It
    ''' returns the largest distance between any two of them, e.g. hits at x 0, 300 and 500 on one
    ''' line give 500. Fewer than two hits return 0.
    ''' </summary>
    Private Function GetDestLinePt1(topObj As GraphicsBlock, sPt As PointDouble, ePt As PointDouble, maxMbr As Double) As Double
        Dim resultDic As New Dictionary(Of Integer, PointDouble)
        Dim varCount As Integer = (CType(topObj, UnionBlock)).data.Count
        For i As Integer = 1 To varCount
            Dim step_i As GraphicsBlock = CType(topObj, UnionBlock).data.Item(i)
            If TypeOf step_i Is PolyLineBlock Then
                Dim pt1 As New PointDouble
                Dim pt2 As New PointDouble
                step_i.GetBegEndPoint(pt1, pt2)
                Dim intersecPt As PointDouble = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(pt1, pt2, sPt, ePt)
                If GraphicsMathLib.ComponentMath.IsPtDblNothing(intersecPt) Then
                    Continue For
                End If

                If Not GraphicsMathLib.ComponentMath.IsOnSect(intersecPt, pt1, pt2) Then
                    Continue For
                End If

                resultDic.Add(i, intersecPt)
            ElseIf TypeOf step_i Is ArcBlock Then
                Dim arcObj As ArcBlock = CType(step_i, ArcBlock)
                Dim originPt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(step_i.DblMbr)
                Dim radi As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(step_i.DblMbr)
                Dim pointArr() As PointDouble = Nothing
                GraphicsMathLib.ComponentMath.GetArcLineIntersectPt(
                    sPt, ePt, originPt, radi, arcObj.StartAng, arcObj.EndAng, pointArr)
                If pointArr Is Nothing OrElse pointArr.Length = 0 Then
                    Continue For
                End If

                For Each item As PointDouble In pointArr
                    If Not GraphicsMathLib.ComponentMath.IsOnArc(item, arcObj) Then
                        Continue For
                    End If

                    resultDic.Add(i, item)
                    Exit For
                Next
            End If
        Next

        Dim pointArray() As PointDouble = resultDic.Values.ToArray
        If pointArray Is Nothing OrElse pointArray.Length < 2 Then
            Return 0
        End If

        Dim resultLen = Double.MinValue
        For i As Integer = 0 To pointArray.Length - 2
            For j As Integer = i + 1 To pointArray.Length - 1
                Dim len As Double = GraphicsMathLib.ComponentMath.CalcDistance(pointArray(i), pointArray(j))
                If len > resultLen Then
                    resultLen = len
                End If
            Next
        Next

        Return resultLen
    End Function

End Class
