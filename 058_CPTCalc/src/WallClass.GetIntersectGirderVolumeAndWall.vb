' Measures how much of the current wall's solid is taken up by sloped girders, RFQ girders, sloped
' boards and other members, and sorts neighbouring walls, girders, boards and other elements into
' paired groups. GetTQIntersectVolume first runs the current solid past poles, T walls, plain
' girders and boards. It then hands the same solid by reference to the girder volume helpers. Each
' helper swaps the solid for its difference after every overlap it measures, so later members are
' only measured against what is left. The classification subs read the current element, document,
' plan graphic and height fields, and only append to collections the caller supplies.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports CadLib
Imports DevExpress.Utils.Drawing
Imports Func
Imports ComponentLib
Imports GraphicsMathLib
Imports ElevationLib
Imports Autodesk.Revit
Imports RevitLib
Imports System.Windows.Media.Media3D
Imports BaseControlLib
Imports LockClass
Imports ProjectXmlAndImge

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
#Region "与梁相交部分"
    ''' <summary>
    ''' Fills the caller's volume outputs for one wall. Overlap volumes come out in cubic
    ''' millimetres, and any member whose solid math throws is reported under calcItem through
    ''' AddErrorInfo.
    ''' </summary>
    Public Sub GetTQIntersectVolume(curSolid As Solid, isDedParallel1 As Boolean, isDedParallel2 As Boolean, isDedUnparallel As Boolean, colInterPole As Collection, colInterRFQPole As List(Of PoleInfo), colInterTWall As Collection, colInterGirder As Collection,
                                    colInterRFQGirder As List(Of GirderInfo), ByRef outRFQGirderVol As Double, colInterBoard As Collection, colInterSlopeGirder As Collection, colInterSlopeBoard As Collection, colInterLJY As Collection, ByRef outGirderVol As Double, ByRef outBoardVol As Double,
                                    ByRef outLJYVol As Double, ByRef col3DCheckId As Collection, calcItem As String)
        ' With no sloped girders, no sloped boards and no RFQ girders there is nothing to measure,
        ' so every ByRef output keeps whatever value the caller passed in.
        If (colInterSlopeGirder Is Nothing OrElse colInterSlopeGirder.Count = 0) AndAlso (colInterSlopeBoard Is Nothing OrElse colInterSlopeBoard.Count = 0) AndAlso (colInterRFQGirder Is Nothing OrElse colInterRFQGirder.Count = 0) Then
            Return
        End If
        ' unionSolid is the working solid that the later ByRef calls narrow down step by step, so
        ' the order of the calls below decides which member a shared overlap is charged to.
        Dim unionSolid = curSolid
        Dim colErrorElem As New Collection
        ' These five results are discarded and get Nothing for the error and check collections, so
        ' failures among poles, T walls, plain girders and plain boards are never reported.
        GetIntersectVolume(colInterPole, unionSolid, Nothing, Nothing, False)
        GetIntersectVolume(colInterRFQPole, unionSolid, Nothing, Nothing, False)
        GetIntersectVolume(colInterTWall, unionSolid, Nothing, Nothing, False)
        GetIntersectVolume(colInterGirder, unionSolid, Nothing, Nothing, False)
        GetIntersectVolume(colInterBoard, unionSolid, Nothing, Nothing, False)
        ' Sloped girders are measured before RFQ girders, boards and LJY. A region shared with a
        ' later member is therefore counted once, as girder volume.
        outGirderVol = GetIntersectGirderVolume(colInterSlopeGirder, isDedParallel1, isDedParallel2, isDedUnparallel, unionSolid, colErrorElem, col3DCheckId)
        ' Unlike the other outputs, this one adds to the caller's value, so repeated calls with
        ' the same variable accumulate RFQ girder volume.
        outRFQGirderVol += GetIntersectRFQGirderVolume1(colInterRFQGirder, isDedParallel1, isDedParallel2, isDedUnparallel, unionSolid, colErrorElem, col3DCheckId)

        ' Boards and then LJY are measured last, against the solid after every girder overlap has
        ' been removed.
        outBoardVol = GetIntersectVolume(colInterSlopeBoard, unionSolid, colErrorElem, col3DCheckId, False)
        outLJYVol = GetIntersectVolume(colInterLJY, unionSolid, colErrorElem, col3DCheckId, False)
        ' Every member that failed in any of the measured steps above was gathered in colErrorElem
        ' and is logged once here.
        AddErrorInfo(curEle, colErrorElem, calcItem)
    End Sub
    ''' <summary>
    ''' Sums the overlap of non-rectangular RFQ girders with diffSolid in cubic millimetres and
    ''' leaves diffSolid as the remainder. Returns 0 and leaves diffSolid unchanged on an empty list
    ''' or a missing solid.
    ''' </summary>
    Public Function GetIntersectRFQGirderVolume1(colInterElem As List(Of GirderInfo), isDedParallel1 As Boolean, isDedParallel2 As Boolean, isDedUnparallel As Boolean, ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return 0
        End If
        Dim result As Double = 0
        '墙中心线

        Dim wallLine = BaseGraphy.GetWallMidlineObj(curEle)
        '构件法向偏移绝对值
        Dim wallPly = MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)

        For Each fitting As GirderInfo In colInterElem
            ' Rectangular RFQ girders never add volume here. GetIntersectRFQGirderVolume2 is the
            ' same loop without this skip.
            If fitting.IsRect Then
                Continue For
            End If
            '线没有隐藏  只有多段线有隐藏属性 其他的都安照相交来计算
            If TypeOf (fitting.lineObj) Is PolyLineBlock Then
                ' Only polyline girders are filtered, and the filter is decided by direction. A
                ' non-polyline line object always goes on to the intersection.
                Dim isParallel = LayerObjectClass.IsParallelObj(wallLine, fitting.lineObj)
                If isParallel Then
                    ' For a parallel girder, isDedParallel1 takes it unconditionally. Otherwise
                    ' isDedParallel2 takes it only when IsAnGirder is false for the wall midline,
                    ' wall thickness and girder width, and with neither flag it is skipped.
                    If Not isDedParallel1 Then
                        If isDedParallel2 Then
                            If Not BaseGraphy.IsAnGirder(wallLine, wallPly, fitting.lineObj, fitting.width) Then
                            Else
                                Continue For
                            End If
                        Else
                            Continue For
                        End If
                    End If
                Else
                    ' A girder that is not parallel to the wall midline counts only when
                    ' isDedUnparallel is set.
                    If Not isDedUnparallel Then
                        Continue For
                    End If
                End If
            End If
            Try
                '附墙柱和碰撞墙体的交集体积 直接调用的是afc中的方法
                Dim compSolid = fitting.solid
                ' No overlap gives Nothing, and the girder is skipped without being recorded in
                ' col3DCheckId.
                Dim interSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, compSolid)
                If interSolid Is Nothing Then
                    Continue For
                End If
                ' The difference is taken before the volume is added. If it throws, this girder
                ' adds nothing and diffSolid keeps its previous shape.
                Dim diffSolidTemp = Intersect.GetDifferenceSolidNotTry(diffSolid, compSolid)
                ' Revit solids are measured in feet, so the volume is multiplied by 304.8 cubed.
                ' For example, 0.5 cubic feet becomes 0.5 × 28,316,846.592 ≈ 14,158,423 mm³.
                result += interSolid.Volume * 304.8 * 304.8 * 304.8
                '差集体积，用于剩余部分的计算，使用Try方法，用于避免错误
                diffSolid = diffSolidTemp
                ' The string form of the id is the key, so a girder that overlaps in several calls
                ' is listed only once.
                If Not col3DCheckId.Contains(fitting.id.ToString) Then
                    col3DCheckId.Add(fitting.id, fitting.id.ToString)
                End If
            Catch ex As Exception
                ' Failures are added to the error list only when neither single-component nor
                ' some-component calculation is running. isError is raised in every case.
                If Not IsSingleComponentCalc AndAlso Not IsSomeComponentCalc Then
                    If colErrorCpt IsNot Nothing AndAlso Not colErrorCpt.Contains(CStr(fitting.id)) Then
                        colErrorCpt.Add(fitting.id, CStr(fitting.id))
                    End If
                End If
                isError = True
            End Try
        Next
        Return result
    End Function

    ''' <summary>
    ''' Same filter, solid arithmetic and unit conversion as GetIntersectRFQGirderVolume1, except
    ''' that rectangular RFQ girders are measured too.
    ''' </summary>
    Public Function GetIntersectRFQGirderVolume2(colInterElem As List(Of GirderInfo), isDedParallel1 As Boolean, isDedParallel2 As Boolean, isDedUnparallel As Boolean, ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return 0
        End If
        Dim result As Double = 0
        '墙中心线
        Dim wallLine = BaseGraphy.GetWallMidlineObj(curEle)
        '构件法向偏移绝对值
        Dim wallPly = MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)

        For Each fitting As GirderInfo In colInterElem
            '线没有隐藏  只有多段线有隐藏属性 其他的都安照相交来计算
            If TypeOf (fitting.lineObj) Is PolyLineBlock Then
                Dim isParallel = LayerObjectClass.IsParallelObj(wallLine, fitting.lineObj)
                If isParallel Then
                    If Not isDedParallel1 Then
                        If isDedParallel2 Then
                            If Not BaseGraphy.IsAnGirder(wallLine, wallPly, fitting.lineObj, fitting.width) Then
                            Else
                                Continue For
                            End If
                        Else
                            Continue For
                        End If
                    End If
                Else
                    If Not isDedUnparallel Then
                        Continue For
                    End If
                End If
            End If
            Try
                '附墙柱和碰撞墙体的交集体积 直接调用的是afc中的方法
                Dim compSolid = fitting.solid
                Dim interSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, compSolid)
                If interSolid Is Nothing Then
                    Continue For
                End If
                Dim diffSolidTemp = Intersect.GetDifferenceSolidNotTry(diffSolid, compSolid)
                result += interSolid.Volume * 304.8 * 304.8 * 304.8
                '差集体积，用于剩余部分的计算，使用Try方法，用于避免错误
                diffSolid = diffSolidTemp
                If Not col3DCheckId.Contains(fitting.id.ToString) Then
                    col3DCheckId.Add(fitting.id, fitting.id.ToString)
                End If
            Catch ex As Exception
                If Not IsSingleComponentCalc AndAlso Not IsSomeComponentCalc Then
                    If colErrorCpt IsNot Nothing AndAlso Not colErrorCpt.Contains(CStr(fitting.id)) Then
                        colErrorCpt.Add(fitting.id, CStr(fitting.id))
                    End If
                End If
                isError = True
            End Try
        Next
        Return result
    End Function

    ''' <summary>
    ''' Same as the RFQ version but for Revit elements. The line object, width and solid are read
    ''' from the element itself rather than from a prepared GirderInfo.
    ''' </summary>
    Public Function GetIntersectGirderVolume(colInterElem As Collection, isDedParallel1 As Boolean, isDedParallel2 As Boolean, isDedUnparallel As Boolean, ByRef diffSolid As Solid, ByRef colErrorCpt As Collection, ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
            Return 0
        End If
        Dim result As Double = 0
        '墙中心线
        Dim wallLine = BaseGraphy.GetWallMidlineObj(curEle)
        '构件法向偏移绝对值
        Dim wallPly = MemoryProperDataClass.GetWallPlyByType(m_doc, CType(curEle, Wall))
        For Each fitting As Element In colInterElem
            '线没有隐藏  只有多段线有隐藏属性 其他的都安照相交来计算
            Dim lineObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, fitting)
            Dim girderUpHeight = 0
            Dim girderDownHeight = 0
            MemoryProperDataClass.GetGriderHeight(m_doc, fitting, girderDownHeight, girderUpHeight, m_app)
            If TypeOf (lineObj) Is PolyLineBlock Then
                Dim isParallel = LayerObjectClass.IsParallelObj(wallLine, lineObj)
                If isParallel Then
                    If Not isDedParallel1 Then
                        If isDedParallel2 Then
                            Dim width = 0.0
                            ' The width passed to IsAnGirder is read here through the fourth
                            ' argument of GetGriderHeight, and only for parallel polyline girders
                            ' under isDedParallel2.
                            MemoryProperDataClass.GetGriderHeight(m_doc, fitting, 0, width, Nothing)
                            If Not BaseGraphy.IsAnGirder(wallLine, wallPly, lineObj, width) Then
                            Else
                                Continue For
                            End If
                        Else
                            Continue For
                        End If
                    End If
                Else
                    If Not isDedUnparallel Then
                        Continue For
                    End If
                End If
            End If
            Try
                '附墙柱和碰撞墙体的交集体积 直接调用的是afc中的方法
                Dim compSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(fitting, False, ViewDetailLevel.Fine))
                Dim interSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, compSolid)
                If interSolid Is Nothing Then
                    Continue For
                End If
                Dim diffSolidTemp = Intersect.GetDifferenceSolidNotTry(diffSolid, compSolid)
                result += interSolid.Volume * 304.8 * 304.8 * 304.8
                '差集体积，用于剩余部分的计算，使用Try方法，用于避免错误
                diffSolid = diffSolidTemp
                ' The key here is the integer element id as text, while the RFQ versions key on
                ' GirderInfo.id.
                If Not col3DCheckId.Contains(fitting.Id.IntegerValue) Then
                    col3DCheckId.Add(fitting.Id.IntegerValue, fitting.Id.IntegerValue.ToString)
                End If
            Catch ex As Exception
                ' Unlike the RFQ versions, every failure is logged through CalcLogClass whatever
                ' the calculation mode.
                CalcLogClass.CptSubErrorlog(fitting, colErrorCpt)
                isError = True
            End Try
        Next
        Return result
    End Function
#End Region
#Region "与板和排水板的相交部分"
    ''' <summary>
    ''' Splits girders, boards and other elements into group 1 and group 2. Nothing is cleared
    ''' first, so the caller must pass initialised collections, and items are appended after any
    ''' already present.
    ''' </summary>
    Private Sub GetIntersectGirderBoard(colGirder As Collection, colBoard As Collection, colCT As Collection, ByRef colCrossGirder1 As Collection, ByRef colCrossGirder2 As Collection, ByRef colCrossBoard1 As Collection, ByRef colCrossBoard2 As Collection, ByRef colCrossCT1 As Collection, ByRef colCrossCT2 As Collection)
        For Each tempGirder As Element In colGirder
            Dim tempLine = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tempGirder)
            Dim girderXs = GriderClass.GetGirderXS(tempLine, tempGirder)
            ' A coefficient counts as 1 within 0.0001. For example, 0.99995 goes to group 1, while
            ' 0.9998 or 0.5 goes to group 2.
            If Math.Abs(girderXs - 1) < 0.0001 Then
                colCrossGirder1.Add(tempGirder)
            Else
                colCrossGirder2.Add(tempGirder)
            End If
        Next
        For Each board1 In colBoard
            Dim board As Element = CType(board1, Element)
            Dim isLongSide = False
            Dim girderXs = BoardClass.GetBoardXS(m_doc, m_app, board, isLongSide)
            ' A board goes to group 1 only when its coefficient is 1 and GetBoardXS reports that
            ' it is not on a long side.
            If Math.Abs(girderXs - 1) < 0.0001 AndAlso isLongSide = False Then
                colCrossBoard1.Add(board)
            Else
                colCrossBoard2.Add(board)
            End If
        Next
        For Each localCT As Element In colCT
            Dim isRound = False
            If TypeOf (localCT) Is FamilyInstance Then
                ' Only family instances that IsRectGirder accepts as rectangular and not round
                ' join group 1. Round ones and anything that is not a family instance go to group
                ' 2.
                If UnregularGirder.IsRectGirder(m_doc, localCT, False, isRound, Nothing, Nothing) AndAlso isRound = False Then
                    colCrossCT1.Add(localCT)
                Else
                    colCrossCT2.Add(localCT)
                End If
            Else
                colCrossCT2.Add(localCT)
            End If
        Next
    End Sub
#End Region
#Region "与墙体相交部分"
    ''' <summary>
    ''' Sorts walls that overlap the current wall in height and in plan. Those where isCut ends up
    ''' true go to colCrossWall1 and the rest to colCrossWall2, and walls failing any earlier check
    ''' are left out of both.
    ''' </summary>
    Private Sub GetIntersectWall1(colWall As Collection, ByRef colCrossWall1 As Collection, ByRef colCrossWall2 As Collection)
        Dim upheight = Me.upheight
        Dim downHeight = Me.downHeight
        Dim begPt As New PointDouble
        Dim endPt As New PointDouble
        ' The end points of the current wall's plan graphic are compared with the other wall's
        ' model line below to detect a shared end.
        CurGraphy.GetBegEndPoint(begPt, endPt)
        Dim wallPly = MemoryProperDataClass.GetWallPlyByType(m_doc, CType(curEle, Wall))
        Dim lineObj = BaseGraphy.GetWallGraphy(curEle)
        Dim wallHeight = GetWallHeight(m_doc, curEle)
        Dim colType = New Judgement
        For Each tempWall As Element In colWall
            '没有主要是防止出现横剖墙
            If TypeOf (tempWall) Is Autodesk.Revit.DB.Wall Then
                '墙体的顶标高 底标高
                Dim curUpHeight = 0
                Dim curDownHeight = 0
                ' Absolute top and bottom levels of the other wall are read here. IsCross uses
                ' them to test vertical overlap, with the overlap height returned in height.
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, tempWall, curUpHeight, curDownHeight)
                Dim TempWallPly = MemoryProperDataClass.GetWallPlyByType(m_doc, tempWall)
                Dim height As Integer = 0
                ' Walls with no vertical overlap with the current wall's upheight and downHeight
                ' fields are dropped without being added to either collection.
                If BaseGraphy.IsCross(upheight, downHeight, curUpHeight, curDownHeight, height) Then
                    '另外一个墙体的高度
                    Dim wallHeight1 = GetWallHeight(m_doc, tempWall)
                    Dim lineGra1 = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tempWall)
                    If lineGra1 IsNot Nothing Then
                        Dim begPt1, endPt1 As New PointDouble
                        lineGra1.GetBegEndPoint(begPt1, endPt1)
                        '通过模型线来计算相交面积
                        Dim graphy As CadLib.GraphicsBlock = Nothing
                        Dim colElements1 As Collection
                        colElements1 = New Collection
                        colElements1.Add(curEle)
                        Dim tempWallLine = BaseGraphy.GetWallMidlineObj(tempWall)
                        ' The other wall's midline is extended toward the current wall before its
                        ' band is built, so a wall stopping short of the current one can still
                        ' overlap it.
                        tempWallLine = GetExtendWallLocation(tempWallLine, tempWall, CType(curEle, Wall))
                        If tempWallLine IsNot Nothing Then
                            Dim TempWallPly1 = MemoryProperDataClass.GetWallPlyByType(m_doc, tempWall)
                            ' The band is the extended midline offset by half the other wall's
                            ' thickness on each side, which approximates its footprint.
                            graphy = BaseGraphy.GetAreaObj(tempWallLine, TempWallPly1 / 2)
                            If graphy IsNot Nothing Then
                                Dim graphyArr As CadLib.GraphicsBlock() = Nothing
                                ' Overlays the current wall's graphic with that band. If graphyArr
                                ' stays Nothing there is no plan overlap and the wall is skipped.
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, graphy, graphyArr)
                                If graphyArr IsNot Nothing Then
                                    Dim isSCCom = False
                                    ' isSCCom is true when any end of the current wall coincides
                                    ' with any end of the other wall's model line, that is, the
                                    ' two walls share a corner.
                                    If GraphicsMathLib.ComponentMath.IsSamePoint(begPt, begPt1) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(begPt, endPt1) OrElse
                                        GraphicsMathLib.ComponentMath.IsSamePoint(endPt, begPt1) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(endPt, endPt1) Then
                                        isSCCom = True
                                    End If
                                    '另一个墙体厚
                                    Dim isBiggerwall = IsBigger(curEle, tempWall, False)
                                    Dim isParWallOnMainWall = False
                                    'lineGra1 另一个墙体模型线
                                    '是否与另一个墙体模型线重合或者覆盖
                                    Dim isOverMainWall = False
                                    ' An end of the other wall lying on the current wall's path
                                    ' sets both flags. An end that is only visible on it sets just
                                    ' isParWallOnMainWall.
                                    If OverlayClass.IsOnObjPath(lineObj, begPt1) OrElse OverlayClass.IsOnObjPath(lineObj, endPt1) Then
                                        isOverMainWall = True
                                        isParWallOnMainWall = True

                                        'begPt1或者endPt1 在分析墙体的可视区域上
                                    ElseIf LayerObjectClass.IsVisible(lineObj, begPt1) OrElse LayerObjectClass.IsVisible(lineObj, endPt1) Then
                                        isParWallOnMainWall = True
                                    End If
                                    ' These flags mirror the two above, testing the current wall's
                                    ' ends against the other wall's band instead.
                                    Dim isMainWallOnPar = False
                                    Dim isMainWallOnPar1 = False
                                    'graphy 为主体墙绕另一个墙中心线扩大墙厚一半生成的体块
                                    '是否与graphy 重合或者覆盖
                                    If OverlayClass.IsOnObjPath(graphy, begPt) OrElse OverlayClass.IsOnObjPath(graphy, endPt) Then
                                        isMainWallOnPar1 = True
                                        isMainWallOnPar = True
                                        'begPt或者endPt 在另一个墙模型线的可视区域上
                                    ElseIf LayerObjectClass.IsVisible(graphy, begPt) OrElse LayerObjectClass.IsVisible(graphy, endPt) Then
                                        isMainWallOnPar = True
                                    End If
                                    Dim isSameWallTp = colType.IsSameTypeWall(m_doc, tempWall, curEle)
                                    Dim cutInterd As Double = 0
                                    If height < wallHeight OrElse isOverMainWall = False AndAlso isMainWallOnPar <> True Then
                                        For Each tempArea As CadLib.GraphicsBlock In graphyArr
                                            cutInterd += tempArea.CalcArea
                                        Next
                                    End If

                                    Dim isCut = False
                                    ' For a shared corner between walls of the same type, the
                                    ' current wall cuts only when it is strictly taller. Walls of
                                    ' different types always cut.
                                    If isSCCom Then
                                        If isSameWallTp Then
                                            If wallHeight > wallHeight1 Then
                                                isCut = True
                                            End If
                                        Else
                                            isCut = True
                                        End If
                                    Else
                                        ' Parallel walls of the same type compare thickness first,
                                        ' then height, then element id. For example, 200 against
                                        ' 240 cuts, and equal thickness and height cut only when
                                        ' the current wall has the smaller id.
                                        If LayerObjectClass.IsParallelObj(CurGraphy, lineGra1) Then
                                            If isSameWallTp Then
                                                If wallPly < TempWallPly Then
                                                    isCut = True
                                                Else
                                                    ' Thickness and height count as equal within
                                                    ' 0.00001.
                                                    If Math.Abs(wallPly - TempWallPly) < 0.00001 Then
                                                        If wallHeight < wallHeight1 Then
                                                            isCut = True
                                                        Else
                                                            If Math.Abs(wallHeight - wallHeight1) < 0.00001 AndAlso curEle.Id.IntegerValue < tempWall.Id.IntegerValue Then
                                                                isCut = True
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                isCut = True
                                            End If

                                        Else
                                            ' Non-parallel walls with neither end landing on the
                                            ' other follow the parallel order, except that the
                                            ' final tie goes to isBiggerwall instead of the id.
                                            If isMainWallOnPar = False AndAlso isParWallOnMainWall = False Then
                                                If isSameWallTp Then
                                                    If wallPly < TempWallPly Then
                                                        isCut = True
                                                    Else
                                                        If Math.Abs(wallPly - TempWallPly) < 0.00001 Then
                                                            If wallHeight < wallHeight1 Then
                                                                isCut = True
                                                            Else
                                                                If Math.Abs(wallHeight - wallHeight1) < 0.00001 Then
                                                                    If isBiggerwall Then
                                                                        isCut = True
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    isCut = True
                                                End If
                                            ElseIf isMainWallOnPar = True AndAlso isParWallOnMainWall = False Then
                                                ' Only the current wall's end touches the other
                                                ' wall, so a same-type current wall cuts when it is
                                                ' no taller, including equal height.
                                                If isSameWallTp Then
                                                    If wallHeight <= wallHeight1 Then
                                                        isCut = True
                                                    End If
                                                Else
                                                    isCut = True
                                                End If
                                            ElseIf isParWallOnMainWall = True AndAlso isMainWallOnPar = False Then
                                                ' Only the other wall's end touches the current
                                                ' wall. Here a same-type current wall must be
                                                ' strictly lower to cut.
                                                If isSameWallTp Then
                                                    If wallHeight < wallHeight1 Then
                                                        isCut = True
                                                    End If
                                                Else
                                                    isCut = True
                                                End If
                                            ElseIf isOverMainWall = False AndAlso isMainWallOnPar = True Then
                                                ' Past the three branches above, both end flags are
                                                ' true. This branch is the case where the other
                                                ' wall's end is only visible on the current wall
                                                ' rather than on its path, and equal height still
                                                ' cuts.
                                                If isSameWallTp Then
                                                    If wallHeight <= wallHeight1 Then
                                                        isCut = True
                                                    End If
                                                Else
                                                    isCut = True
                                                End If
                                            ElseIf isMainWallOnPar Then
                                                ' The remaining case has both end flags true and the
                                                ' other wall's end on the current wall's path. It
                                                ' uses the full thickness, height and isBiggerwall
                                                ' order.
                                                If isParWallOnMainWall Then
                                                    If isSameWallTp Then
                                                        If wallPly < TempWallPly Then
                                                            isCut = True
                                                        Else
                                                            If Math.Abs(wallPly - TempWallPly) < 0.00001 Then
                                                                If wallHeight < wallHeight1 Then
                                                                    isCut = True
                                                                Else
                                                                    If Math.Abs(wallHeight - wallHeight1) < 0.00001 Then
                                                                        If isBiggerwall Then
                                                                            isCut = True
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    Else
                                                        isCut = True
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If

                                    ' Each wall that passed every check lands in exactly one of
                                    ' the two collections.
                                    If isCut Then
                                        colCrossWall1.Add(tempWall)
                                    Else
                                        colCrossWall2.Add(tempWall)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Collects into colCrossWall the T walls that overlap elem in height and do not share an end
    ''' with elem's midline.
    ''' </summary>
    Private Sub GetIntersectTWall1(elem As Element, colWall As Collection, ByRef colCrossWall As Collection)
        Dim downHeight = 0.0
        Dim upheight = 0.0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, downHeight, upheight)
        Dim midLine = BaseGraphy.GetWallMidlineObj(elem)
        Dim begPt, endPt As New PointDouble
        ' The begin and end points arrive swapped, but this has no effect because all four end
        ' pairings are compared below.
        midLine.GetBegEndPoint(endPt, begPt)
        Dim wallGraph = BaseGraphy.GetWallGraphy(elem)

        Dim tempTypeName = MemoryProperDataClass.GetComponentClassName(elem, m_doc, ComponentTypeClass.WallTWall)
        For Each tempTWall As Element In colWall
            Dim curDownHeight = 0.0
            Dim curUpHeight = 0.0
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, tempTWall, curDownHeight, curUpHeight)
            Dim height = 0.0
            ' T walls without vertical overlap are never added.
            If BaseGraphy.IsCross(upheight, downHeight, curDownHeight, curUpHeight, height) Then
                Dim midLine1 = BaseGraphy.GetWallMidlineObj(tempTWall)
                ' A T wall with no midline cannot be end-tested, so it is added as crossing as
                ' soon as the heights overlap.
                If midLine1 Is Nothing Then
                    colCrossWall.Add(tempTWall)
                    Continue For
                End If
                Dim tempBegPt, tempEndPt As New PointDouble
                midLine1.GetBegEndPoint(tempBegPt, tempEndPt)
                Dim wallGraph1 = BaseGraphy.GetWallGraphy(tempTWall)
                If wallGraph1 IsNot Nothing Then
                    ' A T wall with a plan graphic is added only when none of its midline ends
                    ' coincides with either end of elem's midline. One with no graphic is left
                    ' out.
                    If IsSamePoint(endPt, tempBegPt) = False AndAlso IsSamePoint(endPt, tempEndPt) = False AndAlso IsSamePoint(begPt, tempBegPt) = False AndAlso IsSamePoint(begPt, tempEndPt) = False Then
                        colCrossWall.Add(tempTWall)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sorts walls by component type and element id. Every element lands in exactly one of the two
    ''' collections.
    ''' </summary>
    Private Sub GetIntersectWall2(colWall As Collection, ByRef colCrossWall1 As Collection, ByRef colCrossWall2 As Collection)
        For Each localWall As Object In colWall
            Dim componentType As String = String.Empty
            componentType = RevitDBOClass.GetProperValue(CType(localWall, Element), m_doc, BuiltInParameter.COMPONENT_TYPE)
            ' Rect-type walls and elements that are not Wall objects are split by id. Every other
            ' wall always goes to colCrossWall1.
            If componentType = ComponentTypeClass.WallRect OrElse TypeOf localWall IsNot Wall Then
                '只有主要是防止出现横剖墙
                If localWall.Id.IntegerValue < curEle.Id.IntegerValue Then
                    ' An id lower than the current wall's goes to group 2, and an equal or higher
                    ' id to group 1. For example, with the current id at 500, id 420 goes to group
                    ' 2 and 610 to group 1, which gives a fixed order between two such elements.
                    colCrossWall2.Add(localWall)

                Else
                    colCrossWall1.Add(localWall)
                End If
            Else
                colCrossWall1.Add(localWall)
            End If
        Next

    End Sub
#End Region

End Class
