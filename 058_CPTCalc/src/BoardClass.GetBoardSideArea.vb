' Computes a board's side area. The gross value is the perimeter of the board's bottom outline
' times its thickness, and from it are subtracted the strips where girders, floors, poles, walls,
' backfill and slab edges meet its edges. Each candidate collection is first filtered twice: its
' height range must cross the board's absolute top and bottom, and its plan graphic must overlap
' the bottom outline. The elements that pass go to GetBoardLevelLineGraphy once per edge, come
' back grouped by elevation, are flattened into four-slot records and reduced by
' GetOrderObjParamWithoutRepeat. Each piece's length times its overlap height is then deducted and
' tallied by component kind. The tallies are written as a formula string through boardSideDedArea,
' and the net area is returned.
Imports System.Collections.ObjectModel
Imports CADLib
Imports CADLib.Layer
Imports CADLib.Model
Imports CADLib.Relation
Imports Intersection
Imports System.Math
Imports Autodesk.Revit.DB
Imports GraphicsMathLib
Imports Autodesk.Revit.DB.Structure
Imports RevitLib.ObjectExtractor
Imports CptLib
Imports ReportCommonLib
Imports ElevationLib

Partial Public Class BoardClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 获取板侧面积
    ''' </summary>
    ''' <param name="board">碰撞板对象</param>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="xs"></param>
    ''' <param name="colCrossFloor"></param>
    ''' <param name="colCrossPole"></param>
    ''' <param name="boardSideDedArea"></param>
    ''' <param name="formulaBoardSideArea"></param>
    ''' <returns></returns>
    Private Function GetBoardSideArea(board As Element, colCrossGirder As Collection, xs As Double, colCrossFloor As Collection,
                                     colCrossPole As Collection, colCrossTwall As Collection, colCrossHjd As Collection, colCrossSlabEdge As Collection,
                                     ByRef boardSideDedArea As String, ByRef formulaBoardSideArea As String, ByRef col3DCheckId As Collection, colCrossYZZ As Collection) As Double
        ' Everything below depends on the bottom outline. With no outline, or no edges from it,
        ' the result is 0 and boardSideDedArea and col3DCheckId are left untouched.
        Dim areaobj As GraphicsBlock
        areaobj = GetBoardBottomAreaObj(board)
        If areaobj Is Nothing Then Return 0
        Dim col As Collection = TransAreaobjToLineObj(areaobj)
        If col Is Nothing OrElse col.Count = 0 Then Return 0
        ' plyh multiplies every edge length below, so the gross side area of one edge is its
        ' length times this thickness. up and down are the board's absolute top and bottom, and
        ' every IsCross test in this method compares against them.
        Dim plyh As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, board)
        Dim up As Double = 0
        Dim down As Double = 0
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, up, down)
        ' These are the parameter names GetOrderObjParamWithoutRepeat reads for girder and floor
        ' pieces. Each name also serves as its own key in the collection.
        Dim colGirderNeededParam As New Collection '梁
        colGirderNeededParam.Add(Cpt.NameResource.m_HW, Cpt.NameResource.m_HW, vbNullString, Nothing)
        colGirderNeededParam.Add(Cpt.NameResource.m_HJ, Cpt.NameResource.m_HJ, vbNullString, Nothing)
        colGirderNeededParam.Add(Cpt.NameResource.m_QL, Cpt.NameResource.m_QL, vbNullString, Nothing)
        colGirderNeededParam.Add(Cpt.NameResource.m_XJJ, Cpt.NameResource.m_XJJ, vbNullString, Nothing)
        colGirderNeededParam.Add(Cpt.NameResource.m_HLC, Cpt.NameResource.m_HLC, vbNullString, Nothing)
        colGirderNeededParam.Add(Cpt.NameResource.m_XJK, Cpt.NameResource.m_XJK, vbNullString, Nothing)
        colGirderNeededParam.Add(Cpt.NameResource.m_GBH, Cpt.NameResource.m_GBH, vbNullString, Nothing)
        colGirderNeededParam.Add(Cpt.NameResource.m_GD, Cpt.NameResource.m_GD, vbNullString, Nothing)
        colGirderNeededParam.Add(Cpt.NameResource.m_DG, Cpt.NameResource.m_DG, vbNullString, Nothing) '底高
        colGirderNeededParam.Add(Cpt.NameResource.m_DBGD, Cpt.NameResource.m_DBGD, vbNullString, Nothing)  '底板高度
        colGirderNeededParam.Add(Cpt.NameResource.m_DGCD, Cpt.NameResource.m_DGCD, vbNullString, Nothing)
        colGirderNeededParam.Add(Cpt.NameResource.m_FZB_DBWZ, Cpt.NameResource.m_FZB_DBWZ, vbNullString, Nothing) '底部避坑
        Dim colFloorNeedParam As New Collection '板
        colFloorNeedParam.Add(Cpt.NameResource.m_HB, Cpt.NameResource.m_HB, vbNullString, Nothing)
        colFloorNeedParam.Add(Cpt.NameResource.m_Ply, Cpt.NameResource.m_Ply, vbNullString, Nothing)
        colFloorNeedParam.Add(Cpt.NameResource.m_BLGD2, Cpt.NameResource.m_BLGD2, vbNullString, Nothing)
        colFloorNeedParam.Add(Cpt.NameResource.m_BLGD1, Cpt.NameResource.m_BLGD1, vbNullString, Nothing)
        ' col3DParam is handed on empty.
        Dim col3DParam As New Collection '材料尺寸

        ' Len starts at zero, gains length times thickness per edge and loses each deducted strip.
        ' boardSideDedArea is reset here, so a caller's earlier value never survives a completed
        ' call.
        Dim Len As Double = 0
        boardSideDedArea = 0 '扣减面积
        Dim firstGirderSideDedArea As Double = 0 '第一：梁
        Dim thirdFloorSideDedArea As Double = 0
        Dim fourthPoleSideDedArea As Double = 0 '柱子
        Dim sixthTwallSideDedArea As Double = 0 '墙体
        Dim fifthHjdSideDedArea As Double = 0 '回填
        Dim thirdBoardSideArea As Double = 0 '需要单独单位换算的面积
        Dim judge As New Judgement
        ' Despite their names, these collections hold the Element objects themselves, not ids.
        ' They become the filtered input to GetBoardLevelLineGraphy.
        Dim colCrossGirderId As New Collection
        Dim colCrossFloorId As New Collection
        Dim colCrossPoleId As New Collection
        Dim colCrossTwallId As New Collection
        Dim colCrossHjdId As New Collection
        Dim colCrossSlabEdgeId As New Collection

        ' Girder heights come from GetQFAbsoluteUDHeight when GetGirderXS is 1 within 0.0001.
        ' Otherwise they are rebuilt around the midpoint of the girder's bounding box.
        If Not colCrossGirder Is Nothing Then
            If colCrossGirder.Count > 0 Then
                For Each elemGirder As Element In colCrossGirder
                    Dim upGirder As Integer = 0
                    Dim downGirder As Integer = 0
                    Dim ffAreaGirderobj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemGirder)
                    If Not ffAreaGirderobj Is Nothing Then
                        If System.Math.Abs(GriderClass.GetGirderXS(ffAreaGirderobj, elemGirder) - 1) < 0.0001 Then
                            ' The lower value is received in the first out argument and the upper
                            ' in the second.
                            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elemGirder, downGirder, upGirder)
                        Else
                            ' The bounding box is taken in the girder's owner view and converted
                            ' from feet to millimetres by 304.8. The band is centred on the box
                            ' midpoint with height qf_ctgd, then shifted so its top equals the
                            ' board top. Box 2500..3100 gives midpoint 2800, and with qf_ctgd 400
                            ' that is 3000/2600; a board top of 3000 leaves Cha at 0. A midpoint
                            ' of 2900 gives 3100/2700 and Cha -100, landing again on 3000/2600.
                            Dim Bdinggui As BoundingBoxXYZ = elemGirder.BoundingBox(m_doc.GetElement(elemGirder.OwnerViewId))
                            Dim up3D As Double = Bdinggui.Max.Z * 304.8
                            Dim down3D As Double = Bdinggui.Min.Z * 304.8
                            Dim chadiaogaodu As Double = (up3D + down3D) / 2
                            Dim qf_ctgd As Integer = 0
                            MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, qf_ctgd, 0, m_app)
                            upGirder = chadiaogaodu + qf_ctgd / 2
                            downGirder = chadiaogaodu - qf_ctgd / 2
                            Dim Cha As Double = up - upGirder
                            upGirder = upGirder + Cha
                            downGirder = downGirder + Cha
                        End If
                        Dim height As Integer = 0
                        ' A girder whose height range misses the board jumps to line_1, the end of
                        ' the loop body, and so moves on to the next girder.
                        If BaseGraphy.IsCross(CInt(up), CInt(down), upGirder, downGirder, height) = False Then GoTo line_1
                        ' Only girders passing IsSlantedBoardSubstractGirder go any further; no
                        ' other girder ever reaches colCrossGirderId.
                        If IsSlantedBoardSubstractGirder(board, xs, elemGirder) = True Then
                            '长度就不扣减了，只计算侧面积
                            Dim downzcGirder As Integer = 0
                            Dim upzcGirder As Integer = 0
                            MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, upzcGirder, downzcGirder, m_app)
                            ' The girder's line graphic is turned into an area using half of the
                            ' third value returned by GetGriderHeight. The girder is kept only if
                            ' that area overlaps the board outline.
                            Dim zcAreaobj As GraphicsBlock = GetAreaObj(ffAreaGirderobj, downzcGirder / 2)
                            If Not zcAreaobj Is Nothing Then
                                '斜槎 - 总开关
                                If OverlayClass.IsOverGraphy(areaobj, zcAreaobj) = True Then
                                    colCrossGirderId.Add(elemGirder) '支持后续扩大
                                End If
                            End If
                        End If
                    End If
line_1:
                Next
            End If
        End If
        ' A floor that is a FamilyInstance keeps factor 1, while any other floor takes its factor
        ' from GetBoardXS. When this board's xs differs from 1 but the floor's factor is 1, the
        ' floor is skipped. When xs is 1 and the floor's factor differs from 1, it still proceeds.
        If Not colCrossFloor Is Nothing Then
            If colCrossFloor.Count > 0 Then
                Dim hbxs As Double
                For Each elemFloor As Element In colCrossFloor
                    hbxs = 1
                    If Not TypeOf elemFloor Is FamilyInstance Then
                        hbxs = GetBoardXS(m_doc, m_app, elemFloor, False)
                    End If
                    If Abs(xs - 1) > 0.0001 AndAlso Abs(hbxs - 1) < 0.0001 Then
                        '板厚单位不一样时，不计算
                    Else
                        Dim up1 As Integer = 0
                        Dim down1 As Integer = 0
                        If Abs(hbxs - 1) < 0.0001 Then
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elemFloor, up1, down1)
                        Else
                            ' With a factor other than 1, the floor's range comes from its
                            ' bounding box. At zero thickness the box extents are used as they
                            ' are. Otherwise a band of plyhLJB is centred on the box, so
                            ' 2800..3200 with 120 gives 3060/2940.
                            Dim plyhLJB As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elemFloor)
                            Dim BdingLJ As BoundingBoxXYZ = elemFloor.BoundingBox(m_doc.GetElement(elemFloor.OwnerViewId))
                            Dim upLJB3D As Double = BdingLJ.Max.Z * 304.8
                            Dim downLJB3D As Double = BdingLJ.Min.Z * 304.8
                            If plyhLJB = 0 Then
                                up1 = upLJB3D
                                down1 = downLJB3D
                            Else
                                up1 = (upLJB3D + downLJB3D + plyhLJB) / 2
                                down1 = (upLJB3D + downLJB3D - plyhLJB) / 2
                            End If
                        End If
                        Dim height As Integer = 0
                        ' IsCross takes integers, so each Double height is rounded by CInt before
                        ' the comparison.
                        If BaseGraphy.IsCross(CInt(up), CInt(down), CInt(up1), CInt(down1), height) = False Then Continue For
                        '底面积
                        Dim bottomareaobj As GraphicsBlock = GetBoardBottomAreaObj(elemFloor)
                        If bottomareaobj Is Nothing Then Continue For
                        If OverlayClass.IsOverGraphy(areaobj, bottomareaobj) Then
                            colCrossFloorId.Add(elemFloor)
                        End If
                    End If
                Next
            End If
        End If
        ' Poles, walls, backfill and slab edges pass the same two tests: their height ranges must
        ' cross the board's, and their plan graphics must overlap areaobj. A missing graphic skips
        ' the element.
        If Not colCrossPole Is Nothing Then
            If colCrossPole.Count > 0 Then
                For Each elemPole As Element In colCrossPole
                    Dim up2 As Double = 0
                    Dim down2 As Double = 0
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elemPole, up2, down2)
                    Dim height As Integer = 0
                    If BaseGraphy.IsCross(CInt(up), CInt(down), CInt(up2), CInt(down2), height) = False Then Continue For
                    '已完成面积
                    Dim flFinishAreaPoleobj As GraphicsBlock = Nothing
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elemPole, flFinishAreaPoleobj)
                    If flFinishAreaPoleobj Is Nothing Then Continue For
                    If OverlayClass.IsOverGraphy(areaobj, flFinishAreaPoleobj) Then
                        colCrossPoleId.Add(elemPole)
                    End If
                Next
            End If
        End If
        If Not colCrossTwall Is Nothing Then
            If colCrossTwall.Count > 0 Then
                For Each elemTwall As Element In colCrossTwall
                    Dim up3 As Double = 0
                    Dim down3 As Double = 0
                    ' Wall heights are read through the wall's own Document rather than through
                    ' m_doc.
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(elemTwall.Document, elemTwall, up3, down3)
                    Dim height As Integer = 0
                    If BaseGraphy.IsCross(CInt(up), CInt(down), CInt(up3), CInt(down3), height) = False Then Continue For
                    '位置线面积
                    Dim tWallAreaobj As GraphicsBlock = GetWallGraphy(elemTwall)
                    If tWallAreaobj Is Nothing Then Continue For
                    If OverlayClass.IsOverGraphy(areaobj, tWallAreaobj) Then
                        colCrossTwallId.Add(elemTwall)
                    End If
                Next
            End If
        End If
        If Not colCrossHjd Is Nothing Then
            If colCrossHjd.Count > 0 Then
                For Each elemHjd As Element In colCrossHjd
                    Dim up4 As Double = 0
                    Dim down4 As Double = 0
                    ' A FilledRegion takes the board's own heights, so its height check always
                    ' passes. Any other backfill element counts only when its m_SM1 value is
                    ' the integer id of this board. A non-numeric value is skipped.
                    If TypeOf elemHjd Is FilledRegion Then
                        up4 = up
                        down4 = down
                    Else
                        Dim value As String = RevitLib.RevitDBOClass.GetProperValue(elemHjd, m_doc, Cpt.NameResource.m_SM1)
                        If value Is Nothing OrElse value.Length = 0 OrElse Not IsNumeric(value) OrElse Not CInt(value) = board.Id.IntegerValue Then
                            Continue For
                        Else
                            MemoryProperDataClass.GetComponentElevation(m_doc, elemHjd, up4, down4)
                        End If
                    End If
                    Dim height As Integer = 0
                    If BaseGraphy.IsCross(CInt(up), CInt(down), CInt(up4), CInt(down4), height) = False Then Continue For
                    '已完成面积
                    Dim hjdAreaobj As GraphicsBlock = Nothing
                    GetHjdAreaGraphy(m_doc, m_app, elemHjd, hjdAreaobj)
                    If hjdAreaobj Is Nothing Then Continue For
                    If OverlayClass.IsOverGraphy(areaobj, hjdAreaobj) Then
                        colCrossHjdId.Add(elemHjd)
                    End If
                Next
            End If
        End If
        ' Slab edges use LJYClass for both their heights and their plan graphic. Kept slab edges
        ' can add to thirdBoardSideArea further down.
        If Not colCrossSlabEdge Is Nothing Then
            If colCrossSlabEdge.Count <> 0 Then
                For Each elemslabedge As Element In colCrossSlabEdge
                    Dim up5, down5 As Double
                    LJYClass.GetLJYAbsoluteUDHeight(m_doc, elemslabedge, up5, down5)
                    Dim height As Integer = 0
                    If BaseGraphy.IsCross(CInt(up), CInt(down), CInt(up5), CInt(down5), height) = False Then Continue For
                    Dim ljyareaobj As GraphicsBlock = Nothing
                    LJYClass.GetLJYAreaGraphy(m_doc, elemslabedge, ljyareaobj)
                    If ljyareaobj Is Nothing Then Continue For
                    If OverlayClass.IsOverGraphy(areaobj, ljyareaobj) Then
                        colCrossSlabEdgeId.Add(elemslabedge) '支持后续扩大
                    End If
                Next
            End If
        End If
        ' For each edge of the bottom outline, the gross strip is added first. Pieces of the kept
        ' components lying along that edge then come back from GetBoardLevelLineGraphy and are
        ' grouped by OrderLineGraphysByElevation.
        For Each lineobj As GraphicsBlock In col
            If lineobj Is Nothing Then Continue For
            Len = Len + lineobj.CalcLen() * plyh
            Dim colNeedObj As Collection = GetBoardLevelLineGraphy(board, lineobj, Nothing, colCrossGirderId, xs, colCrossFloorId,
                                                                   colCrossPoleId, colCrossTwallId, colCrossHjdId, colCrossSlabEdgeId,
                                                                   Nothing, Nothing, colCrossYZZ)
            If colNeedObj Is Nothing OrElse colNeedObj.Count = 0 Then Continue For
            Dim colgd As Collection = OrderLineGraphysByElevation(colNeedObj)
            If colgd Is Nothing Then Continue For
            For Each colgraphobj As Collection In colgd
                If colgraphobj.Count = 0 Then Continue For
                Dim col3More As New Collection
                ' Each piece is flattened into four consecutive slots: line graphic, top, bottom
                ' and element id. col3, returned by GetOrderObjParamWithoutRepeat, keeps that
                ' layout, which is why the loop below steps by 4 and reads slots i to i+3.
                For Each Item As LevelLineGraphy In colgraphobj
                    col3More.Add(Item.lineGraphy, vbNullString, Nothing, Nothing)
                    col3More.Add(Item.upheight, vbNullString, Nothing, Nothing)
                    col3More.Add(Item.downheight, vbNullString, Nothing, Nothing)
                    col3More.Add(Item.elem.Id.IntegerValue, vbNullString, Nothing, Nothing)
                Next
                Dim col3 As Collection = Nothing '含有材料编号
                GetOrderObjParamWithoutRepeat(lineobj, colGirderNeededParam, colFloorNeedParam, col3DParam, col3More, col3)
                If Not col3 Is Nothing Then
                    If col3.Count > 0 Then
                        Dim num As Integer = col3.Count
                        For i As Integer = 1 To num Step 4
                            ' A zero id in slot i+3 marks a piece with no element, and that piece
                            ' is passed over.
                            If Not col3(i + 3) = 0 Then  '判读ao.colgraphyData是否是三维的位置线条，后面不要加值了
                                If Not col3(i) Is Nothing Then
                                    Dim elem As Element = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(col3.Item(i + 3))))
                                    Dim classname As String = MemoryProperDataClass.GetComponentClassName(elem, m_doc, Cpt.NameResource.m_TK)
                                    Dim beixi As Integer = 0
                                    ' IsCross reports through beixi the height used with the
                                    ' piece. Every strip below is the piece's length times beixi.
                                    Dim isside As Boolean = BaseGraphy.IsCross(CInt(up), CInt(down), CInt(col3.Item(i + 1)), CInt(col3.Item(i + 2)), beixi)
                                    If isside = True Then
                                        ' An element with no class name is deducted only if it is
                                        ' a SlabEdge, and its strip is then also recorded in
                                        ' thirdBoardSideArea. Any other unnamed element is skipped
                                        ' by the Continue For of the inner loop.
                                        If classname = "" Then
                                            If TypeOf elem Is SlabEdge Then
                                                thirdBoardSideArea = thirdBoardSideArea + CType(col3(i), GraphicsBlock).CalcLen() * beixi
                                            Else
                                                Continue For
                                            End If
                                        End If
                                        ' Every deducted strip lowers Len whatever its kind. The
                                        ' ElseIf chain only decides which tally also records it,
                                        ' so a class matching none of them is deducted from Len
                                        ' without appearing in the formula.
                                        Len = Len - CType(col3(i), GraphicsBlock).CalcLen() * beixi
                                        If judge.IsPole(classname) Then
                                            fourthPoleSideDedArea = fourthPoleSideDedArea + CType(col3(i), GraphicsBlock).CalcLen() * beixi
                                        ElseIf judge.IsMainGirder(classname) Then
                                            firstGirderSideDedArea = firstGirderSideDedArea + CType(col3(i), GraphicsBlock).CalcLen() * beixi
                                        ElseIf judge.IsTWall(classname) Then
                                            sixthTwallSideDedArea = sixthTwallSideDedArea + CType(col3(i), GraphicsBlock).CalcLen() * beixi
                                        ElseIf classname = Cpt.NameResource.m_LQ Then
                                            thirdFloorSideDedArea = thirdFloorSideDedArea + CType(col3(i), GraphicsBlock).CalcLen() * beixi
                                        ElseIf judge.IsHJD(classname) Then
                                            fifthHjdSideDedArea = fifthHjdSideDedArea + CType(col3(i), GraphicsBlock).CalcLen() * beixi
                                        End If
                                        ' Each id is recorded once, keyed by its string form. The
                                        ' Contains check avoids the error Collection.Add raises on
                                        ' a duplicate key, so the caller's collection can keep
                                        ' growing across edges and calls.
                                        If Not col3DCheckId.Contains(col3.Item(i + 3).ToString) Then
                                            col3DCheckId.Add(col3.Item(i + 3), col3.Item(i + 3).ToString, Nothing, Nothing) '添加记录
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        Next
        ' Deductions from overlapping pieces can add up to more than the gross strips, so Len is
        ' floored at 0 rather than returned negative.
        If Len < 0 Then Len = 0
        ' Each tally is divided by 1000 twice, turning square millimetres into square metres, and
        ' passed through CTDbl. They are joined as "(pole)-(backfill+wall+girder+floor+slab
        ' edge)".
        boardSideDedArea = "(" & CTDbl(fourthPoleSideDedArea / 1000 / 1000) & ")" + "-(" & CTDbl(fifthHjdSideDedArea / 1000 / 1000) + "+" & CTDbl(sixthTwallSideDedArea / 1000 / 1000) + "+" &
            CTDbl(firstGirderSideDedArea / 1000 / 1000) + "+" & CTDbl(thirdFloorSideDedArea / 1000 / 1000) + "+" & CTDbl(thirdBoardSideArea / 1000 / 1000) & ")"
        ' The returned Len is not divided like the tallies.
        Return Len '应该计算的
    End Function

End Class
