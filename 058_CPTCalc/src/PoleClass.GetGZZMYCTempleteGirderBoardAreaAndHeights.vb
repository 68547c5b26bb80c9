' Works out formwork side areas for a pole solid and the girder, board and MCD sizes used with it,
' all in PoleClass. The area method cuts each side face of the solid into 2D pieces and overlays
' the wall, girder, board and MCD solids that cross it. It then sorts the resolved pieces into
' four totals by priority. The height and length helpers compare elements in two ways: by their
' vertical ranges through BaseGraphy.IsCross, and by their plan graphics through OverlayClass.
' They read shared fields such as m_doc, m_app, curEle, colLB, colDLJC, CurGraphy and CadObj, so
' those must be set before the helpers are called.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB

Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Side faces are flattened into area pieces, and each piece's full area is added to
    ''' templeteArea. Overlaps from walls (priority 1), girders (2), boards (3) and MCD (4) are then
    ''' resolved. templeteArea is never zeroed here, so it adds onto the value the caller passes in.
    ''' The other three totals start from zero.
    ''' </summary>
    Private Sub GetGZZMYCTempleteGirderBoardArea(ByVal GZZSolid As Solid, _
                                     ByVal colCrossGirder As Collection, ByVal colCrossBoard As Collection, _
                                     ByVal colCrossWall As Collection, ByRef colCrossMCD As Collection, _
                                     ByRef templeteArea As Double, ByRef girderArea As Double, _
                                     ByRef boardArea As Double, ByRef mcdArea As Double, _
                                     ByRef col3DCheckId As Collection, ByVal calcItem As String)
        ' A missing solid returns at once and leaves every ByRef total exactly as the caller
        ' passed it.
        If GZZSolid Is Nothing Then Return

        girderArea = 0.0
        boardArea = 0.0
        mcdArea = 0.0
        '计算模板、木线、铁件、木槽口的侧面积，统一分配到梁板腰线枋上、、
        Dim temFaceArr As FaceArray = CalcGeometry3D.GetSolidSideFaceArray(GZZSolid)
        Dim srcSolid As Solid = GZZSolid
        Dim colError As New Collection

        '求梁板和墙、楼梯、洞口的差集（模板减去梁板的面积）
        Dim colInterWall As New List(Of SolidInfo)
        Dim colDiffWall As New List(Of SolidInfo)
        ' For walls only the difference pieces are passed on to the overlay step. Girders, boards
        ' and MCD pass both their intersection and difference lists.
        GetInterAndDiffSolid(srcSolid, colCrossWall, colInterWall, colDiffWall, colError, False)

        Dim colInterGirder As New List(Of SolidInfo)
        Dim colDiffGirder As New List(Of SolidInfo)
        GetInterAndDiffSolid(srcSolid, colCrossGirder, colInterGirder, colDiffGirder, colError, False)

        Dim colInterBoard As New List(Of SolidInfo)
        Dim colDiffBoard As New List(Of SolidInfo)
        GetInterAndDiffSolid(srcSolid, colCrossBoard, colInterBoard, colDiffBoard, colError, False)

        Dim colInterMCD As New List(Of SolidInfo)
        Dim colDiffMCD As New List(Of SolidInfo)
        ' MCD solids go through their own intersection helper, but they add to the same colError
        ' collection.
        GetInterAndDiffMCDSolid(srcSolid, colCrossMCD, colInterMCD, colDiffMCD, colError)

        '模板和梁板腰线枋的面积统计
        Dim tempAxisX As Autodesk.Revit.DB.Line = Nothing
        Dim tempAxisY As Autodesk.Revit.DB.Line = Nothing

        Dim tempOrigin As XYZ = Nothing
        Dim tempVx As XYZ = Nothing
        Dim tempVy As XYZ = Nothing

        Dim tempXref As Double = 0.0
        Dim tempYref As Double = 0.0

        Dim tempXyzref As String = PubModule.VerticeName
        ' One AxisInformation instance is reused for every face. Each loop pass overwrites all its
        ' fields before the face is transformed, and xRef and yRef stay at 0.
        Dim tempAxisInfo As New MTJClass.AxisInformation

        For Each Tface As Face In temFaceArr

            ' A face with no local coordinate system is skipped completely, so it adds nothing to
            ' any total.
            If CalcGeometry3D.GetRelativeCoordinate(Tface, tempAxisX, tempAxisY, tempOrigin, tempVx, tempVy, tempXyzref) Then

                tempAxisInfo.axisX = tempAxisX
                tempAxisInfo.axisY = tempAxisY
                tempAxisInfo.originPt = tempOrigin
                tempAxisInfo.vectorX = tempVx
                tempAxisInfo.vectorY = tempVy
                tempAxisInfo.yRef = tempYref
                tempAxisInfo.xRef = tempXref
                tempAxisInfo.xyzRef = tempXyzref

                Dim AreaGraghs() As GraphicsWithHole = Nothing

                CalcTransform.TransformFaceToAreaGraphy(Tface, tempAxisInfo, AreaGraghs)


                If Not AreaGraghs Is Nothing Then

                    For Each eachAreaGraghy As GraphicsWithHole In AreaGraghs
                        If eachAreaGraghy Is Nothing Then Continue For

                        ' The gross area of the piece is counted first. Any wall-covered parts are
                        ' taken off later through priority 1.
                        templeteArea += eachAreaGraghy.areaObj.CalcArea

                        '处理环境中与模板相交的梁，板，木线，铁件，槽口（对模板有扣减）
                        Dim colOverObj As List(Of BasicOverObjClass1) = Nothing

                        ' The number after the axis info tags each overlay source. The same number
                        ' comes back as the priority that picks the total in the Select below.
                        GetAreaGraphyParam(eachAreaGraghy, Tface, False, colDiffWall, tempAxisInfo, 1, colOverObj)
                        GetAreaGraphyParam(eachAreaGraghy, Tface, False, colDiffGirder, colInterGirder, tempAxisInfo, 2, colOverObj)
                        GetAreaGraphyParam(eachAreaGraghy, Tface, False, colDiffBoard, colInterBoard, tempAxisInfo, 3, colOverObj)
                        GetAreaGraphyParam(eachAreaGraghy, Tface, False, colDiffMCD, colInterMCD, tempAxisInfo, 4, colOverObj)

                        '经过模块处理之后的内容计算（生成最终的内容）

                        If colOverObj Is Nothing OrElse colOverObj.Count = 0 Then
                            ' A piece with no overlapping objects keeps its full area in
                            ' templeteArea, and no ids are recorded for it.
                            Continue For
                        End If
                        '计算出面积，区分归属
                        Dim eachOverObj As New BasicOverObjClass1
                        ' The face piece itself is given priority 0. Resolved pieces that come
                        ' back with priority 0 match no Case, so they change no total.
                        eachOverObj.priority = 0
                        eachOverObj.obj = eachAreaGraghy

                        Dim resColOverObj As List(Of BasicOverObjClass) = Nothing
                        GetModuleOverObj(eachOverObj, colOverObj, resColOverObj)

                        If Not resColOverObj Is Nothing AndAlso resColOverObj.Count <> 0 Then
                            For Each eachitem As BasicOverObjClass In resColOverObj
                                Dim eacharea As Double = eachitem.obj.CalcArea
                                ' Example: a 2.0 piece with a 0.5 girder overlap and a 0.3 wall
                                ' overlap gives templeteArea +2.0 − 0.3 = 1.7 and girderArea +0.5.
                                ' Girder, board and MCD parts are not taken off templeteArea here.
                                Select Case eachitem.priority
                                    Case 1
                                        templeteArea -= eacharea
                                    Case 2
                                        girderArea += eacharea
                                    Case 3
                                        boardArea += eacharea
                                    Case 4
                                        mcdArea += eacharea
                                End Select
                                ' col3DCheckId is keyed by the id string. The Contains test stops
                                ' Add from failing on a duplicate key when one element covers
                                ' several pieces.
                                If Not col3DCheckId.Contains(eachitem.id.ToString) Then
                                    col3DCheckId.Add(eachitem.id, eachitem.id.ToString)
                                End If
                            Next
                        End If

                    Next
                End If
            End If
        Next
        '加载错误
        AddErrorInfo(curEle, colError, calcItem)
    End Sub

    ''' <summary>
    ''' 得到墩与梁板腰线线枋交叉构件中最高值
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="colCrossBoard"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMaxGirderOrBoardHeight(ByVal elem As Element, _
                         ByVal colCrossGirder As Collection, _
                         ByVal colCrossBoard As Collection) As Double
        ' resHeight starts at 0, so the method returns 0 when no girder or board passes both the
        ' height test and the plan test.
        Dim resHeight As Double = 0.0
        ' The bounding box is read in the element's owner view. If it is Nothing, both heights
        ' stay 0.
        Dim tempBoundBox As BoundingBoxXYZ = elem.BoundingBox(m_doc.GetElement(elem.OwnerViewId))
        Dim ElemUpheight As Double = 0.0
        Dim ElemDownheight As Double = 0.0
        If tempBoundBox IsNot Nothing Then
            ' Multiplying by 304.8 turns Revit's internal feet into millimetres, for example 3.0
            ' ft becomes 914.4.
            ElemUpheight = tempBoundBox.Max.Z * 304.8
            ElemDownheight = tempBoundBox.Min.Z * 304.8
        End If

        Dim ElemAreaGraphy As GraphicsBlock = Nothing
        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elem, ElemAreaGraphy)

        If ElemAreaGraphy Is Nothing Then Return 0.0

        ' resHeight is passed ByRef to both calls, so the board pass can only raise the girder
        ' maximum. The function results are ignored.
        GetMaxHeight(colCrossGirder, ElemAreaGraphy, _
                     ElemUpheight, ElemDownheight, resHeight)
        GetMaxHeight(colCrossBoard, ElemAreaGraphy, _
                     ElemUpheight, ElemDownheight, resHeight)

        Return resHeight


    End Function

    ''' <summary>
    ''' The result is carried out through MaxHeight. The return value is −3 for an empty or missing
    ''' collection, and otherwise the Double default of 0, because no Return is reached.
    ''' </summary>
    Private Function GetMaxHeight(ByVal colElem As Collection, _
                           ByVal ElemAreaGraphy As GraphicsBlock, ByVal ElemUpheight As Double, _
                           ByVal ElemDownheight As Double, ByRef MaxHeight As Double) As Double
        If colElem Is Nothing OrElse colElem.Count <= 0 Then Return -3
        For Each eachelem As Element In colElem
            Dim ClassName As String = MemoryProperDataClass.GetComponentClassName(eachelem, m_doc, "族")
            Dim EachUpheight As Double = 0.0
            Dim EachDownheight As Double = 0.0
            Dim EachAreaGraghs As GraphicsBlock = Nothing
            Dim Eheight As Double = 0.0
            ' Elements of class "现浇板" get their height range, plan outline and thickness from the
            ' board routines. Every other class goes through the girder routines.
            If ClassName = "现浇板" Then
                MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, eachelem, EachUpheight, EachDownheight)
                EachAreaGraghs = BaseGraphy.GetBoardBottomAreaObj(eachelem)
                Eheight = MemoryProperDataClass.GetBoardPlyByType(m_doc, eachelem)
            Else
                ' Note the argument order here: the down height comes before the up height, unlike
                ' the board call above.
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, eachelem, EachDownheight, EachUpheight)
                EachAreaGraghs = BaseGraphy.ConstructGirderAreaObj(eachelem)
                '现在传入的是多边形的model绝对高---2011.06.09
                MemoryProperDataClass.GetGriderHeight(m_doc, eachelem, Eheight)
            End If
            ' Assigning to Integer rounds each height to a whole number before the range test, for
            ' example 2999.6 becomes 3000. The rounding can decide touching ranges.
            Dim intEachUpheight As Integer = EachUpheight
            Dim intEachDownheight As Integer = EachDownheight
            Dim intElemUpheight As Integer = ElemUpheight
            Dim intElemDownheight As Integer = ElemDownheight
            If BaseGraphy.IsCross(intEachUpheight, _
                         intEachDownheight, intElemUpheight, _
                         intElemDownheight) Then
                ' A candidate counts only if its vertical range crosses the element's range and
                ' its plan outline overlaps the element's outline.
                If Not EachAreaGraghs Is Nothing AndAlso OverlayClass.IsOverGraphy1(ElemAreaGraphy, EachAreaGraghs) Then
                    If MaxHeight < Eheight Then
                        MaxHeight = Eheight
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' 求朗间距
    ''' </summary>
    ''' <param name="poleElem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcCoverLB(ByVal poleElem As Element, _
                                 Optional ByVal IsUltrahigh As Boolean = False) As Double
        ' The pole heights come from curEle, and the sum covers every element in colLB that
        ' crosses that pole.
        Dim resLeng As Double = 0.0
        If colLB Is Nothing OrElse colLB.Count = 0 Then Return 0.0
        Dim PoleUp As Double = 0.0
        Dim PoleDown As Double = 0.0
        MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, PoleUp, PoleDown)
        ' With IsUltrahigh set, a pole 3600 or less tall gives 0. Otherwise only the part above
        ' the bottom 3600 counts: a pole from 0 to 5000 is checked from 3600 to 5000.
        If IsUltrahigh Then
            If Math.Abs(PoleUp - PoleDown) <= 3600 Then
                Return 0
            Else
                PoleDown = PoleDown + 3600
            End If
        End If
        For Each eachLB As Element In colLB
            Dim WallUp As Double = 0.0
            Dim WallDown As Double = 0.0
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, eachLB, WallUp, WallDown)

            Dim crossheight As Double = 0.0
            ' This IsCross overload also outputs the overlapping height, and each accepted element
            ' adds length × crossheight. Example: 400 × 1400 = 560000.
            If BaseGraphy.IsCross(WallUp, WallDown, PoleUp, PoleDown, _
                                  crossheight) Then

                '增加朗间距必须柱子和挡土墙与编辑浇筑相交
                Dim LBAreaGraphy As GraphicsBlock = Nothing
                MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, eachLB, LBAreaGraphy)
                ' Vertical overlap alone is not enough, because the element's plan graphic must
                ' also overlap CurGraphy.
                If LBAreaGraphy IsNot Nothing AndAlso OverlayClass.IsOverGraphy(CurGraphy, LBAreaGraphy) Then
                    Dim tempWidth As Double = GetPoleCrossLBLen(eachLB)
                    resLeng += tempWidth * crossheight
                End If
            End If
        Next
        Return resLeng
    End Function
    ''' <summary>
    ''' 获取墩与挡土墙的相交长度
    ''' </summary>
    ''' <param name="eachelem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPoleCrossLBLen(ByVal eachelem As Element) As Double
        ' Walls take their graphic from GetWallGraphy, and other elements use the component area
        ' graphic. Without a graphic the length is 0.
        Dim ElemGraphy As GraphicsBlock = Nothing
        If TypeOf eachelem Is Wall Then
            ElemGraphy = GetWallGraphy(eachelem)
        Else
            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, eachelem, ElemGraphy)
        End If
        If ElemGraphy Is Nothing Then Return 0.0
        Dim EachAreaGraghy() As GraphicsBlock = Nothing
        Dim leftGraph() As GraphicsBlock = Nothing
        Dim FinalAllLen As Double = 0.0
        Dim LeftLen As Double = 0.0
        Dim OverLen As Double = 0.0
        ' The parts of the element outside CurGraphy are tried first. Only if none come back are
        ' the overlapping parts measured, so at most one of LeftLen and OverLen is non-zero.
        OverlayClass.GetNotOverObj1Line(CadObj, CurGraphy, ElemGraphy, leftGraph)
        If Not leftGraph Is Nothing Then
            For i As Integer = 0 To leftGraph.Length - 1
                LeftLen += leftGraph(i).CalcLen
            Next
        Else
            OverlayClass.GetOverObj1Graphy(CadObj, CurGraphy, ElemGraphy, EachAreaGraghy)
            If Not EachAreaGraghy Is Nothing Then
                For i As Integer = 0 To EachAreaGraghy.Length - 1
                    OverLen += EachAreaGraghy(i).CalcLen
                Next
            Else
                OverLen = 0
            End If
        End If
        ' FinalAllLen starts at 0, so this just returns whichever branch produced a length.
        FinalAllLen += LeftLen + OverLen
        Return FinalAllLen
    End Function


    ''' <summary>
    ''' 获取墩是否与带斜线的集磁相交
    ''' </summary>
    ''' <param name="piller"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsHaveCTDownPiller(ByVal doc As Document, ByVal app As Application, ByVal piller As Element) As Boolean

        ' Only elements in the colDLJC field are checked. The doc and app arguments are used
        ' instead of m_doc and m_app.
        If colDLJC Is Nothing OrElse colDLJC.Count = 0 Then Return False

        Dim recAreaGraghy As GraphicsBlock = Nothing
        Dim res As Boolean = MemoryProperDataClass.GetComponentAreaGraphy(doc, app, piller, recAreaGraghy)

        ' If the pole has no plan graphic it cannot overlap anything, so the answer is False.
        If res = False Then Return False
        Dim intUpheight As Integer = 0
        Dim intDownheight As Integer = 0
        MemoryProperDataClass.GetPoleAbsoluteUDHeight(doc, piller, intUpheight, intDownheight)
        For Each eachDLJC As Element In colDLJC
            Dim ClassName As String = MemoryProperDataClass.GetComponentClassName(eachDLJC, doc, "族")
            ' Only elements whose class is "斜线" are considered, and every other class is skipped.
            If ClassName = "斜线" Then
                Dim DLJCUp As Integer = 0
                Dim DLJCDown As Integer = 0
                MemoryProperDataClass.GetDLCTUpDownHeight(doc, app, eachDLJC, DLJCUp, DLJCDown)
                ' The pole's bottom must lie inside the element's vertical range, ends included.
                ' With a range of 0 to 600, a bottom of 600 passes and 601 does not.
                If intDownheight <= DLJCUp AndAlso _
                    intDownheight >= DLJCDown Then
                    '判断集磁斜线是否与墩相交
                    Dim DLJCAreaGraphy As GraphicsBlock = Nothing
                    MemoryProperDataClass.GetComponentAreaGraphy(doc, app, eachDLJC, DLJCAreaGraphy)
                    If DLJCAreaGraphy Is Nothing Then Continue For
                    ' The first element that overlaps in plan returns True, and the others are not
                    ' checked.
                    If OverlayClass.IsOverGraphy1(recAreaGraghy, DLJCAreaGraphy) Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' 得到最大的截面
    ''' </summary>
    ''' <param name="pole"></param>
    ''' <param name="poleAreaGraphy"></param>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="colCrossFloor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPoleThickestGirderOrBoard(ByVal pole As Element, _
                                   ByVal poleAreaGraphy As GraphicsBlock, ByVal colCrossGirder As Collection, _
                                   ByVal colCrossFloor As Collection) As Double
        ' With no girders and no boards there is nothing to measure, so the result is 0.
        If (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso _
            (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) Then
            Return 0.0
        End If

        Dim PoleUpheight As Double = 0.0
        Dim PoleDownheight As Double = 0.0
        MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, PoleUpheight, PoleDownheight)
        Dim Res As Double = 0.0

        Dim GirderUpheight As Double = 0.0
        Dim GirderDownheight As Double = 0.0
        Dim GirderAreaGraphy As GraphicsBlock = Nothing

        Dim BoardAreaGraphy As GraphicsBlock = Nothing
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each elem As Element In colCrossGirder
                Dim girderThick As Double = 0.0
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, GirderDownheight, GirderUpheight)
                ' girderThick receives the height where the pole and the girder overlap, not the
                ' girder's own depth.
                If BaseGraphy.IsCross(PoleUpheight, PoleDownheight, GirderUpheight, GirderDownheight, _
                                      girderThick) Then
                    GirderAreaGraphy = BaseGraphy.ConstructGirderAreaObj(elem)

                    If Not GirderAreaGraphy Is Nothing AndAlso OverlayClass.IsOverGraphy1(poleAreaGraphy, GirderAreaGraphy) Then
                        Res = Math.Max(Res, girderThick)
                    End If
                End If
            Next
        End If

        ' Girders take precedence. If any girder gives a positive overlap, boards are never looked
        ' at, even when a board would overlap more.
        If Res > 0 Then Return Res

        Dim FloorUpheight As Double = 0.0
        Dim FloorDownheigt As Double = 0.0
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each ele As Element In colCrossFloor
                Dim floorThick As Double = 0.0
                MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ele, FloorUpheight, FloorDownheigt)

                ' floorThick is likewise the overlap height of the pole and the board range, and
                ' the largest one found over all boards is returned.
                If BaseGraphy.IsCross(PoleUpheight, PoleDownheight, FloorUpheight, FloorDownheigt, _
                                      floorThick) Then
                    BoardAreaGraphy = BaseGraphy.GetBoardBottomAreaObj(ele)

                    If Not BoardAreaGraphy Is Nothing AndAlso OverlayClass.IsOverGraphy1(poleAreaGraphy, BoardAreaGraphy) Then
                        Res = Math.Max(Res, floorThick)
                    End If
                End If
            Next
        End If
        Return Res

    End Function
End Class
