' Measures, for a stair, how much of each landing outline coincides with elements in colPole,
' crossing walls and the door, window and opening elements in colMCD whose height span meets the
' landing. Each landing's footprint boundary is split into single-curve graphics, and each segment
' is overlapped with the plan areas of those elements. Every overlap is stored as a group of four
' values: the overlapping graphic, two height values and the element id. The groups pass through
' GetOrderObjParamWithoutRepeat, and the lengths of surviving groups are summed into the ByRef
' length unless the element's class is 窗, 内嵌窗, 立管 or 洞口. The function reads the class-level
' colPole and colMCD and the shared document, and returns True only when the summed length is
' positive.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports ElevationLib.MemoryProperDataClass
Imports Graphics2DLib
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass

Partial Public Class StairClass
    Inherits BaseGraphy
    '对象集合

    Private Function IsHavePTTJX(ByVal stair As Element, ByVal colCrossWall As Collection, ByRef pttjxLength As Double, ByRef col3DCheckId As Collection) As Boolean
        ' col3DCheckId is replaced on every call, so ids from an earlier call never carry over;
        ' pttjxLength is not reset, so lengths found here are added to whatever value the caller
        ' passed in.
        col3DCheckId = New Collection

        ' The cast throws if the element is not a Stairs; a stair without landings returns False
        ' before any geometry work.
        Dim lstLandingIds As List(Of ElementId) = CType(stair, Stairs).GetStairsLandings()

        If lstLandingIds Is Nothing OrElse lstLandingIds.Count = 0 Then Return False
        ' This collection and the two below hold class names used as both item and key, and are
        ' only handed to GetOrderObjParamWithoutRepeat; a VB Collection throws on a duplicate key,
        ' so each name may appear only once.
        Dim dicElemIn3DInfo As New Collection '要与图纸对应的三维位置信息
        dicElemIn3DInfo.Add("门联窗", "门联窗")
        dicElemIn3DInfo.Add("内嵌门联窗", "内嵌门联窗")
        dicElemIn3DInfo.Add("门连窗", "门连窗")

        Dim dicWindowIn3DInfo As New Collection '要与图纸对应的窗的三维位置信息
        dicWindowIn3DInfo.Add("窗", "窗")
        dicWindowIn3DInfo.Add("内嵌窗", "内嵌窗")
        dicWindowIn3DInfo.Add("飘窗", "飘窗")
        dicWindowIn3DInfo.Add("转角窗", "转角窗")
        dicWindowIn3DInfo.Add("洞口", "洞口")
        dicWindowIn3DInfo.Add("立管", "立管")

        Dim dicDoorIn3DInfo As New Collection '要与图纸对应的门的三维位置信息
        dicDoorIn3DInfo.Add("门", "门")
        dicDoorIn3DInfo.Add("内嵌门", "内嵌门")

        For iCout As Integer = 0 To lstLandingIds.Count - 1
            Dim landing As StairsLanding = Nothing
            landing = PubModule.m_doc.GetElement(lstLandingIds(iCout))

            ' The stair is read back from the landing, and its bounding box is taken in its owner
            ' view; for a model element that view id is invalid, GetElement gives Nothing, and
            ' BoundingBox then returns the model extents.
            Dim stairElem As Stairs = landing.GetStairs()

            ' Feet are converted to millimetres by 304.8. For example, a box minimum Z of 10 ft
            ' (3048), a landing elevation of 4 ft (1219.2) and a thickness of 0.5 ft (152.4) give
            ' lowElevation 4267.2 and hiElevation 4114.8, so hiElevation lies below lowElevation
            ' by the thickness.
            Dim bboxStair As BoundingBoxXYZ = stairElem.BoundingBox(m_doc.GetElement(stairElem.OwnerViewId))
            '标高
            Dim elevationLanding = landing.Parameter(CType(-1151501, BuiltInParameter)).AsDouble * 304.8
            '楼板厚度
            Dim thicknessLanding = landing.Parameter(CType(-1151507, BuiltInParameter)).AsDouble * 304.8
            '楼板下标高
            Dim lowElevation As Double = bboxStair.Min.Z * 304.8 + elevationLanding
            '楼板上标高
            Dim hiElevation As Double = lowElevation - thicknessLanding


            ' With no crossing walls the landing is skipped entirely, including the colPole and
            ' colMCD checks, so an empty colCrossWall adds no length at all.
            If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Continue For

            '列获取楼梯图形
            Dim curveLoopboundary = landing.GetFootprintBoundary()
            ' Each footprint curve becomes its own GraphicsBlock, so every edge is tested and
            ' measured separately; a curve that is neither Line nor Arc leaves col empty, and only
            ' non-Nothing results are kept.
            Dim colLandingObj As New Collection
            If curveLoopboundary IsNot Nothing Then
                Dim itLoop As CurveLoopIterator = curveLoopboundary.GetCurveLoopIterator
                While (itLoop.MoveNext)
                    Dim col As New Collection
                    If TypeOf itLoop.Current Is Line Then
                        col.Add(TryCast(itLoop.Current, Line))
                    ElseIf TypeOf itLoop.Current Is Arc Then
                        col.Add(TryCast(itLoop.Current, Arc))
                    End If

                    Dim graByObjCol As GraphicsBlock = Nothing
                    Graphics2D.GetGraphyByObjCol(col, graByObjCol)

                    If graByObjCol IsNot Nothing Then colLandingObj.Add(graByObjCol)

                End While
            End If
            ' colPoleResult is rebuilt for each boundary segment and filled in groups of four:
            ' graphic, first height, second height, element id. The reading loop at the end
            ' depends on that order.
            For Each gra As GraphicsBlock In colLandingObj
                '检出柱内图元
                Dim colPoleResult As New Collection
                For Each pole As Element In colPole
                    Dim hbXMidline As Integer = 0
                    Dim hbYBothEnd As Integer = 0
                    GetPoleAbsoluteUDHeight(m_doc, pole, hbXMidline, hbYBothEnd)
                    Dim hbZ As Double = 0.0#
                    ' An element counts only when IsCross accepts its height pair against the
                    ' landing band and hbXMidline is not below lowElevation; the wall test repeats
                    ' both conditions, while the colMCD test uses IsCross alone.
                    If IsCross(hbXMidline, hbYBothEnd, lowElevation, hiElevation, hbZ) AndAlso hbXMidline >= lowElevation Then
                        Dim poleGraphy As GraphicsBlock = Nothing
                        GetComponentAreaGraphy(m_doc, m_app, pole, poleGraphy)
                        If poleGraphy IsNot Nothing Then
                            Dim lst As GraphicsBlock() = Nothing
                            ' lst receives the parts of the boundary segment that overlap the
                            ' element's area graphic; Nothing means no overlap, and nothing is
                            ' recorded.
                            GetOverObj1Graphy(CadObj, gra, poleGraphy, lst)
                            If lst IsNot Nothing Then
                                For Each lineGraphy As GraphicsBlock In lst
                                    colPoleResult.Add(lineGraphy)
                                    colPoleResult.Add(hbXMidline)
                                    colPoleResult.Add(hbYBothEnd)
                                    colPoleResult.Add(pole.Id.IntegerValue)
                                Next lineGraphy
                            End If
                        End If
                    End If
                Next pole

                '普通墙主要判断各墙内有否要出的少量三维内容
                If colCrossWall IsNot Nothing AndAlso colCrossWall.Count > 0 Then
                    '提取8.1.3处理的梯井坡坎而未出平剖面数据，判断梯井墙内是否有未出的数据
                    For Each elemWall As Element In colCrossWall
                        ' Entries of colCrossWall that are not Wall instances are ignored.
                        If TypeOf elemWall Is Wall Then
                            Dim hbXMidline As Integer = 0
                            Dim hbYBothEnd As Integer = 0
                            GetWallAbsoluteUDHeight(elemWall.Document, elemWall, hbXMidline, hbYBothEnd)
                            Dim hbZ As Double = 0.0#
                            If IsCross(hbXMidline, hbYBothEnd, lowElevation, hiElevation, hbZ) AndAlso hbXMidline >= lowElevation Then
                                Dim wallClass As String = GetComponentClassName(elemWall, PubModule.m_doc, "族名")
                                ' Only walls accepted by IsTWall or IsQWall are measured.
                                If IsTWall(elemWall) OrElse IsQWall(elemWall) Then
                                    '获得墙中线
                                    Dim ply As Double = GetWallPlyByType(PubModule.m_doc, elemWall)
                                    ' The midline is widened by ply / 2 to form the wall's plan
                                    ' area; for example, a thickness of 200 gives an offset of
                                    ' 100.
                                    Dim WallMidLine As GraphicsBlock = GetWallMidlineObj(elemWall)
                                    Dim pt As New PointDouble
                                    Dim ptTmp As New PointDouble
                                    WallMidLine.GetBegEndPoint(pt, ptTmp)
                                    '外扩半墙厚转化面积元素
                                    Dim areaWallMidLine As GraphicsBlock = GetAreaObj(WallMidLine, ply / 2)
                                    '五个重要基本图源同线识别墙中线线1的相交线段at1
                                    If LayerObjectClass.IsParallelObj(gra, WallMidLine) Then
                                        ' Overlap is measured only when the segment is parallel to
                                        ' the wall midline, so a segment meeting the wall at an
                                        ' angle gets nothing from that wall.
                                        Dim lineGraphy As GraphicsBlock() = Nothing
                                        GetOverObj1Graphy(CadObj, gra, areaWallMidLine, lineGraphy)
                                        If lineGraphy IsNot Nothing Then
                                            For Each line As GraphicsBlock In lineGraphy
                                                colPoleResult.Add(line)
                                                colPoleResult.Add(hbXMidline)
                                                colPoleResult.Add(hbYBothEnd)
                                                colPoleResult.Add(elemWall.Id.IntegerValue)
                                            Next line
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    Next elemWall
                End If


                If colMCD IsNot Nothing AndAlso colMCD.Count > 0 Then
                    For Each elemMCD As Element In colMCD
                        Dim plyMCD As Integer = 0
                        '得到墙厚
                        Dim hostMCD As Element = Nothing
                        ' The host is taken from FamilyInstance.Host or Opening.Host; any other
                        ' element, or one without a host, is skipped just below.
                        If TypeOf elemMCD Is FamilyInstance Then
                            hostMCD = CType(elemMCD, FamilyInstance).Host
                        ElseIf TypeOf elemMCD Is Opening Then
                            hostMCD = CType(elemMCD, Opening).Host
                        End If
                        If hostMCD Is Nothing Then Continue For
                        Dim plyHost As Double = GetWallPlyByType(PubModule.m_doc, hostMCD)
                        ' CInt rounds the host thickness, e.g. 200.6 becomes 201, and plyMCD / 2
                        ' then gives 100.5, because / on two Integers yields a Double in VB.
                        plyMCD = CInt(plyHost)
                        Dim hbXMid As Double = 0.0#
                        Dim hbYBEnd As Double = 0.0#
                        GetMCDRealUDHeight(PubModule.m_doc, elemMCD, hbXMid, hbYBEnd)
                        Dim hbZ_MCD As Double = 0.0#
                        ' The Double heights are rounded to Integer for IsCross, and there is no
                        ' extra lower-bound check on hbXMid as in the colPole and wall tests.
                        If IsCross(CInt(hbXMid), CInt(hbYBEnd), lowElevation, hiElevation, hbZ_MCD) Then
                            '洞口
                            If GetComponentClassName(elemMCD, elemMCD.Document, "族名") = "洞口" Then
                                Dim hole As LevelLineGraphy = Nothing
                                ' Elements whose class is 洞口 may yield several location lines;
                                ' each is widened by half of thicknessLanding, not by the host
                                ' thickness.
                                For Each hole In ConstructMLCLocation(PubModule.m_doc, elemMCD)

                                    Dim areaWallMidLine As GraphicsBlock = GetAreaObj(hole.lineGraphy, thicknessLanding / 2)

                                    '五个重要基本图源同线识别找出相交线段
                                    If areaWallMidLine IsNot Nothing Then
                                        Dim lineGraphy As GraphicsBlock() = Nothing
                                        GetOverObj1Graphy(CadObj, gra, areaWallMidLine, lineGraphy)
                                        If lineGraphy IsNot Nothing Then
                                            For Each line As GraphicsBlock In lineGraphy
                                                colPoleResult.Add(line)
                                                colPoleResult.Add(hbXMid)
                                                colPoleResult.Add(hbYBEnd)
                                                colPoleResult.Add(elemMCD.Id.IntegerValue)
                                            Next line
                                        End If
                                    End If

                                Next
                            Else
                                '外扩半墙厚转化面积元素
                                Dim graphyMCD As GraphicsBlock = Nothing
                                ' Opening elements take their location from ConstructHoleLocation
                                ' and all others from ConstructDoorWindowLocation; either result
                                ' is widened by half the rounded host thickness.
                                If TypeOf elemMCD Is Opening Then
                                    graphyMCD = ConstructHoleLocation(PubModule.m_doc, elemMCD)
                                Else
                                    graphyMCD = ConstructDoorWindowLocation(PubModule.m_doc, elemMCD)
                                End If

                                If graphyMCD IsNot Nothing Then
                                    Dim areaWallMidLine As GraphicsBlock = GetAreaObj(graphyMCD, plyMCD / 2)
                                    '五个重要基本图源同线识别找出相交线段
                                    If areaWallMidLine IsNot Nothing Then
                                        Dim lineGraphy As GraphicsBlock() = Nothing
                                        GetOverObj1Graphy(CadObj, gra, areaWallMidLine, lineGraphy)
                                        If lineGraphy IsNot Nothing Then
                                            For Each line As GraphicsBlock In lineGraphy
                                                colPoleResult.Add(line)
                                                colPoleResult.Add(hbXMid)
                                                colPoleResult.Add(hbYBEnd)
                                                colPoleResult.Add(elemMCD.Id.IntegerValue)
                                            Next line
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                '获取扣除平行的集合
                Dim colPTTJX As Collection = Nothing
                ' colPTTJX comes back in the same four-value groups as colPoleResult, after
                ' filtering against the segment and the three class collections.
                GetOrderObjParamWithoutRepeat(gra, dicElemIn3DInfo, dicWindowIn3DInfo, dicDoorIn3DInfo, colPoleResult, colPTTJX)
                '累加长度
                If colPTTJX IsNot Nothing AndAlso colPTTJX.Count <> 0 AndAlso colPTTJX IsNot Nothing AndAlso colPTTJX.Count > 0 Then
                    ' Index1 starts at 1 because a VB Collection is one-based; Index1 is the
                    ' graphic and Index1 + 3 is the element id.
                    For Index1 As Integer = 1 To colPTTJX.Count Step 4
                        ' Groups with a DBNull or zero id are skipped; the id is turned back into
                        ' an ElementId to look up the element's class name.
                        If Not IsDBNull(colPTTJX(Index1 + 3)) AndAlso colPTTJX(Index1 + 3) <> 0 Then
                            Dim sClass As String = GetComponentClassName(m_doc.GetElement(New ElementId(CInt(colPTTJX(Index1 + 3)))), PubModule.m_doc, "族名")
                            '将非开启方向各类门窗，门窗以外的各类构件过滤
                            If sClass <> "窗" AndAlso sClass <> "内嵌窗" AndAlso sClass <> "立管" AndAlso sClass <> "洞口" Then
                                ' The length of the overlapping piece, not of the whole boundary
                                ' segment, is added to the total.
                                Dim gra1Tmp As GraphicsBlock = colPTTJX(Index1)
                                pttjxLength += gra1Tmp.CalcLen
                                ' Keyed by the id string, so an element overlapping several
                                ' segments or landings is recorded once while the length of each
                                ' overlap is still added.
                                If Not col3DCheckId.Contains(colPTTJX(Index1 + 3).ToString) Then
                                    col3DCheckId.Add(colPTTJX(Index1 + 3), colPTTJX(Index1 + 3).ToString)
                                End If
                            End If

                        End If
                    Next Index1
                End If
            Next gra

        Next iCout
        ' The test uses the accumulated total, so a positive starting value from the caller also
        ' yields True.
        If pttjxLength > 0.0# Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
