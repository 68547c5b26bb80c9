' Measures the framing members that cross the current wall, for the quantities of the wall's inner
' face. Both methods walk the crossing elements and skip any without a curve location, any wall,
' and any that IsCross rejects against the wall's height band. For each remaining member they take
' a length from where its section overlaps a wall side face, a width from its faces clipped by the
' wall outline, and a height, then file the result under one of four family class names.
' CalcSubLTJ appends to parallel ByRef arrays and CalcSubLTJ1 adds QFGParam records to lists, and
' each then hands the member to an overload of SubQFGirderVolumn1. Both read shared class state:
' curEle and CurGraphy for the wall, upheight and downHeight for its band, m_doc and m_app, and
' CGCondition when Isultral is set.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports CADLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.RelationshipOperation
Imports GraphicsMathLib.SimilarFigureCharacter
Imports System.Math
Imports System.Runtime
Imports System.Windows

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
#Region "内墙面龙骨工程量"
    ''' <summary>
    ''' Fills the ql, fl, gl and ct arrays with a length, width and height, one slot per counted
    ''' member, then lets SubQFGirderVolumn1 work with the CrossVol arrays. Each Len/Width/Height
    ''' trio must arrive either all Nothing or all of equal length. Only the Len array is tested for
    ''' Nothing, and each array takes its new slot index from its own length.
    ''' </summary>
    Private Sub CalcSubLTJ(ByVal colCrossQFG As Collection, ByVal colCrossMCD As Collection, ByVal colCrossGirder As Collection, ByRef qlLen() As Integer, ByRef qlWidth() As Integer,
                         ByRef qlHeight() As Integer, ByRef qlCrossVol() As Double, ByRef flLen() As Integer, ByRef flWidth() As Integer, ByRef flHeight() As Integer,
                         ByRef flCrossVol() As Double, ByRef glLen() As Integer, ByRef glWidth() As Integer, ByRef glHeight() As Integer, ByRef glCrossVol() As Double,
                         ByRef ctLen() As Integer, ByRef ctWidth() As Integer, ByRef ctHeight() As Integer, ByRef ctCrossVol() As Double, ByRef griderCrossVol() As Double,
                         ByVal colPoleWallOverObj As Collection, Optional Isultral As Boolean = False)
        ' With no crossing elements the method returns before touching any ByRef array, so callers
        ' get back exactly what they passed.
        If colCrossQFG Is Nothing OrElse colCrossQFG.Count = 0 Then
            Exit Sub
        End If
        Dim wallgraphy As CADLib.GraphicsBlock = GetWallGraphy(curEle)
        Dim wallUpHeight As Double = upheight
        Dim wallDownHeight As Double = downHeight
        Dim ply = GetWallPlyByType(m_doc, curEle)
        Dim js As New Judgement
        '将过梁与龙骨相交的过梁，求他们相交的平面积，用于追加到过梁的每个面的面积中
        For Each subEle As Element In colCrossQFG
            '跳过和轴网不平行的构件
            '跳过外墙柱子
            If subEle.Location Is Nothing OrElse Not TypeOf subEle.Location Is LocationCurve OrElse TypeOf subEle Is Wall Then
                ' Elements without a curve location have no axis to measure, and walls are not
                ' counted here, so both are passed over.
                Continue For
            End If
            Dim subBot As Integer = 0 '构件底标高
            Dim subUp As Integer = 0 '构件顶标高
            Dim eleHeight As Integer = 0
            ' The first output of GetQFAbsoluteUDHeight lands in subBot and the second in subUp.
            ' IsCross then gets the second output as its third argument and the first as its
            ' fourth, the same positions CalcSubLTJ1 uses even though its variable names are
            ' swapped.
            GetQFAbsoluteUDHeight(m_doc, m_app, subEle, subBot, subUp)
            ' With Isultral the wall's lower bound is raised by CGCondition before the test, so a
            ' member is skipped when IsCross finds no overlap with the narrowed band.
            If Isultral Then
                If Not IsCross(wallUpHeight, wallDownHeight + CGCondition, subUp, subBot, eleHeight) Then
                    Continue For
                End If
            Else
                If Not IsCross(wallUpHeight, wallDownHeight, subUp, subBot, eleHeight) Then
                    Continue For
                End If
            End If
            ' The element's axis drives the parallel test that decides which of its faces are
            ' clipped for the width.
            Dim eleCurve As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, subEle)
            Dim eleFace As GraphicsBlock = Nothing
            GetComponentAreaGraphy(m_doc, m_app, subEle, eleFace)
            Dim gg As Double = 0
            Dim gwFlag As Boolean = True
            '龙骨的宽度尺寸
            GetGriderHeight(m_doc, subEle, 0, gg, m_app)
            Dim bot As Integer = 0
            Dim up As Integer = 0
            '过最龙骨高度龙骨面
            GetGriderHeight(m_doc, subEle, up, bot, m_app)
            '过最龙骨宽度的面根据上面面的前后偏移得到
            Dim girderFrontAreaOBj As GraphicsBlock = ConstructGirderAreaObj(subEle)
            ' The class name picks the output group; a name other than the four compared below is
            ' skipped before any array grows.
            Dim cdName As String = GetComponentClassName(subEle, m_doc, "只基本族")
            '当前的龙骨截面和当前构建的起始面的交线
            Dim gg1 As Double = 0
            Dim cs() As GraphicsBlock = Nothing
            Dim cc = GetWallSideObj(curEle, False)
            Dim faceA As GraphicsBlock = Nothing
            Dim faceB As GraphicsBlock = Nothing
            ' GetWallSideObj returns a 1-based Collection, and its faces are used only when
            ' exactly two come back; otherwise faceA and faceB stay Nothing.
            If Not cc Is Nothing AndAlso cc.Count = 2 Then
                faceA = cc(1)
            End If
            If Not cc Is Nothing AndAlso cc.Count = 2 Then
                faceB = cc(2)
            End If
            '龙骨截面求出即可先求的是线段，因为墙面的面在上面的不好求，但是竖向的面在墙的端面

            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, faceA, girderFrontAreaOBj, cs)
            If cs Is Nothing Then
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, faceB, girderFrontAreaOBj, cs)
            End If
            Dim wallOverGirderLine As GraphicsBlock = Nothing
            If Not cs Is Nothing Then
                ' Only the first overlap piece is measured, so gg1 is the length of cs(0).
                wallOverGirderLine = cs(0)

                gg1 = wallOverGirderLine.CalcLen
                '遍历下柱子将和柱子相交的段去掉
                If Not colPoleWallOverObj Is Nothing Then
                    For Each poleovlobj As CptLib.OverObjClass In colPoleWallOverObj
                        ' When any column overlap fully contains the line, gg1 is zeroed and the
                        ' member is skipped at the gg1 check.
                        If Not poleovlobj.obj Is Nothing AndAlso IsFullContain(poleovlobj.obj, wallOverGirderLine) Then
                            gg1 = 0
                            Exit For
                        End If
                    Next
                End If
            End If
            '不平行的墙的边与墙上的面相交形成的线段 用于龙骨与墙面搭接的时候使用
            Dim wallNotParallelObj = GetNotParallelEdges(subEle, False)
            Dim wallOverGirderFace As GraphicsBlock = Nothing '端面
            '墙上的面 连接竖向龙骨用的
            Dim wallovergriderface2 As GraphicsBlock = Nothing

            Dim wallFrontBackObj = GetWallSideObj(subEle, False)

            ' A member parallel to the wall has its non-parallel end edges clipped against the
            ' wall outline; a crossing member has its front and back faces clipped. In either case
            ' the second face is the fallback.
            If IsParallelObj(eleCurve, CurGraphy) Then
                If Not wallNotParallelObj Is Nothing AndAlso wallNotParallelObj.Count = 2 Then
                    wallOverGirderFace = wallNotParallelObj(1)
                End If
                If Not wallNotParallelObj Is Nothing AndAlso wallNotParallelObj.Count = 2 Then
                    wallovergriderface2 = wallNotParallelObj(2)
                End If
            Else
                If Not wallFrontBackObj Is Nothing AndAlso wallFrontBackObj.Count = 2 Then
                    wallOverGirderFace = wallFrontBackObj(1)
                End If
                If Not wallFrontBackObj Is Nothing AndAlso wallFrontBackObj.Count = 2 Then
                    wallovergriderface2 = wallFrontBackObj(2)
                End If
            End If
            Dim cc1() As GraphicsBlock = Nothing
            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallOverGirderFace, wallgraphy, cc1)
            If cc1 Is Nothing Then
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallovergriderface2, wallgraphy, cc1)
            End If

            ' This skip comes after the width overlay, so members with no length, or ones hidden
            ' by a column, still pay for that work but add nothing.
            If gg1 <= 0 Then
                Continue For
            End If
            Dim colOverObj As Collection = Nothing
            ' GirderLineGefth is subtracted from gg1 below, and colOverObj, which starts as
            ' Nothing, is passed on to SubQFGirderVolumn1.
            Dim GirderLineGefth As Double = GetPoleWallLengthByEntity(subEle, wallOverGirderLine, colPoleWallOverObj, colOverObj)

            ' A slanted member takes its height from the up value that GetGriderHeight returned
            ' above, not from the eleHeight left after IsCross.
            If js.IsSlantCurve(subEle) Then
                eleHeight = up
            End If

            Dim grideWpth As Double = 0
            If Not cc1 Is Nothing Then
                grideWpth = cc1(0).CalcLen
            End If
            ' Each group grows its three arrays together: Nothing becomes one slot through ReDim
            ' (0); otherwise ReDim Preserve to the old length adds one. For example, length 2
            ' gives bounds 0 to 2, and the new value goes in slot 2.
            If cdName = "轻钢龙骨" Then
                If qlLen Is Nothing Then
                    ReDim qlLen(0)
                    ReDim qlWidth(0)
                    ReDim qlHeight(0)
                Else
                    ReDim Preserve qlLen(qlLen.Length)
                    ReDim Preserve qlWidth(qlWidth.Length)
                    ReDim Preserve qlHeight(qlHeight.Length)
                End If
                Dim qfgg As New QFGGirderClass
                Dim len = qfgg.GetGLDoorWindow(subEle, wallOverGirderLine, colCrossMCD, New Collection, False)
                ' The "轻钢龙骨" and "方钢龙骨" groups also subtract the door and window length from
                ' GetGLDoorWindow. With gg1 3000, GirderLineGefth 400 and len 900, the stored
                ' length is 1700. The Double result is converted to Integer on assignment with
                ' half-to-even rounding, so 1234.5 is stored as 1234.
                qlLen(qlLen.Length - 1) = gg1 - GirderLineGefth - len
                qlWidth(qlWidth.Length - 1) = grideWpth
                qlHeight(qlHeight.Length - 1) = eleHeight
            ElseIf cdName = "方钢龙骨" Then
                If flLen Is Nothing Then
                    ReDim flLen(0)
                    ReDim flWidth(0)
                    ReDim flHeight(0)
                Else
                    ReDim Preserve flLen(flLen.Length)
                    ReDim Preserve flWidth(flWidth.Length)
                    ReDim Preserve flHeight(flHeight.Length)
                End If
                Dim qfgg As New QFGGirderClass
                Dim len = qfgg.GetGLDoorWindow(subEle, wallOverGirderLine, colCrossMCD, New Collection, False)
                flLen(flLen.Length - 1) = gg1 - GirderLineGefth - len
                flWidth(flWidth.Length - 1) = grideWpth
                flHeight(flHeight.Length - 1) = eleHeight
            ElseIf cdName = "工钢龙骨" Then
                If glLen Is Nothing Then
                    ReDim glLen(0)
                    ReDim glWidth(0)
                    ReDim glHeight(0)
                Else
                    ReDim Preserve glLen(glLen.Length)
                    ReDim Preserve glWidth(glWidth.Length)
                    ReDim Preserve glHeight(glHeight.Length)
                End If
                ' The "工钢龙骨" and "槽钢龙骨" groups subtract only the column length, with no door or
                ' window deduction.
                glLen(glLen.Length - 1) = gg1 - GirderLineGefth
                glWidth(glWidth.Length - 1) = grideWpth
                glHeight(glHeight.Length - 1) = eleHeight
            ElseIf cdName = "槽钢龙骨" Then
                If ctLen Is Nothing Then
                    ReDim ctLen(0)
                    ReDim ctWidth(0)
                    ReDim ctHeight(0)
                Else
                    ReDim Preserve ctLen(ctLen.Length)
                    ReDim Preserve ctWidth(ctWidth.Length)
                    ReDim Preserve ctHeight(ctHeight.Length)
                End If
                ctLen(ctLen.Length - 1) = gg1 - GirderLineGefth
                ctWidth(ctWidth.Length - 1) = grideWpth
                ctHeight(ctHeight.Length - 1) = eleHeight
            Else
                ' An unmatched class leaves every array unchanged and skips the volume step.
                Continue For
            End If

            Dim GirderFaceObj As GraphicsBlock = ConstructGirderAreaObj(subEle)

            ' The section is rebuilt and passed with all five volume arrays, colOverObj and
            ' gwFlag, which stays True on this path.
            SubQFGirderVolumn1(colCrossQFG, colCrossGirder, subEle, wallgraphy, GirderFaceObj,
                               qlCrossVol, flCrossVol, glCrossVol, ctCrossVol, griderCrossVol, colOverObj, gwFlag)

        Next

    End Sub
    ''' <summary>
    ''' Runs in two passes. The first gathers into colCrossWall each column overlap whose bounding
    ''' rectangle meets any crossing element's section. The second measures each qualifying member
    ''' and adds a QFGParam to the list for its class. Along the way it narrows isqgfRect and
    ''' records each counted element's Id in col3DCheckId.
    ''' </summary>
    Private Sub CalcSubLTJ1(ByVal isContainVerticalGirder As Boolean, ByVal wallply As Double, ByVal colCrossQFG As Collection, ByVal colCrossMCD As Collection, ByVal colCrossGirder As Collection, ByVal colGZZMYCParam As Collection,
                         ByVal qlParams As List(Of QFGParam), ByVal flParams As List(Of QFGParam),
                            ByVal glParams As List(Of QFGParam), ByVal ctParams As List(Of QFGParam),
                         ByRef colPoleWallOverObj As Collection, ByRef isqgfRect As Boolean, ByRef col3DCheckId As Collection, Optional Isultral As Boolean = False)
        If colCrossQFG Is Nothing OrElse colCrossQFG.Count = 0 Then
            Exit Sub
        End If
        ' The wall outline here is built from CurGraphy and wallply. The wall's own side faces and
        ' non-parallel edges are kept as fallback faces for the width.
        Dim wallgraphy As CADLib.GraphicsBlock = GetWallGraphy(curEle, CurGraphy, wallply)
        Dim wallOverObj As Collection = GetWallSideObj(curEle, False)
        Dim DiBanObj As Collection = GetNotParallelEdges(curEle, False)
        Dim wallUpHeight As Double = upheight
        Dim wallDownHeight As Double = downHeight
        Dim pt1 As PointDouble
        Dim pt2 As PointDouble
        Dim pnta As PointDouble
        Dim pntb As PointDouble
        ' pt1 and pt2 start as the wall line's endpoints and are overwritten only by overlap
        ' pieces below. When a member finds no overlap, they keep whatever an earlier member left.
        CurGraphy.GetBegEndPoint(pt1, pt2)

        Dim js As New Judgement
        ' Keys are the 1-based positions of columns in colPoleWallOverObj, so a column met by
        ' several elements is stored once.
        Dim storCrossMcdIntId As Dictionary(Of Double, CptLib.OverObjClass) = New Dictionary(Of Double, CptLib.OverObjClass)
        Dim colCrossWall As Collection = New Collection
        '将过梁与龙骨相交的过梁，求他们相交的平面积，用于追加到过梁的每个面的面积中
        For Each subEle As Element In colCrossQFG
            '得到构件与轴网相交的梁截面
            Dim subBounding As GraphicsBlock = ConstructGirderAreaObj(subEle)
            ' The section falls back in order: first the default girder area, then one built from
            ' the element's curve, then the board's bottom area. If all three fail, the element
            ' adds no columns.
            If subBounding Is Nothing Then
                Dim eleCurve1 As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, subEle)
                subBounding = ConstructGirderAreaObj(subEle, eleCurve1, True)
                '如果梁没有底部截面则用上部截面来求面积
                If subBounding Is Nothing Then
                    subBounding = GetBoardBottomAreaObj(subEle)
                End If


            End If
            If subBounding IsNot Nothing AndAlso colPoleWallOverObj IsNot Nothing AndAlso colPoleWallOverObj.Count > 0 Then

                Dim count As Double = 0 '用一个自增量来表示搭接柱子的唯一标识

                For Each colPoleEle As CptLib.OverObjClass In colPoleWallOverObj
                    count += 1 '自增
                    '判断 搭接柱子的边界绘图框 是否与 柱子绘图框相交
                    If IsMbrOver(subBounding.DblMbr, colPoleEle.obj.DblMbr) Then
                        If Not storCrossMcdIntId.ContainsKey(count) Then
                            storCrossMcdIntId.Add(count, colPoleEle)
                        End If

                    End If

                Next
            End If
        Next

        ' colCrossWall gets one entry per stored key, two in the example above.
        For Each kv As KeyValuePair(Of Double, CptLib.OverObjClass) In storCrossMcdIntId
            colCrossWall.Add(kv.Value)
        Next

        For Each subEle As Element In colCrossQFG
            ' Once isqgfRect turns False it is never rechecked. It stays True only if the caller
            ' passed True and every element, including ones skipped below, passes IsRectGirder.
            If isqgfRect Then
                isqgfRect = UnregularGirder.IsRectGirder(m_doc, subEle, False, False, Nothing, Nothing)
            End If
            '跳过和轴网不平行的构件
            If subEle.Location Is Nothing OrElse Not TypeOf subEle.Location Is LocationCurve OrElse TypeOf subEle Is Wall Then
                Continue For
            End If

            Dim eleCurve As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, subEle)
            ' Unless vertical members are wanted, only members parallel to the wall are measured.
            If Not isContainVerticalGirder AndAlso Not IsParallelObj(CurGraphy, eleCurve) Then
                Continue For
            End If
            Dim subBot As Integer = 0 '构件底标高
            Dim subUp As Integer = 0 '构件顶标高
            Dim eleHeight As Integer = 0
            GetQFAbsoluteUDHeight(m_doc, m_app, subEle, subUp, subBot)
            If Isultral Then
                If Not IsCross(wallUpHeight, wallDownHeight + CGCondition, subBot, subUp, eleHeight) Then
                    Continue For
                End If
            Else
                If Not IsCross(wallUpHeight, wallDownHeight, subBot, subUp, eleHeight) Then
                    Continue For
                End If
            End If

            Dim girderHeight As Double = 0
            Dim wallflag As Boolean = True
            Dim cs() As GraphicsBlock = Nothing
            Dim girderHLine As GraphicsBlock = Nothing
            girderHLine = ConstructGirderAreaObj(subEle)
            '龙骨的宽度尺寸
            GetGriderHeight(m_doc, subEle, 0, girderHeight, m_app)
            '过最龙骨高度龙骨面
            eleCurve.GetBegEndPoint(pnta, pntb)
            ' wallflag is fixed to False on this path and passed that way to SubQFGirderVolumn1.
            wallflag = False

            '获取搭接到龙骨上面的墙的线段
            Dim curWallSideObj = GetWallSideObj(curEle, False)
            Dim faceA As GraphicsBlock = Nothing
            Dim faceB As GraphicsBlock = Nothing
            Dim cc1() As GraphicsBlock = Nothing
            If Not curWallSideObj Is Nothing AndAlso curWallSideObj.Count = 2 Then
                faceA = curWallSideObj(1)
            End If
            If Not curWallSideObj Is Nothing AndAlso curWallSideObj.Count = 2 Then
                faceB = curWallSideObj(2)
            End If
            ' The inner call repeats the same overlay into cs for each piece. As a result, cs
            ' holds the overlap of the face with the section, and pt1 and pt2 end up as the last
            ' piece's endpoints. Face B is tried only when face A gives nothing.
            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, faceA, girderHLine, cc1)
            If Not cc1 Is Nothing Then
                For Each gg As GraphicsBlock In cc1
                    gg.GetBegEndPoint(pt1, pt2)
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, faceA, girderHLine, cs)
                Next
            Else
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, faceB, girderHLine, cc1)
                If Not cc1 Is Nothing Then
                    For Each gg As GraphicsBlock In cc1
                        gg.GetBegEndPoint(pt1, pt2)
                        GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, faceB, girderHLine, cs)
                    Next
                End If
            End If
            '不平行的墙的边与墙上的面相交形成的线段 用于龙骨与墙面搭接的时候使用
            Dim wallNotParallelObj = GetNotParallelEdges(subEle, False)
            Dim wallOverGirderFace As GraphicsBlock = Nothing '端面
            '墙上的面 连接竖向龙骨用的
            Dim wallovergriderface2 As GraphicsBlock = Nothing

            Dim wallFrontBackObj = GetWallSideObj(subEle, False)

            ' Face choice matches CalcSubLTJ: end edges for a parallel member, front and back
            ' faces otherwise, each clipped against the wall outline into cc2.
            If IsParallelObj(eleCurve, CurGraphy) Then
                If Not wallNotParallelObj Is Nothing AndAlso wallNotParallelObj.Count = 2 Then
                    wallOverGirderFace = wallNotParallelObj(1)
                End If
                If Not wallNotParallelObj Is Nothing AndAlso wallNotParallelObj.Count = 2 Then
                    wallovergriderface2 = wallNotParallelObj(2)
                End If
            Else
                If Not wallFrontBackObj Is Nothing AndAlso wallFrontBackObj.Count = 2 Then
                    wallOverGirderFace = wallFrontBackObj(1)
                End If
                If Not wallFrontBackObj Is Nothing AndAlso wallFrontBackObj.Count = 2 Then
                    wallovergriderface2 = wallFrontBackObj(2)
                End If
            End If

            Dim cc2() As GraphicsBlock = Nothing
            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallOverGirderFace, wallgraphy, cc2)
            If cc2 Is Nothing Then
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallovergriderface2, wallgraphy, cc2)
            End If
            ' If the member's faces miss the wall outline, the wall's own faces are clipped
            ' against the member's section instead. A parallel member uses the non-parallel edges
            ' and any other member uses the side faces.
            If cc2 Is Nothing Then
                If IsParallelObj(eleCurve, CurGraphy) Then
                    If Not DiBanObj Is Nothing AndAlso DiBanObj.Count = 2 Then
                        wallOverGirderFace = DiBanObj(1)
                    End If
                    If Not DiBanObj Is Nothing AndAlso DiBanObj.Count = 2 Then
                        wallovergriderface2 = DiBanObj(2)
                    End If
                Else
                    If Not wallOverObj Is Nothing AndAlso wallOverObj.Count = 2 Then
                        wallOverGirderFace = wallOverObj(1)
                    End If
                    If Not wallOverObj Is Nothing AndAlso wallOverObj.Count = 2 Then
                        wallovergriderface2 = wallOverObj(2)
                    End If
                End If
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallOverGirderFace, girderHLine, cc2)
                If cc2 Is Nothing Then
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallovergriderface2, girderHLine, cc2)
                End If


            End If

            '找到和龙骨截面与墙面相交的向端面
            '获取和墙相交的龙骨的端面
            Dim translatePt As PointDouble = GetTowLineIntersecPt(pt1, pt2, pnta, pntb)
            ' translatePt is where the line through pt1 and pt2 meets the member's axis, and
            ' lAngle is the axis direction used to build a cross line at that point.
            Dim lAngle As Double = GetLineAngle(pnta, pntb)

            ' The cross line runs CInt(girderHeight / 2) each way from translatePt at lAngle plus
            ' 90. A nominal 100 gives 50 each side, and 75 gives 37.5, which rounds half-to-even
            ' to 38.
            Dim deffFacePt1 = GetExtendPt(translatePt, lAngle + 90, -CInt(girderHeight / 2))
            Dim deffFacePt2 = GetExtendPt(translatePt, lAngle + 90, CInt(girderHeight / 2))
            Dim cc As GraphicsBlock = ConstructGraphy(deffFacePt1, deffFacePt2)

            Dim cc3() As GraphicsBlock = Nothing
            ' When the cross line meets the wall outline, girderHeight becomes the summed length
            ' of the pieces inside the wall.
            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, cc, wallgraphy, cc3)
            If cc3 IsNot Nothing Then
                girderHeight = 0
                For Each c As GraphicsBlock In cc3
                    girderHeight += c.CalcLen
                Next
            End If


            ' ggup, filled by the next GetGriderHeight call, is the height used for slanted
            ' members.
            Dim hh As Integer = 0
            Dim ggup As Integer = 0
            '获取梁高
            GetGriderHeight(m_doc, subEle, ggup, hh, m_app)
            Dim cdName As String = GetComponentClassName(subEle, m_doc, "只基本族")
            Dim len As Double = 0
            ' The length is the first overlap piece from cs. A member with no overlap has length 0
            ' and is skipped before anything is recorded.
            If Not cs Is Nothing Then
                len = cs(0).CalcLen
            End If
            Dim grideWpth As Double = 0
            ' The width is the first clipped piece from cc2, or 0 when neither the member's faces
            ' nor the wall's faces produced one.
            If Not cc2 Is Nothing Then
                grideWpth = cc2(0).CalcLen
            End If
            If len <= 0 Then
                Continue For
            End If
            If js.IsSlantCurve(subEle) Then
                eleHeight = ggup
            End If
            ' The same QFGParam instance goes into the class list and to SubQFGirderVolumn1.
            Dim qgf As New QFGParam
            qgf.Lenght = len
            qgf.Width = grideWpth
            qgf.Height = eleHeight
            If cdName = "轻钢龙骨" Then
                qlParams.Add(qgf)
            ElseIf cdName = "方钢龙骨" Then
                flParams.Add(qgf)
            ElseIf cdName = "工钢龙骨" Then
                glParams.Add(qgf)
            ElseIf cdName = "槽钢龙骨" Then
                ctParams.Add(qgf)
            Else
                Continue For
            End If

            ' The key is checked first because Collection.Add throws on a duplicate key. The Id is
            ' stored as the item, with its string form as the key.
            If Not col3DCheckId.Contains(subEle.Id.IntegerValue.ToString()) Then
                col3DCheckId.Add(subEle.Id.IntegerValue, subEle.Id.IntegerValue.ToString)

            End If
            '过最龙骨高度龙骨面

            Dim GirderFaceObj As GraphicsBlock = ConstructGirderAreaObj(subEle)

            ' Each counted member is passed with the wall thickness, the column overlaps gathered
            ' in the first pass, and its QFGParam.
            SubQFGirderVolumn1(wallply, colCrossQFG, colCrossMCD, colCrossGirder, colGZZMYCParam, subEle, wallgraphy, GirderFaceObj, qgf, colCrossWall, colPoleWallOverObj, wallflag)
        Next

    End Sub

#End Region
End Class
