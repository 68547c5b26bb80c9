' Finds where floors and beams cross a level line around a host wall or column, and measures how
' much of a line is covered by crossing beams or walls. The public function clips the level line
' against each floor's bottom area, each floor opening and each qualifying beam's area. It tags
' every clipped piece with a top and bottom elevation in millimetres and the element it came from.
' Each piece is also appended as a flat four-slot record to a ByRef collection. The two private
' routines share the class's m_doc, m_app and CadObj with the rest of BaoWenClass.
Option Strict Off
Imports System.Math
Imports CadLib
Imports ComponentLib
Imports GraphicsMathLib
Imports Graphics2DLib
Imports ElevationLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.Utility
Imports System.Runtime.InteropServices.Marshal
Imports CommonLib
Imports ComponentProper
Imports ReportCommonLib
Imports System.Guid
Imports System.Runtime.InteropServices

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns LevelLineGraphy records for pieces of lineGraphy that fall inside floor bottoms and
    ''' beams crossing the host's elevation range. Pieces from floor openings go to
    ''' colFloorHoleLevelGraphy. Pole records passed in through poleWallGirderLineParam are merged
    ''' in at the end.
    ''' </summary>
    Public Function GetLevelLineGraphyWithGirderAndBoard(ByVal host As Element,
                                           ByVal xs As Double,
                                           ByVal mbGirderCondition As Double,
                                           ByVal lineGraphy As GraphicsBlock,
                                           ByVal poleWallGirderLineParam As Collection,
                                           ByVal colCrossFloor As Collection,
                                           ByVal colCrossGirder As Collection,
                                           ByVal isCalcEdgeOverlay As Boolean,
                                           ByRef wallGirderBoardLineParam As Collection,
                                           ByRef colFloorHoleLevelGraphy As Collection) As Collection
        GetLevelLineGraphyWithGirderAndBoard = New Collection '包含梁,板等分层绘制的标高信息记录
        ' An existing collection supplied by the caller is kept, so new records are appended after
        ' whatever it already holds.
        If wallGirderBoardLineParam Is Nothing Then
            wallGirderBoardLineParam = New Collection
        End If
        ' Unlike wallGirderBoardLineParam, the hole collection is always replaced, so any
        ' caller-supplied contents are discarded.
        colFloorHoleLevelGraphy = New Collection
        ' The early exit happens only when both floor and beam inputs are missing or empty; the
        ' result is then an empty collection.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                Exit Function
            End If
        End If

        Dim xs1, elev, elev1 As Double
        '试图查询Wall或者POLE的面积时 一旦墙是激活的就无法得到面积 需要保存为以完成状态的EWDraw的坐标
        Dim hostGraphy As GraphicsBlock = Nothing
        ' Walls and non-wall hosts use different routines to build the host's plan area; the
        ' host-area result is only used in the IsOverGraphy1 tests below.
        If TypeOf host Is Wall Then
            hostGraphy = BaseGraphy.ConstructWallAreaObj(host)
        Else
            'pole
            Call GetComponentAreaGraphy(m_doc, m_app, host, hostGraphy)
        End If

        If hostGraphy Is Nothing Then Exit Function

        ' elev and elev1 receive the host's elevation pair, which every floor and beam is tested
        ' against.
        Call GetComponentElevation(m_doc, host, elev, elev1)
        Dim griderObj As New GriderClass

        Dim boardbottomObj As GraphicsBlock
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each elem As Element In colCrossFloor
                ' For floors the factor is always 1, so the branch at the "板" comment always takes
                ' the GetBoardAbsoluteUDHeight path.
                xs1 = 1
                ' This filter skips an element only when the caller's xs differs from 1 while the
                ' element's factor equals 1. Because xs1 is always 1 here, every floor is skipped
                ' whenever xs is not 1.
                If Abs(xs - 1) > 0.0001 AndAlso Abs(xs1 - 1) < 0.0001 Then
                    Continue For
                End If
                Dim up_height As Integer = 0
                Dim down_height As Integer = 0
                '板
                If Abs(xs1 - 1) < 0.0001 Then
                    Call GetBoardAbsoluteUDHeight(m_doc, elem, up_height, down_height)
                Else
                    Dim height As Double
                    Dim host_up_height As Double
                    Dim host_down_height As Double
                    Dim bbox As BoundingBoxXYZ = elem.get_BoundingBox(m_doc.GetElement(elem.OwnerViewId))
                    ' Revit bounding boxes are in feet; multiplying by 304.8 converts to
                    ' millimetres, matching the other heights.
                    host_up_height = bbox.Max.Z * 304.8
                    host_down_height = bbox.Min.Z * 304.8
                    height = GetBoardPlyByType(m_doc, elem)
                    If height = 0 Then
                        up_height = host_up_height
                        down_height = host_down_height
                    Else
                        ' Centres a slab of the type's thickness in the bounding box. For example,
                        ' top 3000, bottom 2800 and thickness 120 give up 2960 and down 2840,
                        ' rounded into Integer variables.
                        up_height = (host_up_height + host_down_height + height) / 2
                        down_height = (host_up_height + host_down_height - height) / 2
                    End If
                End If

                ' Floors for which BaseGraphy.IsCross reports no crossing with the host's
                ' elevation pair are skipped. The argument order here puts the host pair first.
                If BaseGraphy.IsCross(elev, elev1, up_height, down_height) = False Then Continue For
                '板底
                boardbottomObj = BaseGraphy.GetBoardBottomAreaObj(elem)
                If boardbottomObj Is Nothing Then Continue For
                Dim overGraphys() As GraphicsBlock = Nothing
                ' overGraphys receives the parts of lineGraphy that lie over the floor bottom
                ' area; Nothing means there is no overlap.
                Call GetOverObj1Graphy(CadObj, lineGraphy, boardbottomObj, overGraphys)


                If overGraphys Is Nothing Then Continue For
                If IsOverGraphy1(hostGraphy, boardbottomObj) Then
                    For Each oGraphy As GraphicsBlock In overGraphys
                        Dim ob As New LevelLineGraphy
                        ob.lineGraphy = oGraphy
                        ob.upheight = up_height
                        ob.downheight = down_height
                        ob.elem = elem
                        GetLevelLineGraphyWithGirderAndBoard.Add(ob)
                        '将该梁以上的墙板的邻边记录下来 用于计算模板宽度 扣减
                        wallGirderBoardLineParam.Add(oGraphy)
                        ' Each record takes four consecutive slots: the piece, its top, its bottom
                        ' and the element id as Integer. The pole merge at the end reads the same
                        ' layout with Step 4.
                        wallGirderBoardLineParam.Add(up_height)
                        wallGirderBoardLineParam.Add(down_height)
                        wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                    Next
                Else
                    For Each oGraphy As GraphicsBlock In overGraphys
                        Dim ob As New LevelLineGraphy
                        ob.lineGraphy = oGraphy
                        ob.upheight = up_height
                        ob.downheight = down_height
                        ob.elem = elem
                        GetLevelLineGraphyWithGirderAndBoard.Add(ob)
                        '将该梁以上的墙板的邻边记录下来 用于计算模板宽度 扣减
                        wallGirderBoardLineParam.Add(oGraphy)
                        wallGirderBoardLineParam.Add(up_height)
                        wallGirderBoardLineParam.Add(down_height)
                        wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                    Next
                End If

                ' Openings in the floor are clipped the same way as the floor bottom. Their pieces
                ' go to the hole collection and are still appended to wallGirderBoardLineParam
                ' with the floor's heights and id.
                Dim objHoleAreas As Collection = griderObj.GetHoleObj(m_doc, m_app, elem)
                If objHoleAreas IsNot Nothing AndAlso objHoleAreas.Count > 0 Then
                    For Each obj As GraphicsBlock In objHoleAreas
                        ' The same overGraphys variable is overwritten for each opening area.
                        Call GetOverObj1Graphy(CadObj, lineGraphy, obj, overGraphys)
                        If overGraphys Is Nothing Then
                            Continue For
                        End If

                        If IsOverGraphy1(hostGraphy, boardbottomObj) Then
                            For Each oGraphy As GraphicsBlock In overGraphys
                                Dim ob As New LevelLineGraphy
                                ob.lineGraphy = oGraphy
                                ob.upheight = up_height
                                ob.downheight = down_height
                                ob.elem = elem
                                colFloorHoleLevelGraphy.Add(ob)
                                '将该梁以上的墙板的邻边记录下来 用于计算模板宽度 扣减
                                wallGirderBoardLineParam.Add(oGraphy)
                                wallGirderBoardLineParam.Add(up_height)
                                wallGirderBoardLineParam.Add(down_height)
                                wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                            Next
                        Else
                            For Each oGraphy As GraphicsBlock In overGraphys
                                Dim ob As New LevelLineGraphy
                                ob.lineGraphy = oGraphy
                                ob.upheight = up_height
                                ob.downheight = down_height
                                ob.elem = elem
                                colFloorHoleLevelGraphy.Add(ob)
                                '将该梁以上的墙板的邻边记录下来 用于计算模板宽度 扣减
                                wallGirderBoardLineParam.Add(oGraphy)
                                wallGirderBoardLineParam.Add(up_height)
                                wallGirderBoardLineParam.Add(down_height)
                                wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                            Next
                        End If
                    Next
                End If
            Next
        End If

        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each elem As Element In colCrossGirder
                xs1 = 1
                If TypeOf (elem.Location) Is LocationCurve Then
                    ' Only beams with a location curve get a computed factor; others keep 1 and
                    ' take the absolute-height path.
                    xs1 = GriderClass.GetGirderXS(Graphics2D.GetLocationGraphy(m_doc, m_app, elem), elem)
                End If
                If Abs(xs - 1) > 0.0001 AndAlso Abs(xs1 - 1) < 0.0001 Then
                    Continue For
                End If

                Dim height As Double = 0
                Dim width As Double = 0
                Call GetGriderHeight(m_doc, elem, width, height)

                ' Beams whose width times height is at or below mbGirderCondition are excluded.
                ' For example, 200 by 500 gives 100000, which is dropped when the threshold is
                ' 100000 or more.
                If width * height <= mbGirderCondition Then
                    Continue For
                End If

                Dim up_height As Integer = 0
                Dim down_height As Integer = 0
                '梁
                If Abs(xs1 - 1) < 0.0001 Then
                    ' This routine returns the bottom before the top, so down_height is passed
                    ' first.
                    Call GetQFAbsoluteUDHeight(m_doc, m_app, elem, down_height, up_height)
                Else
                    Dim dGirderWidth As Double = 0
                    ' Only the width output is requested here; that width, not the beam height, is
                    ' used as the band centred in the bounding box.
                    Call GetGriderHeight(m_doc, elem, dGirderWidth)
                    Dim bbox As BoundingBoxXYZ = elem.get_BoundingBox(m_doc.GetElement(elem.OwnerViewId))
                    Dim host_up_height As Double = bbox.Max.Z * 304.8
                    Dim host_down_height As Double = bbox.Min.Z * 304.8
                    If dGirderWidth = 0 Then
                        up_height = host_up_height
                        down_height = host_down_height
                    Else
                        ' For example, a box from 2400 to 3000 with width 200 gives up 2800 and
                        ' down 2600.
                        up_height = (host_up_height + host_down_height + dGirderWidth) / 2
                        down_height = (host_up_height + host_down_height - dGirderWidth) / 2
                    End If
                End If
                ' The argument order is the reverse of the floor test: the beam's pair comes first
                ' and the host's pair second.
                If BaseGraphy.IsCross(up_height, down_height, elev, elev1) = False Then
                    Continue For
                End If

                Dim obj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elem)
                If obj Is Nothing Then Continue For
                Dim overGraphys() As GraphicsBlock = Nothing
                Call GetOverObj1Graphy(CadObj, lineGraphy, obj, overGraphys)

                If overGraphys Is Nothing Then Continue For
                If IsOverGraphy1(hostGraphy, obj) Then
                    For Each oGraphy As GraphicsBlock In overGraphys
                        ' When isCalcEdgeOverlay is False, pieces for which IsOnObjPath reports
                        ' true against the beam area are left out. When it is True, every piece is
                        ' kept.
                        If isCalcEdgeOverlay = True OrElse IsOnObjPath(obj, oGraphy) = False Then '剪力墙需要计算位于墙上的梁的下部与墙的搭接部分
                            Dim ob As New LevelLineGraphy
                            ob.lineGraphy = oGraphy
                            ob.upheight = up_height
                            ob.downheight = down_height
                            ob.elem = elem
                            GetLevelLineGraphyWithGirderAndBoard.Add(ob)
                            '将该梁以上的墙板的邻边记录下来 用于计算模板宽度 扣减
                            wallGirderBoardLineParam.Add(oGraphy)
                            wallGirderBoardLineParam.Add(up_height)
                            wallGirderBoardLineParam.Add(down_height)
                            wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                        End If
                    Next
                Else
                    For Each oGraphy As GraphicsBlock In overGraphys
                        Dim ob As New LevelLineGraphy
                        ob.lineGraphy = oGraphy
                        ob.upheight = up_height
                        ob.downheight = down_height
                        ob.elem = elem
                        GetLevelLineGraphyWithGirderAndBoard.Add(ob)
                        '将该梁以上的墙板的邻边记录下来 用于计算模板宽度 扣减
                        wallGirderBoardLineParam.Add(oGraphy)
                        wallGirderBoardLineParam.Add(up_height)
                        wallGirderBoardLineParam.Add(down_height)
                        wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                    Next
                End If
            Next
        End If

        ' If no floor or beam record was produced, the function returns before the pole records
        ' are merged. Pole records are therefore added only alongside at least one record from
        ' this call.
        If wallGirderBoardLineParam Is Nothing OrElse wallGirderBoardLineParam.Count = 0 Then Exit Function
        If poleWallGirderLineParam IsNot Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            ' The pole collection uses the same four-slot layout, starting at index 1 because
            ' Collection is 1-based.
            For i As Integer = 1 To poleWallGirderLineParam.Count Step 4
                If poleWallGirderLineParam(i) IsNot Nothing Then
                    ' Records whose id slot is DBNull or 0 are skipped, since the element is
                    ' rebuilt from that id.
                    If Not IsDBNull(poleWallGirderLineParam(i + 3)) Then
                        If Not poleWallGirderLineParam(i + 3) = 0 Then
                            Dim ob As New LevelLineGraphy
                            ob.lineGraphy = poleWallGirderLineParam(i)
                            ob.upheight = poleWallGirderLineParam(i + 1)
                            ob.downheight = poleWallGirderLineParam(i + 2)
                            ' The element is looked up in m_doc from the stored integer id; the
                            ' piece and heights are reused as given.
                            ob.elem = m_doc.GetElement(New ElementId(CInt(poleWallGirderLineParam(i + 3))))
                            GetLevelLineGraphyWithGirderAndBoard.Add(ob)

                            wallGirderBoardLineParam.Add(poleWallGirderLineParam(i))
                            wallGirderBoardLineParam.Add(poleWallGirderLineParam(i + 1))
                            wallGirderBoardLineParam.Add(poleWallGirderLineParam(i + 2))
                            wallGirderBoardLineParam.Add(poleWallGirderLineParam(i + 3))
                        End If
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Sums how much of girderBWLineGraphy lies over crossing beams, net of pole overlaps.
    ''' Full-height crossings add to a length total and partial ones add length times depth to an
    ''' area total. Each counted beam's id is recorded in col3DCheckId.
    ''' </summary>
    Private Sub GetGirderBWCrossGirder(ByVal girderBW As Element,
                                       ByVal girderBWLineGraphy As GraphicsBlock,
                                       ByVal girderBWHeight As Double,
                                       ByVal colCrossGirder As Collection,
                                       ByVal poleAreaGraphys() As GraphicsBlock,
                                       ByRef crossGirderLen As Double,
                                       ByRef crossGirderArea As Double,
                                       ByRef col3DCheckId As Collection)
        ' With a missing or empty collection the routine returns before resetting the ByRef
        ' totals, so they keep the caller's values.
        If colCrossGirder Is Nothing
            Return
        End If
        If colCrossGirder.Count = 0
            Return
        End If
        crossGirderLen = 0
        crossGirderArea = 0
        Dim yt1 As Double = 0
        Dim yt2 As Double = 0
        ' yt1 and yt2 receive the top and bottom of girderBW, the range each beam is compared
        ' against.
        Call GetWallAbsoluteUDHeight(m_doc, girderBW, yt1, yt2)
        For Each girder As Element In colCrossGirder
            Dim girderUd As Double = 0
            Dim girderDd As Double = 0
            Call GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderDd, girderUd)
            Dim bodyDepth As Double = 0
            ' Assigning Doubles to Integer under Option Strict Off rounds to the nearest whole
            ' millimetre before the crossing test.
            Dim height As Integer = yt1
            Dim depth As Integer = yt2
            Dim elev As Integer = girderUd
            Dim elev1 As Integer = girderDd
            ' This IsCross overload also returns bodyDepth, which decides below whether the
            ' crossing counts as length or area.
            If IsCross(height, depth, elev, elev1, bodyDepth) = True Then
                Dim obj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(girder)
                If obj Is Nothing Then Continue For
                Dim overGraphys() As GraphicsBlock = Nothing
                Call GetOverObj1Graphy(CadObj, girderBWLineGraphy, obj, overGraphys)
                If overGraphys Is Nothing Then Continue For

                Dim len As Double = 0
                For Each oGraphy As GraphicsBlock In overGraphys
                    ' len is the total clipped length over the beam, minus the parts that also lie
                    ' over any pole area.
                    len = len + oGraphy.CalcLen
                    If poleAreaGraphys IsNot Nothing Then
                        For Each poleAreaGraphy As GraphicsBlock In poleAreaGraphys
                            Dim poleAreaOverGraphys() As GraphicsBlock = Nothing
                            Call GetOverObj1Graphy(CadObj, oGraphy, poleAreaGraphy, poleAreaOverGraphys)
                            If poleAreaOverGraphys IsNot Nothing Then
                                '将墙下面与柱重叠部分扣除
                                For Each poleAreaOverGraphy As GraphicsBlock In poleAreaOverGraphys
                                    len = len - poleAreaOverGraphy.CalcLen
                                Next
                            End If
                        Next
                    End If
                Next
                ' Beams whose overlap is fully cancelled by poles contribute nothing and are not
                ' recorded for checking.
                If len <= 0 Then Continue For
                ' A depth within 2 of girderBWHeight counts as full height. For example, with
                ' girderBWHeight 600, a depth of 599 adds len to the length total. A depth of 300
                ' with len 1500 adds 450000 to the area total.
                If bodyDepth >= girderBWHeight OrElse Abs(bodyDepth - girderBWHeight) < 2 Then
                    crossGirderLen = crossGirderLen + len
                Else
                    crossGirderArea = crossGirderArea + len * bodyDepth
                End If
                ' Collection.Add raises an error on a duplicate key, so the id string is checked
                ' first; col3DCheckId must already exist.
                If col3DCheckId.Contains(girder.Id.IntegerValue.ToString) = False Then
                    col3DCheckId.Add(Item:=girder.Id.IntegerValue, Key:=girder.Id.IntegerValue.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Performs the same length and area split as the beam routine, but for crossing walls. It also
    ''' keeps a separate running length that ignores pole deductions.
    ''' </summary>
    Private Sub GetGirderBWCrossTwall(ByVal girderBW As Element,
                                      ByVal girderBWLineGraphy As GraphicsBlock,
                                      ByVal girderBWHeight As Double,
                                      ByVal colCrossTwall As Collection,
                                      ByVal poleAreaGraphys() As GraphicsBlock,
                                      ByRef crossTwallLen As Double,
                                      ByRef TwallLenWithoutPole As Double,
                                      ByRef crossTwallArea As Double,
                                      ByRef QM3DCheckIdClass As QM3DCheckIdClass)
        If colCrossTwall Is Nothing
            Return
        End If
        If colCrossTwall.Count = 0
            Return
        End If
        ' TwallLenWithoutPole is not reset here, so it keeps accumulating from whatever value the
        ' caller passes in.
        crossTwallLen = 0
        crossTwallArea = 0
        Dim yt1 As Double = 0
        Dim yt2 As Double = 0
        Call GetWallAbsoluteUDHeight(m_doc, girderBW, yt1, yt2)
        For Each twall As Element In colCrossTwall
            Dim wallUp As Double = 0
            Dim wallDown As Double = 0
            ' Wall heights are read from the wall's own document rather than m_doc.
            Call GetWallAbsoluteUDHeight(twall.Document, twall, wallUp, wallDown)

            Dim bodyDepth As Double = 0
            Dim height As Integer = yt1
            Dim depth As Integer = yt2
            Dim elev As Integer = wallUp
            Dim elev1 As Integer = wallDown
            If IsCross(height, depth, elev, elev1, bodyDepth) = True Then
                Dim obj As GraphicsBlock = BaseGraphy.ConstructWallAreaObj(twall)
                If obj Is Nothing Then Continue For
                Dim overGraphys() As GraphicsBlock = Nothing
                Call GetOverObj1Graphy(CadObj, girderBWLineGraphy, obj, overGraphys)
                If overGraphys Is Nothing Then Continue For

                Dim len As Double = 0
                For Each oGraphy As GraphicsBlock In overGraphys
                    len = len + oGraphy.CalcLen
                    ' This running length takes the raw clipped length before any pole overlap is
                    ' subtracted.
                    TwallLenWithoutPole = TwallLenWithoutPole + oGraphy.CalcLen
                    If poleAreaGraphys IsNot Nothing Then
                        For Each poleAreaGraphy As GraphicsBlock In poleAreaGraphys
                            Dim poleAreaOverGraphys() As GraphicsBlock = Nothing
                            Call GetOverObj1Graphy(CadObj, oGraphy, poleAreaGraphy, poleAreaOverGraphys)
                            If poleAreaOverGraphys IsNot Nothing Then
                                '将墙下面与柱重叠部分扣除
                                For Each poleAreaOverGraphy As GraphicsBlock In poleAreaOverGraphys
                                    len = len - poleAreaOverGraphy.CalcLen
                                Next
                                ' A wall is recorded for checking only when a pole overlap was
                                ' computed for one of its pieces, whether or not the wall's length
                                ' ends up positive.
                                If Not QM3DCheckIdClass.colWall.Contains(twall.Id.IntegerValue.ToString) Then
                                    QM3DCheckIdClass.colWall.Add(Item:=twall.Id.IntegerValue, Key:=twall.Id.IntegerValue.ToString)
                                End If
                            End If
                        Next
                    End If

                Next
                If len <= 0 Then Continue For
                ' The same 2-unit tolerance applies. Full-height walls add to crossTwallLen and
                ' shallower ones add len times bodyDepth to crossTwallArea.
                If bodyDepth >= girderBWHeight OrElse Abs(bodyDepth - girderBWHeight) < 2 Then
                    crossTwallLen = crossTwallLen + len
                Else
                    crossTwallArea = crossTwallArea + len * bodyDepth
                End If
            End If
        Next
    End Sub
End Class
