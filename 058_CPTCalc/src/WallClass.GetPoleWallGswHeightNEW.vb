' Works out how much of a wall's height is taken up where its side faces meet crossing columns and
' base elements, and returns that height in millimetres along with a formula string.
' GetPoleWallGswHeightNEW pairs each wall side face with each side face of every crossing element
' and sends each pair to GetPoleGswInfo. GetPoleGswInfo intersects the two faces and measures the
' shared curve. It then adds the lengths where that curve overlaps crossing columns, girders,
' boards and MCD elements. Along the way, every element that contributes is recorded in
' col3DCheckId and every measured curve is collected in listCurve.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports DevExpress.XtraEditors
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports Autodesk.Revit.UI


Partial Public Class WallClass : Inherits BaoWenDecorateBase
    '存储墙的高度值的算量结果

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function GetPoleWallGswHeightNEW(wall As Element, colWallSideFace As List(Of Face), isCoincide As Boolean, colCrossPole As Collection,
                                          colCrossTwall As Collection, colCrossGirder As Collection, colCrossFloor As Collection, colCrossMCD As Collection, ByRef formula As String, ByRef listCurve As List(Of Curve), ByRef col3DCheckId As Collection) As Double
        ' Without wall graphics the wall cannot be measured, so the result is 0 and formula and
        ' listCurve are left unchanged.
        Dim wallGraphy = BaseGraphy.GetWallGraphy(wall)
        If wallGraphy Is Nothing Then
            Return 0
        End If

        '墙移除的垂直高度的相关信息
        Dim poleWallGswCol As New Collection
        Dim poleWallGswInfo As PoleWallGswInfo

        '墙的顶面和底面
        Dim wallTopFace As Face = Nothing
        Dim wallBottomFace As Face = Nothing
        ' The top and bottom faces are returned through ByRef arguments.
        CalcGeometry3D.GetWallTopFace(wall, wallTopFace, wallBottomFace)

        ' With no side faces nothing can intersect, so the function falls through to return 0.
        If Not colWallSideFace Is Nothing AndAlso colWallSideFace.Count <> 0 Then
            Dim liTem As Double
            '为柱层
            If Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0 Then
                For Each ele As Element In colCrossPole
                    '柱的对应需要减去的面的集合
                    Dim listPoleFace As List(Of Face) = CalcGeometry3D.GetSideFace(ele)
                    For Each wallSideFace As Face In colWallSideFace
                        For Each face As Face In listPoleFace
                            ' Column overlaps are not passed in here (Nothing), so a column's own
                            ' curve is not counted a second time against the other columns.
                            poleWallGswInfo = GetPoleGswInfo(wallSideFace, face, ele, isCoincide, Nothing, colCrossGirder, colCrossFloor, colCrossMCD, listCurve, col3DCheckId)
                            ' Heights are in millimetres, so any intersection of 1 mm or less is
                            ' dropped. For example, 0.003 ft is 0.9144 mm and is not kept.
                            If Not poleWallGswInfo Is Nothing AndAlso poleWallGswInfo.height > 1 Then
                                poleWallGswCol.Add(poleWallGswInfo)
                            End If
                        Next
                    Next
                Next
            End If
            '为基层
            If Not colCrossTwall Is Nothing AndAlso colCrossTwall.Count <> 0 Then
                For Each ele As Element In colCrossTwall
                    '基础是墙、柱或是预制构建
                    Dim sideFaces As List(Of Face) = Nothing
                    ' Wall bases use their own side faces. Any other base uses its fine-detail
                    ' union solid, with faces taken either along a midline or without one.
                    If TypeOf (ele) Is Wall Then
                        sideFaces = CalcGeometry3D.GetWallSideFaces1(ele)
                    Else
                        Dim listCurve_New = New List(Of Curve)
                        ' The midline is taken from curEle, not from ele, and the choice between
                        ' the two face routines depends on whether that call returned any curves.
                        GetMidLine1(curEle, listCurve_New)

                        Dim unionSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine))

                        If listCurve_New.Count > 0 Then
                            GetTWallMBFaces1(ele, unionSolid, listCurve_New, sideFaces, Nothing)
                        Else
                            GetTWallMBFaces2(ele, unionSolid, sideFaces, Nothing)
                        End If
                    End If
                    For Each wallSideFace As Face In colWallSideFace
                        For Each face As Face In sideFaces
                            ' For base elements, overlaps with crossing columns are passed in and
                            ' added to the measured height.
                            poleWallGswInfo = GetPoleGswInfo(wallSideFace, face, ele, isCoincide, colCrossPole, colCrossGirder, colCrossFloor, colCrossMCD, listCurve, col3DCheckId)
                            If Not poleWallGswInfo Is Nothing AndAlso poleWallGswInfo.height > 1 Then
                                poleWallGswCol.Add(poleWallGswInfo)
                            End If
                        Next
                    Next
                Next
            End If
            ' liTem is reset before ReturnPoleWallGSWFormula runs, and whatever value it holds
            ' afterwards is the total that gets returned.
            liTem = 0
            formula = ReturnPoleWallGSWFormula(poleWallGswCol, liTem, listCurve)

            Return liTem
        End If
        Return 0
    End Function

    '求墙与基层实体的相交高度情况
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Function GetPoleGswInfo(wallSideFace As Face, face As Face, girder As Element, isCoincide As Boolean,
                                   colCrossPole As Collection, colCrossGirder As Collection, colCrossBoard As Collection, colCrossMCD As Collection, ByRef listCurve As List(Of Curve), ByRef col3DCheckId As Collection) As PoleWallGswInfo
        ' Face.Intersect returns the curve where the element face and the wall side face meet, or
        ' leaves unlap as Nothing when they do not meet.
        Dim unlap As Curve = Nothing
        '获取墙嵌入面上的柱的轮廓线
        face.Intersect(wallSideFace, unlap)
        If unlap Is Nothing Then Return Nothing
        Dim pt1 As XYZ = unlap.GetEndPoint(0)
        Dim pt2 As XYZ = unlap.GetEndPoint(1)
        ' Face.Project returns Nothing when a point does not land on the face, so an intersection
        ' is kept only if both of its endpoints lie within the bounds of both faces.
        If wallSideFace.Project(pt1) Is Nothing OrElse wallSideFace.Project(pt2) Is Nothing Then
            Return Nothing
        End If
        If face.Project(pt1) Is Nothing OrElse face.Project(pt2) Is Nothing Then
            Return Nothing
        End If

        '处理数据
        Dim poleWallGswInfo As New PoleWallGswInfo
        ' Revit lengths are in feet, and multiplying by 304.8 converts them to millimetres. For
        ' example, a 10 ft curve becomes 3048 mm.
        poleWallGswInfo.height = unlap.Length * 304.8
        poleWallGswInfo.curve = unlap
        ' Only straight and arc intersections are accepted. The height assigned above is thrown
        ' away for any other curve type.
        If Not (TypeOf (unlap) Is Line OrElse TypeOf (unlap) Is Arc) Then Return Nothing

        ' In coincide mode, the intersection must lie on a line or arc edge of the element face's
        ' first edge loop. It is then replaced by the covering curve, and its height is
        ' recalculated from that curve.
        If isCoincide Then
            Dim unlapTem As Curve
            Dim isOk As Boolean = True
            For Each edge As Edge In face.EdgeLoops(0)
                unlapTem = edge.AsCurve
                If TypeOf (unlapTem) Is Line OrElse TypeOf (unlapTem) Is Arc Then

                    If CalcGeometry3D.CurveOnCurve(unlap, unlapTem, False) Then

                        Dim unlapTem1 = CalcGeometry3D.GetCurveCurveCovering(unlap, unlapTem)


                        ' If the intersection lies on an edge but no covering curve can be
                        ' produced, the whole pair is rejected.
                        If unlapTem1 Is Nothing Then
                            Return Nothing

                        Else

                            unlap = unlapTem1

                            poleWallGswInfo.height = unlap.Length * 304.8
                            poleWallGswInfo.curve = unlap
                            isOk = False
                            Exit For
                        End If


                    End If

                End If

            Next

            ' isOk stays True only when no edge matched, and in that case the pair is dropped.
            If isOk Then Return Nothing

        End If

        ' The id string is used as the Collection key, and this check prevents the duplicate-key
        ' error that Add would raise for an element already recorded.
        If col3DCheckId.Contains(girder.Id.IntegerValue.ToString) = False Then
            col3DCheckId.Add(girder.Id.IntegerValue, girder.Id.IntegerValue.ToString)
        End If

        '存储所有重叠线所在的元素的信息
        Dim listElemCoincidentInfo As New List(Of LineOverLineInfo3D)

        ' Each list below collects the pieces of the intersection curve that fall inside a
        ' crossing element's solid. Each piece is tagged with a priority: 1 for columns, 3 for
        ' girders, 4 for boards and 5 for MCD elements.
        If Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0 Then

            '柱与墙侧面在柱一侧的所有重叠线的集合
            For Each ele As Element In colCrossPole
                Dim solid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine))
                If Not solid Is Nothing Then
                    Dim lis As List(Of Curve) = GetLineSolid(solid, unlap)
                    For Each curve As Curve In lis
                        Dim linfo As New LineOverLineInfo3D
                        linfo.curve = curve
                        linfo.elem = ele
                        linfo.priority = 1
                        listElemCoincidentInfo.Add(linfo)
                    Next
                End If
            Next
        End If

        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then

            For Each ele As Element In colCrossGirder
                Dim solid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine))
                If Not solid Is Nothing Then
                    Dim lis As List(Of Curve) = GetLineSolid(solid, unlap)
                    For Each curve As Curve In lis
                        Dim linfo As New LineOverLineInfo3D
                        linfo.curve = curve
                        linfo.elem = ele
                        linfo.priority = 3
                        listElemCoincidentInfo.Add(linfo)
                    Next
                End If
            Next

        End If

        If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count > 0 Then
            For Each ele As Element In colCrossBoard
                Dim solid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(ele, False, ViewDetailLevel.Fine))
                If Not solid Is Nothing Then
                    Dim lis As List(Of Curve) = GetLineSolid(solid, unlap)
                    For Each curve As Curve In lis
                        ' A board piece that lies on a face of the board's solid is skipped, so
                        ' only pieces inside the board are counted.
                        If CalcGeometry3D.IsCurveCoincidentSolidFace(curve, solid) Then
                            Continue For

                        End If


                        Dim linfo As New LineOverLineInfo3D
                        linfo.curve = curve
                        linfo.elem = ele
                        linfo.priority = 4
                        listElemCoincidentInfo.Add(linfo)
                    Next
                End If
            Next
        End If

        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count > 0 Then
            For Each ele As Element In colCrossMCD
                ' MCD solids come from BaseGraphy rather than from a union of fine-detail solids.
                Dim solid As Solid = BaseGraphy.GetMCDSolid(ele, Nothing)
                If Not solid Is Nothing Then
                    Dim lis As List(Of Curve) = GetLineSolid(solid, unlap)
                    For Each curve As Curve In lis
                        Dim linfo As New LineOverLineInfo3D
                        linfo.curve = curve
                        linfo.elem = ele
                        linfo.priority = 5
                        listElemCoincidentInfo.Add(linfo)
                    Next
                End If
            Next
        End If

        '获取位于墙侧面上的线的信息
        Dim listOut As List(Of LineOverLineInfo3D) = Nothing
        '重新较正列表中的数据，设立优先级
        GetOrderObjParamWithoutRepeat(unlap, listElemCoincidentInfo, listOut)
        ' Each ordered piece adds its length in millimetres to the bucket for its priority. For
        ' example, a 0.5 ft column overlap adds 152.4 mm to height, so 3048 becomes 3200.4.
        If Not listOut Is Nothing AndAlso listOut.Count > 0 Then
            For Each obj As LineOverLineInfo3D In listOut

                ' A priority with no Case below adds no length.
                Select Case obj.priority

                    Case 1
                        poleWallGswInfo.height += obj.curve.Length * 304.8

                    Case 3
                        poleWallGswInfo.girderHeight += obj.curve.Length * 304.8


                    Case 4
                        poleWallGswInfo.boardHeight += obj.curve.Length * 304.8


                    Case 5
                        poleWallGswInfo.MCDHeight += obj.curve.Length * 304.8

                End Select
                ' Each element that contributed a piece is recorded once, using the same keying
                ' rule as the base element.
                If col3DCheckId.Contains(obj.elem.Id.IntegerValue.ToString) = False Then
                    col3DCheckId.Add(obj.elem.Id.IntegerValue, obj.elem.Id.IntegerValue.ToString)
                End If
            Next
        End If
        ' The returned info carries the intersection curve, its base height, and the separate
        ' girder, board and MCD heights.
        Return poleWallGswInfo
    End Function

End Class
