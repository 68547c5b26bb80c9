' Measures how much of a wall solid's faces is covered by intersecting girders, cantilevered
' girders and sloped boards, and collects the overlap solids this needs. Each group of
' intersecting elements is split into the part inside the wall solid and the part outside it. Each
' planar wall face is then turned into 2D area graphics and overlaid against those pieces, with a
' priority per group. Non-planar faces use GetNeedSubArea on solids gathered once. Failing
' elements go into one error collection per run, which is reported for the class's current element
' at the end.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CPTCalc.CalcCeiling
Imports CPTCalc.CalcDoor
Imports CPTCalc.CalcGeometry
Imports CPTCalc.CalcTransform
Imports CPTCalc.ErrorInfo
Imports CPTCalc.Record
Imports CPTCalc.RuleGjAccordingParallel
Imports CPTCalc.WallClass
Imports CPTCalc.GetSlopeXY

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Skips every element for which GetWallMidlineObj returns an object, so only elements without
    ''' a wall midline are processed. For each of the others it unions the fine-detail solids, adds
    ''' the overlap with curSolid to colInterSolid when one exists, and always adds the union to
    ''' colSolid, even when the intersection fails or is empty.
    ''' </summary>
    Public Sub GetWallInterSolid(ByVal curSolid As Solid, ByVal colInterElem As Collection, ByRef colInterSolid As List(Of CptLib.SolidInfo), ByRef colSolid As List(Of CptLib.SolidInfo), ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False)
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        For Each curElem As Element In colInterElem
            ' A non-Nothing midline means the element is itself treated as a wall and contributes
            ' nothing.
            Dim midGraphy = GetWallMidlineObj(curElem)
            If midGraphy IsNot Nothing Then
                Continue For
            End If

            Dim solids = CalcGeometry3D.GetSolids(curElem, False, ViewDetailLevel.Fine)
            If solids Is Nothing OrElse solids.Length = 0 Then Continue For

            Dim usolid = Intersect.GetUnionSolid(solids)
            Dim interSolid As Solid = Nothing
            Try
                ' A failed Boolean leaves interSolid as Nothing, so the element gets no
                ' intersection entry but is still logged and flagged through isError.
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, usolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try

            If interSolid IsNot Nothing Then
                colInterSolid.Add(New CptLib.SolidInfo(curElem.Id.IntegerValue, interSolid))
            End If

            colSolid.Add(New CptLib.SolidInfo(curElem.Id.IntegerValue, usolid))
        Next
    End Sub

    ''' <summary>
    ''' Accumulates covered face area into outGirderArea, outRFQGirderArea and outBoardArea. These
    ''' are added to and never reset, so the caller must initialise them. Planar faces go through 2D
    ''' overlay; other faces go through GetNeedSubArea.
    ''' </summary>
    Public Sub GetTQIntersectArea(ByVal curSolid As Solid, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean,
                    ByVal isDedParallel3 As Boolean, ByVal isDedUnparallel As Boolean, ByVal colFace As List(Of Face), ByVal colInterPole As Collection, ByVal colInterRFQPole As List(Of PoleInfo),
                    ByVal colInterTWall As Collection, ByVal colInterGirder As Collection,
                    ByVal colInterSlopeGirder As Collection, ByVal colInterRFQGirder As List(Of GirderInfo),
                    ByRef outRFQGirderArea As Double,
                    ByVal colInterBoard As Collection, ByVal colInterSlopeBoard As Collection, ByRef outGirderArea As Double,
                    ByRef outBoardArea As Double, ByVal calcItem As String)
        ' With neither sloped girders nor sloped boards present, none of the outputs change.
        If (colInterSlopeGirder Is Nothing OrElse colInterSlopeGirder.Count = 0) AndAlso (colInterSlopeBoard Is Nothing OrElse colInterSlopeBoard.Count = 0) Then Exit Sub

        Dim tarSolid As Solid = curSolid

        ' Every helper below adds the elements it fails on to this single collection, which
        ' AddErrorInfo reports once at the end.
        Dim allColErrorCTP As New Collection

        Dim colInterSolidPole As New List(Of CptLib.SolidInfo)
        Dim colDiffSolidPole As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(tarSolid, colInterPole, colInterSolidPole, colDiffSolidPole, allColErrorCTP)

        Dim colInterRFQSolidPole As New List(Of CptLib.SolidInfo)
        Dim colDiffRFQSolidPole As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(tarSolid, colInterRFQPole, colInterRFQSolidPole, colDiffRFQSolidPole, allColErrorCTP)

        Dim colInterYKSolidTWall As New List(Of CptLib.SolidInfo)
        Dim colDiffYKSolidTWall As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(tarSolid, colInterTWall, colInterYKSolidTWall, colDiffYKSolidTWall, allColErrorCTP)

        Dim colInterSolidGriderParallel As New List(Of CptLib.SolidInfo)
        Dim colDiffSolidGriderParallel As New List(Of CptLib.SolidInfo)
        ' Girders go through the filtering overload, so the isDedParallel flags and
        ' isDedUnparallel decide which girders take part at all.
        GetInterAndDiffSolid1(tarSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, colInterGirder, colInterSolidGriderParallel, colDiffSolidGriderParallel, allColErrorCTP) '梁截面积

        Dim colInterSolidBoard As New List(Of CptLib.SolidInfo)
        Dim colDiffSolidBoard As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(tarSolid, colInterBoard, colInterSolidBoard, colDiffSolidBoard, allColErrorCTP)

        Dim colInterSolidSlopeGriderParallel As New List(Of CptLib.SolidInfo)
        Dim colDiffSolidSlopeGriderParallel As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(tarSolid, colInterSlopeGirder, colInterSolidSlopeGriderParallel, colDiffSolidSlopeGriderParallel, allColErrorCTP)

        Dim colInterSolidRFQGriderParallel As New List(Of CptLib.SolidInfo)
        Dim colDiffSolidRFQGriderParallel As New List(Of CptLib.SolidInfo)
        ' Cantilevered girders arrive as GirderInfo, so the GirderInfo overload applies, and it
        ' also skips rectangular entries.
        GetInterAndDiffSolid1(tarSolid, isDedParallel1, isDedParallel2, isDedParallel3, isDedUnparallel, colInterRFQGirder, colInterSolidRFQGriderParallel, colDiffSolidRFQGriderParallel, allColErrorCTP)

        Dim colInterSolidSlopeBoard As New List(Of CptLib.SolidInfo)
        Dim colDiffSolidSlopeBoard As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(tarSolid, colInterSlopeBoard, colInterSolidSlopeBoard, colDiffSolidSlopeBoard, allColErrorCTP)

        '面相关 坐标系设置
        Dim baseLine As Line = Nothing
        ' baseY1 and angle1 are never passed to any call, so yRef and xRef are always set to 0.
        ' xy1 starts as "XY" and is passed to GetRelativeCoordinate.
        Dim axisY1 As Line = Nothing
        Dim axisOri1 As XYZ = Nothing
        Dim vectorX1 As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        Dim angle1 As Double = 0
        Dim baseY1 As Double = 0
        Dim xy1 As String = "XY"

        ' One AxisInformation object is reused and overwritten for each planar face.
        Dim axisinfo1 As New MTJClass.AxisInformation()
        Dim allInterPole = New Collection
        Dim colPoleSolidYK As New List(Of CptLib.SolidInfo)
        Dim colRFQPoleSolidYK As New List(Of CptLib.SolidInfo)
        Dim colTWallSolidYK As New List(Of CptLib.SolidInfo)
        Dim colGirderSolidYK As New List(Of CptLib.SolidInfo)
        Dim colBoardSolidYK As New List(Of CptLib.SolidInfo)
        Dim colIntersolidYK As New List(Of CptLib.SolidInfo)
        Dim colInterRFQsolidYK As New List(Of CptLib.SolidInfo)
        Dim colSlopeBoardSolidYK As New List(Of CptLib.SolidInfo)
        ' Makes the non-planar branch gather its intersection solids on the first non-planar face
        ' only, then reuse them for every later one.
        Dim isFirstFace = True
        For Each curFace In colFace
            If TypeOf curFace Is PlanarFace Then

                ' The normal is sampled at UV (0.5, 0.5). A normal of (0, 0, -1) gives Z + 1 = 0,
                ' so the face counts as horizontal.
                Dim isZParallel = False
                '先排除平行于XY平面的
                If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    isZParallel = True
                End If

                ' A face with no relative coordinate system is skipped entirely and adds no area.
                If CalcGeometry3D.GetRelativeCoordinate(curFace, baseLine, axisY1, axisOri1, vectorX1, vectorY, xy1) Then   '获取相对坐标系
                    axisinfo1.axisX = baseLine
                    axisinfo1.axisY = axisY1
                    axisinfo1.originPt = axisOri1
                    axisinfo1.vectorX = vectorX1
                    axisinfo1.vectorY = vectorY
                    axisinfo1.yRef = baseY1
                    axisinfo1.xRef = angle1
                    axisinfo1.xyzRef = xy1
                Else
                    Continue For
                End If
                Dim graphyAndhole1() As CptLib.GraphicsWithHole = Nothing
                ' Horizontal faces are converted without the axis info. Other faces are projected
                ' into the face's own X/Y system so they become flat area graphics.
                If isZParallel = True Then
                    CalcTransform.TransformFaceToAreaGraphy(curFace, graphyAndhole1)    '根据面 传出cpt面
                Else
                    CalcTransform.TransformFaceToAreaGraphy(curFace, axisinfo1, graphyAndhole1)    '根据面 传出cpt面
                End If
                If graphyAndhole1 Is Nothing Then Continue For

                For Each area In graphyAndhole1

                    Dim allColIntersolidBoard As List(Of CptLib.BasicOverObjClass1) = Nothing

                    ' Each call adds the current area's overlap with one group's inside/outside
                    ' solids to allColIntersolidBoard, tagged with the priority given. Poles and
                    ' cantilevered poles share priority 1, and the groups run from 1 to 7.
                    GetAreaGraphyParam(area, curFace, isZParallel, colDiffSolidPole, colInterSolidPole, axisinfo1, 1, allColIntersolidBoard) '100 “板”内除“柱”以内的截面积
                    GetAreaGraphyParam(area, curFace, isZParallel, colDiffRFQSolidPole, colInterRFQSolidPole, axisinfo1, 1, allColIntersolidBoard)
                    GetAreaGraphyParam(area, curFace, isZParallel, colDiffYKSolidTWall, colInterYKSolidTWall, axisinfo1, 2, allColIntersolidBoard) '101 “板”内除“剪力墙”以内的截面积

                    GetAreaGraphyParam(area, curFace, isZParallel, colDiffSolidGriderParallel, colInterSolidGriderParallel, axisinfo1, 3, allColIntersolidBoard) '114 “板”内除“梁”以内的截面积
                    GetAreaGraphyParam(area, curFace, isZParallel, colDiffSolidBoard, colInterSolidBoard, axisinfo1, 4, allColIntersolidBoard) '201    “梁”内除“板”以内的截面积
                    GetAreaGraphyParam(area, curFace, isZParallel, colDiffSolidSlopeGriderParallel, colInterSolidSlopeGriderParallel, axisinfo1, 5, allColIntersolidBoard) '202    “坡屋面梁”内除“板”以内的截面积
                    GetAreaGraphyParam(area, curFace, isZParallel, colDiffSolidRFQGriderParallel, colInterSolidRFQGriderParallel, axisinfo1, 6, allColIntersolidBoard) '203    “挑檐、雨蓬、压顶、线角项目”内除“梁”以内的截面积

                    GetAreaGraphyParam(area, curFace, isZParallel, colDiffSolidSlopeBoard, colInterSolidSlopeBoard, axisinfo1, 7, allColIntersolidBoard) '206    “坡屋面板”和“坡屋面梁”合并后，“挑檐、雨蓬、压顶、线角项目”内除其以内的截面积


                    ' An area that no group touches contributes nothing.
                    If allColIntersolidBoard Is Nothing OrElse allColIntersolidBoard.Count = 0 Then Continue For

                    Dim newtarImageArea As New CptLib.BasicOverObjClass1
                    ' The face area itself is the base layer at priority 0, and the tagged pieces
                    ' are overlaid on it.
                    newtarImageArea.priority = 0
                    newtarImageArea.obj = area

                    Dim baseModuleOverlayResults1 As List(Of CptLib.BasicOverObjClass) = Nothing

                    GetModuleOverObj(newtarImageArea, allColIntersolidBoard, baseModuleOverlayResults1) '求图元与扣减图元的交集
                    If baseModuleOverlayResults1 Is Nothing OrElse baseModuleOverlayResults1.Count = 0 Then Continue For

                    For Each currentImage In baseModuleOverlayResults1

                        Dim currentArea As Double = currentImage.obj.CalcArea()

                        ' Only pieces tagged 5, 6 or 7 count toward the outputs; pieces tagged 1
                        ' to 4 are ignored here. For example, overlay results of priority 5 with
                        ' area 2.0 and priority 7 with area 0.5 add 2.0 to outGirderArea and 0.5
                        ' to outBoardArea.
                        Select Case currentImage.priority
                            Case 5      '梁
                                outGirderArea = outGirderArea + currentArea
                            Case 6      ' 雨蓬
                                outRFQGirderArea = outRFQGirderArea + currentArea
                            Case 7      '板
                                outBoardArea = outBoardArea + currentArea
                        End Select
                    Next
                Next
            Else
                ' GetInterSolid runs for every group. Only the results for sloped girders,
                ' cantilevered girders and sloped boards are kept and used below; the other calls
                ' discard their return values.
                If isFirstFace Then
                    GetInterSolid(colInterPole, tarSolid, allColErrorCTP)
                    GetInterSolid(colInterRFQPole, tarSolid, allColErrorCTP)                                          '找出所有实体
                    GetInterSolid(colInterTWall, tarSolid, allColErrorCTP)
                    GetInterSolid(colInterGirder, tarSolid, allColErrorCTP)
                    GetInterSolid(colInterBoard, tarSolid, allColErrorCTP)
                    colIntersolidYK = GetInterSolid(colInterSlopeGirder, tarSolid, allColErrorCTP)
                    colInterRFQsolidYK = GetInterSolid(colInterRFQGirder, tarSolid, allColErrorCTP)
                    colSlopeBoardSolidYK = GetInterSolid(colInterSlopeBoard, tarSolid, allColErrorCTP)
                    isFirstFace = False
                End If

                '通过cpt获取扣减 排除跟板坡屋面板、板坡屋面梁、板梁的截面积
                outGirderArea += GetNeedSubArea(curFace, colIntersolidYK, True)
                ' Each non-planar face adds its area covered by the kept solids, so the same
                ' stored solids are measured against every such face.
                outRFQGirderArea += GetNeedSubArea(curFace, colInterRFQsolidYK, True)
                outBoardArea += GetNeedSubArea(curFace, colSlopeBoardSolidYK, True)
            End If
        Next

        ' curEle is the class's current element, and the errors are tagged with the caller's
        ' calcItem.
        AddErrorInfo(curEle, allColErrorCTP, calcItem)
    End Sub

    ''' <summary>
    ''' Handles GirderInfo entries whose IsRect is False; rectangular ones are skipped. A parallel
    ''' girder is kept if isDedParallel1 is set, or if isDedParallel2 is set and IsAnGirder holds
    ''' with the girder's width, or if isDedParallel3 is set. A non-parallel girder is kept only
    ''' when isDedUnparallel is set. Each kept girder yields an inside part in dicInterSolid and an
    ''' outside part in dicDiffSolid.
    ''' </summary>
    Public Sub GetInterAndDiffSolid1(ByVal curSolid As Solid, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean,
                   ByVal isDedParallel3 As Boolean, ByVal isDedUnparallel As Boolean, ByVal colInterElem As List(Of GirderInfo),
                   ByRef dicInterSolid As List(Of CptLib.SolidInfo), ByRef dicDiffSolid As List(Of CptLib.SolidInfo),
                   ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False)
        If colInterElem IsNot Nothing AndAlso colInterElem.Count > 0 Then
            ' Parallelism is judged against the current element's midline. Unlike the Collection
            ' overload, there is no fallback when no midline is found.
            Dim baseLineObj = BaseGraphy.GetWallMidlineObj(curEle)          '获取墙中线

            ' The wall thickness is truncated with CInt before IsAnGirder compares it.
            Dim wallPly = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)
            For Each elem In colInterElem
                If elem.IsRect = False Then
                    ' Example: parallel, isDedParallel1 False, isDedParallel2 True, IsAnGirder
                    ' True. The second branch is taken and the girder is kept. If IsAnGirder is
                    ' False, the girder is still kept when isDedParallel3 is True.
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(baseLineObj, elem.lineObj) Then        '是平行的梁
                        If isDedParallel1 = True Then    '扣减
                        ElseIf isDedParallel2 = True AndAlso BaseGraphy.IsAnGirder(baseLineObj, CInt(wallPly), elem.lineObj, CInt(elem.width)) Then   '橙色地面非暗梁
                        ElseIf isDedParallel3 = True Then    '橙3 翻虚墙或上柱墩为扣减构件
                        Else
                            Continue For
                        End If
                    Else            '不平行
                        If isDedUnparallel = False Then Continue For
                    End If

                    Dim curTarSolid As Solid = elem.solid
                    Dim interSolid As Solid = Nothing
                    Try
                        interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curTarSolid)
                    Catch ex As Exception
                        ' An error is recorded only outside single- and some-component runs.
                        ' Checking Contains first avoids adding a key twice, since Collection.Add
                        ' throws on a duplicate key. isError is set in every mode.
                        If IsSingleComponentCalc = False AndAlso IsSomeComponentCalc = False AndAlso colErrorCpt IsNot Nothing AndAlso colErrorCpt.Contains(elem.id) = False Then
                            colErrorCpt.Add(elem.id, elem.id)
                        End If
                        isError = True
                    End Try

                    ' With no overlap, whether there is none or the intersection threw, the whole
                    ' girder solid counts as lying outside the wall.
                    If interSolid Is Nothing Then
                        dicDiffSolid.Add(New CptLib.SolidInfo(elem.id, curTarSolid))
                        Continue For
                    Else
                        dicInterSolid.Add(New CptLib.SolidInfo(elem.id, interSolid))
                    End If
                    Try
                        ' Girder minus wall gives the outside part.
                        Dim newDiffSolid = Intersect.GetDifferenceSolidNotTry(curTarSolid, curSolid)
                        If newDiffSolid IsNot Nothing Then
                            dicDiffSolid.Add(New CptLib.SolidInfo(elem.id, newDiffSolid))
                        End If
                    Catch ex As Exception
                        Try
                            ' If girder minus wall throws, the retry subtracts only the overlap
                            ' already found, which should give the same outside part. Only a
                            ' second failure is recorded as an error.
                            Dim newDiffSolid = Intersect.GetDifferenceSolidNotTry(curTarSolid, interSolid)
                            If newDiffSolid IsNot Nothing Then
                                dicDiffSolid.Add(New CptLib.SolidInfo(elem.id, newDiffSolid))
                            End If
                        Catch ex1 As Exception
                            If IsSingleComponentCalc = False AndAlso IsSomeComponentCalc = False AndAlso colErrorCpt IsNot Nothing AndAlso colErrorCpt.Contains(elem.id) = False Then
                                colErrorCpt.Add(elem.id, elem.id)
                            End If
                            isError = True
                        End Try
                    End Try
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same splitting as the GirderInfo form of GetInterAndDiffSolid1, but it includes rectangular
    ''' girders and treats isDedParallel2 differently. When isDedParallel2 is set, a parallel girder
    ''' is kept unless IsAnGirder holds, and isDedParallel3 is then never consulted.
    ''' </summary>
    Public Sub GetInterAndDiffSolid2(ByVal curSolid As Solid, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean,
                ByVal isDedParallel3 As Boolean, ByVal isDedUnparallel As Boolean, ByVal colInterElem As List(Of GirderInfo),
                ByRef dicInterSolid As List(Of CptLib.SolidInfo), ByRef dicDiffSolid As List(Of CptLib.SolidInfo),
                ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False)
        If colInterElem IsNot Nothing AndAlso colInterElem.Count > 0 Then
            Dim baseLineObj = BaseGraphy.GetWallMidlineObj(curEle)          '获取墙中线

            Dim wallPly = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)
            For Each elem In colInterElem
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(baseLineObj, elem.lineObj) Then        '是平行的梁
                    If isDedParallel1 = True Then    '扣减
                    ElseIf isDedParallel2 = True Then    '橙色地面非暗梁
                        ' The width passed here is the truncated length of the first dtLine
                        ' segment. Example: parallel, isDedParallel2 True, IsAnGirder True. The
                        ' girder is dropped here, whereas the other overload keeps it when
                        ' isDedParallel3 is set.
                        If BaseGraphy.IsAnGirder(baseLineObj, CInt(wallPly), elem.lineObj, CInt(elem.dtLine(0).CalcLen)) Then Continue For
                    ElseIf isDedParallel3 = True Then    '橙3 翻虚墙或上柱墩为扣减构件
                    Else
                        Continue For
                    End If
                Else            '不平行
                    If isDedUnparallel = False Then Continue For
                End If

                Dim curTarSolid As Solid = elem.solid
                Dim interSolid As Solid = Nothing
                Try
                    interSolid = Intersect.GetIntersectSolidNotTry(curSolid, curTarSolid)
                Catch ex As Exception
                    If IsSingleComponentCalc = False AndAlso IsSomeComponentCalc = False AndAlso colErrorCpt IsNot Nothing AndAlso colErrorCpt.Contains(elem.id) = False Then
                        colErrorCpt.Add(elem.id, elem.id)
                    End If
                    isError = True
                End Try

                If interSolid Is Nothing Then
                    dicDiffSolid.Add(New CptLib.SolidInfo(elem.id, curTarSolid))
                    Continue For
                Else
                    dicInterSolid.Add(New CptLib.SolidInfo(elem.id, interSolid))
                End If

                Try
                    Dim newDiffSolid = Intersect.GetDifferenceSolidNotTry(curTarSolid, curSolid)
                    If newDiffSolid IsNot Nothing Then
                        dicDiffSolid.Add(New CptLib.SolidInfo(elem.id, newDiffSolid))
                    End If
                Catch ex As Exception
                    Try
                        Dim newDiffSolid = Intersect.GetDifferenceSolidNotTry(curTarSolid, interSolid)
                        If newDiffSolid IsNot Nothing Then
                            dicDiffSolid.Add(New CptLib.SolidInfo(elem.id, newDiffSolid))
                        End If
                    Catch ex1 As Exception
                        If IsSingleComponentCalc = False AndAlso IsSomeComponentCalc = False AndAlso colErrorCpt IsNot Nothing AndAlso colErrorCpt.Contains(elem.id) = False Then
                            colErrorCpt.Add(elem.id, elem.id)
                        End If
                        isError = True
                    End Try
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Overload for Revit elements. It builds each element's solid as the union of its geometry and
    ''' judges parallelism from the element's line graphy. Errors go through
    ''' CalcLogClass.CptSubErrorlog instead of the id collection.
    ''' </summary>
    Public Sub GetInterAndDiffSolid1(ByVal curSolid As Solid, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean,
               ByVal isDedParallel3 As Boolean, ByVal isDedUnparallel As Boolean, ByVal colInterElem As Collection,
               ByRef dicInterSolid As List(Of CptLib.SolidInfo), ByRef dicDiffSolid As List(Of CptLib.SolidInfo),
               ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False)
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then Exit Sub
        ' If the current element has no wall midline, its component line graphy is used instead.
        ' If that is also Nothing, every element is treated as non-parallel.
        Dim baseLineObj = BaseGraphy.GetWallMidlineObj(curEle)          '获取墙中线
        If baseLineObj Is Nothing Then
            baseLineObj = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curEle)
        End If

        Dim wallPly = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)
        For Each curElem As Element In colInterElem
            Dim elemBaseLineObj = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curElem)
            Dim curHeight As Integer = 0  '扣减高度 单位是m
            Dim curWidth As Integer = 0 '扣减宽度 单位是m
            ' Fills curWidth and curHeight by reference. Only curHeight is used below, as the size
            ' passed to IsAnGirder.
            ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, curElem, curWidth, curHeight, m_app)       '单位是米

            ' IsAnGirder here gets the element's height, where the GirderInfo overloads pass a
            ' width or a segment length.
            If baseLineObj IsNot Nothing AndAlso GraphicsMathLib.LayerObjectClass.IsParallelObj(baseLineObj, elemBaseLineObj) Then '是平行的梁
                If isDedParallel1 = True Then '扣减
                ElseIf isDedParallel2 = True AndAlso BaseGraphy.IsAnGirder(baseLineObj, CInt(wallPly), elemBaseLineObj, curHeight) Then   '橙色地面非暗梁
                ElseIf isDedParallel3 = True Then '橙3 翻虚墙或上柱墩为扣减构件
                Else
                    Continue For
                End If
            Else '不平行
                If isDedUnparallel = False Then Continue For
            End If

            ' Uses GetSolids with its default options, unlike GetWallInterSolid, which asks for
            ' fine detail.
            Dim solids = CalcGeometry3D.GetSolids(curElem)
            If solids Is Nothing OrElse solids.Length = 0 Then Continue For

            Dim usolid = Intersect.GetUnionSolid(solids)
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, usolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                isError = True
            End Try

            If interSolid IsNot Nothing Then
                dicInterSolid.Add(New CptLib.SolidInfo(curElem.Id.IntegerValue, interSolid))
            Else
                ' Without an overlap the whole union goes to dicDiffSolid and nothing goes to
                ' dicInterSolid. The same thing happens when the intersection threw.
                dicDiffSolid.Add(New CptLib.SolidInfo(curElem.Id.IntegerValue, usolid))
                Continue For
            End If

            Try
                ' Outside part is the union minus the wall. If this throws, the fallback subtracts
                ' only the overlap, and a second failure is logged and flagged through isError.
                Dim newDiffSolid = Intersect.GetDifferenceSolidNotTry(usolid, curSolid)
                If newDiffSolid IsNot Nothing Then
                    dicDiffSolid.Add(New CptLib.SolidInfo(curElem.Id.IntegerValue, newDiffSolid))
                End If
            Catch ex As Exception
                Try
                    Dim newDiffSolid = Intersect.GetDifferenceSolidNotTry(usolid, interSolid)
                    If newDiffSolid IsNot Nothing Then
                        dicDiffSolid.Add(New CptLib.SolidInfo(curElem.Id.IntegerValue, newDiffSolid))
                    End If
                Catch ex1 As Exception
                    CalcLogClass.CptSubErrorlog(curElem, colErrorCpt)
                    isError = True
                End Try
            End Try
        Next
    End Sub
End Class
