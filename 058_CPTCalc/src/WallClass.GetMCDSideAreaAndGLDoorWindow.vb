' Computes area and length quantities that a given element (curGirder or glElem) gets from
' crossing elements hosted on walls or openings. GetMCDSideArea works in plan on the element's
' side lines that are not parallel to its mid line. It widens each crossing element's outline,
' overlaps it with the element's shape, and scales the average depth by the vertical overlap with
' the element's height range. GetGLDoorWindow is reached through CalcDoorLen with curEle. It
' matches each crossing element's level-line segments to a reference edge and sums the overlap
' lengths, reporting areas, overlap height and counted ids through ByRef parameters. Both methods
' filter crossing elements by the same component class names and use the fields m_doc, m_app and
' CadObj.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports CadLib.CADCommand
Imports CadLib.CADOperation
Imports CadLib.CADOperation.CADHatchCommand
Imports CadLib.Command
Imports CadLib.ConvertFromNative
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports GraphicsMathLib.LayerObjectClass
Imports ReportCommonLib.ReportService
Imports SqlDB
Imports SqlDB.DBOperate
Imports SqlDbOperating.SqlOperate

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "计算织物理长度"
    ''' <summary>
    ''' Returns 0 unless colCrossMCD has items and the element has at least two non-parallel side
    ''' lines. Each qualifying crossing element adds two terms: a plan term (average depth times
    ''' vertical overlap) and an elevation term (mid-line piece length times height overlap).
    ''' </summary>
    Private Function GetMCDSideArea(curGirder As Element, colCrossMCD As Collection, poleAreaGraphyParam As Collection) As Double
        Dim retArea As Double
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If
        ' The parallel side lines are read here too, so both sets come from the same geometry
        ' before the early exit.
        Dim girSideNotParallelMidLine() As GraphicsBlock = GetWallSideNotParallelMidLine(curGirder, False)
        Dim girSideParallelMidLine() As GraphicsBlock
        girSideParallelMidLine = GetWallSideParallelMidLine(curGirder, False)
        If girSideNotParallelMidLine Is Nothing OrElse girSideNotParallelMidLine.Length <= 1 Then  '为直墙
            Return 0
        End If
        Dim cMidObj As New Collection
        ' Side lines covered by any area in poleAreaGraphyParam are dropped; with no pole areas
        ' every non-parallel side is kept. cMidObj feeds the elevation pass further down.
        If Not poleAreaGraphyParam Is Nothing AndAlso poleAreaGraphyParam.Count <> 0 Then
            For Each gb As GraphicsBlock In girSideNotParallelMidLine
                Dim flagIsOver As Boolean = False
                For Each pObj As OverObjClass In poleAreaGraphyParam
                    If OverlayClass.IsOverGraphy(pObj.obj, gb) Then
                        flagIsOver = True
                        Exit For
                    End If
                Next
                If flagIsOver = False Then
                    cMidObj.Add(gb)
                End If
            Next
        Else
            For Each gb As GraphicsBlock In girSideNotParallelMidLine
                cMidObj.Add(gb)
            Next
        End If

        If cMidObj.Count = 0 Then
            Return 0
        End If
        Dim curtHeight As Double = 0
        Dim curbHeight As Double = 0
        ' The outputs come back bottom first, then top; these bound every height-overlap test for
        ' the element.
        GetQFAbsoluteUDHeight(m_doc, m_app, curGirder, curbHeight, curtHeight)

        ' Only elements whose class name is one of the four constants are measured, and only when
        ' they have a Host as a FamilyInstance or Opening; anything else adds nothing.
        For Each MCD As Element In colCrossMCD
            Dim name As String = GetComponentClassName(MCD, m_doc, gcPole)
            If name = gcKTerminal OrElse name = gcKTwine OrElse name = gcKFlag _
               OrElse name = gcKNewton1 Then
                Dim mcdParent As Element = Nothing
                If TypeOf MCD Is FamilyInstance Then
                    mcdParent = CType(MCD, FamilyInstance).Host
                ElseIf TypeOf MCD Is Opening Then
                    mcdParent = CType(MCD, Opening).Host
                End If
                If Not mcdParent Is Nothing Then
                    Dim plyWall As Integer = GetWallPlyByType(m_doc, mcdParent)

                    Dim mcdHeight As Double = 0
                    Dim mcdWidth As Double = 0
                    GetMCDRealUDHeight(m_doc, MCD, mcdHeight, mcdWidth)

                    Dim uptemp As Double = 0

                    ' Heights are rounded with CInt before the test, so fractional parts are lost.
                    ' The value left in uptemp is used below as the vertical overlap that scales
                    ' the plan term.
                    If IsCross(CInt(curtHeight), CInt(curbHeight), CInt(mcdHeight), CInt(mcdWidth), uptemp) Then
                        Dim mcdHoleGraphy As GraphicsBlock = Nothing '孔洞位置
                        If TypeOf (MCD) Is Opening Then
                            mcdHoleGraphy = ConstructHoleLocation(m_doc, MCD)
                        Else
                            mcdHoleGraphy = ConstructDoorWindowLocation(m_doc, MCD)
                        End If
                        If mcdHoleGraphy Is Nothing Then
                            ' An element whose outline cannot be built is skipped without touching
                            ' retArea.
                            Continue For
                        End If
                        Dim mcclen As Double = 0
                        ' mcclen always comes from the first non-parallel side, even when that
                        ' side was dropped from cMidObj because of a pole.
                        mcclen = girSideNotParallelMidLine(0).CalcLen
                        ' The outline is widened by half the host wall thickness; CInt rounds half
                        ' to even, so a thickness of 25 gives 12, not 13.
                        Dim mcdAreaGraphy As GraphicsBlock = GetAreaObj(mcdHoleGraphy, CInt(plyWall / 2))
                        If Not mcdAreaGraphy Is Nothing Then
                            ' CurGraphy is widened by half of mcclen. Its overlap with the widened
                            ' outline gives the pieces whose areas are summed into totalOHMArea.
                            Dim areaModelWall As GraphicsBlock = GetAreaObj(CurGraphy, CInt(mcclen / 2))
                            Dim overObjsModelHoleWall() As GraphicsBlock = Nothing '模型和洞口列表
                            Dim overObjsModelWall() As GraphicsBlock = Nothing '模型和墙列表
                            OverlayClass.GetOverGraphy(CadObj, areaModelWall, mcdAreaGraphy, overObjsModelHoleWall)
                            Dim totalOHMAreaLen As Double = 0 '总长度
                            Dim totalOHMArea As Double = 0  '总面积
                            If Not girSideParallelMidLine Is Nothing Then
                                ' Each parallel side is overlapped with the element area, falling
                                ' back to CurGraphy when the side gives none. The totalOHMAreaLen
                                ' = 0 guard keeps only the first non-empty set of lengths.
                                ' overObjsModelWall is not cleared between sides, so once it is
                                ' filled the fallback is no longer tried.
                                For Each gb As GraphicsBlock In girSideParallelMidLine
                                    OverlayClass.GetOverObj1Graphy(CadObj, gb, mcdAreaGraphy, overObjsModelWall) '模型内墙

                                    If overObjsModelWall Is Nothing Then
                                        OverlayClass.GetOverObj1Graphy(CadObj, CurGraphy, mcdAreaGraphy, overObjsModelWall) '模型内墙
                                    End If
                                    If Not overObjsModelWall Is Nothing AndAlso totalOHMAreaLen = 0 Then
                                        For Each ohb As GraphicsBlock In overObjsModelWall
                                            totalOHMAreaLen += ohb.CalcLen
                                        Next
                                    End If
                                Next
                            End If
                            If Not overObjsModelHoleWall Is Nothing Then
                                For Each gb As GraphicsBlock In overObjsModelHoleWall
                                    totalOHMArea += gb.CalcArea
                                Next
                            End If
                            ' totalOHMArea / totalOHMAreaLen is an average depth: 600 / 200 = 3,
                            ' and times uptemp 50 gives 150. When the overlap length matches the
                            ' outline length within 0.01, the term is doubled to 300.
                            If totalOHMAreaLen > 0 AndAlso totalOHMArea > 0 AndAlso uptemp > 0 Then
                                If Math.Abs(totalOHMAreaLen - mcdHoleGraphy.CalcLen) < 0.01 Then '洞口在一声部，是开启的情况(开启使用+2)
                                    retArea += totalOHMArea / totalOHMAreaLen * uptemp * 2
                                Else
                                    retArea += totalOHMArea / totalOHMAreaLen * uptemp
                                End If
                            End If

                            '柱开始
                            Dim overAreaColTemp As New Collection
                            ' Pole areas are copied into new OverObjClass items with priority 1,
                            ' so the caller's items are not the ones passed to the ordering.
                            If Not poleAreaGraphyParam Is Nothing AndAlso poleAreaGraphyParam.Count <> 0 Then
                                For Each oc As OverObjClass In poleAreaGraphyParam
                                    Dim ocNew As New OverObjClass
                                    ocNew.obj = oc.obj
                                    ocNew.upHeight = oc.upHeight
                                    ocNew.downHeight = oc.downHeight
                                    ocNew.id = oc.id
                                    ocNew.priority = 1
                                    overAreaColTemp.Add(ocNew)
                                Next
                            End If
                            ' Each kept side's overlap with the element area is added with
                            ' priority 2. It carries the element id and puts mcdHeight and
                            ' mcdWidth in the upper and lower slots, the same order they take in
                            ' the IsCross call above.
                            For Each gb As GraphicsBlock In cMidObj
                                Dim ohModel() As GraphicsBlock = Nothing
                                OverlayClass.GetOverObj1Graphy(CadObj, gb, mcdAreaGraphy, ohModel)
                                If Not ohModel Is Nothing Then
                                    For Each ohm As GraphicsBlock In ohModel
                                        Dim ocNew As New OverObjClass
                                        ocNew.obj = ohm
                                        ocNew.upHeight = CInt(mcdHeight)
                                        ocNew.downHeight = CInt(mcdWidth)
                                        ocNew.id = MCD.Id.IntegerValue
                                        ocNew.priority = 2
                                        overAreaColTemp.Add(ocNew)
                                    Next
                                End If
                            Next
                            '柱结束

                            Dim overAreaGraphysColTemp As Collection = OrderAreaGraphysByElevation1(overAreaColTemp)
                            ' The ordered groups are applied to every kept side;
                            ' GetOrderObjParamWithoutRepeat fills col1 with that side's pieces.
                            For Each gb In cMidObj
                                If Not overAreaGraphysColTemp Is Nothing Then
                                    For Each overAreaParam As Collection In overAreaGraphysColTemp
                                        If overAreaParam.Count = 0 Then Continue For
                                        Dim col1 As Collection = Nothing
                                        GetOrderObjParamWithoutRepeat(gb, overAreaParam, col1)
                                        If Not col1 Is Nothing AndAlso col1.Count > 0 Then
                                            For Each op As OverObjClass In col1
                                                ' The element is looked up again by id. Only the
                                                ' three names, not gcKNewton1, add piece length
                                                ' times the overlap between the item's heights and
                                                ' the element's: a length of 300 with an overlap of
                                                ' 40 adds 12000.
                                                If op.id <> 0 Then '柱上布设，不能找到布设在柱上的围网
                                                    Dim tempName = GetComponentClassName(m_doc.GetElement(New ElementId(op.id)), m_doc, gcPole)
                                                    Dim crossTemp As Integer = 0
                                                    If IsCross(CInt(curtHeight), CInt(curbHeight), op.upHeight, op.downHeight, crossTemp) Then
                                                        If tempName = gcKTerminal OrElse tempName = gcKTwine OrElse tempName = gcKFlag Then
                                                            retArea += op.obj.CalcLen * crossTemp
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next
        ' retArea stays 0 when no crossing element passes every test.
        Return retArea
    End Function

    '本函数目的是获取围网中和构件高度不相符合的洞口屏蔽网的长度

    Private Function CalcDoorLen(colCrossMCD As Collection, ByRef col3DCheckId As Collection _
                                 , ByRef wallWidth As Double, ByRef area As Double, ByRef toparea As Double, ByRef waiArea As Double, ByRef height As Double) As Double
        ' Passes curEle as the element, so the result depends on curEle being set; every ByRef
        ' output flows straight through.
        CalcDoorLen = GetGLDoorWindow(curEle, colCrossMCD, col3DCheckId, wallWidth, area, toparea, waiArea, height)
    End Function
    ''' <summary>
    ''' Returns the summed overlap length for matching crossing elements. area, toparea and waiArea
    ''' build on the caller's values, while wallWidth and crossHeight are overwritten. Each counted
    ''' id is recorded in col3DCheckId, which must not be Nothing.
    ''' </summary>
    Public Function GetGLDoorWindow(glElem As Element, crossMCD As Collection, ByRef col3DCheckId As Collection _
                            , ByRef wallWidth As Double, ByRef area As Double, ByRef toparea As Double, ByRef waiArea As Double, ByRef crossHeight As Double) As Double

        Dim retDoorLen As Double = 0
        '的本函数要实现的目的是查找与高度不符合的点的情况 
        '                                    |   |
        '                             ———|___|_
        '上面这种墙围网可以看做洞口屏蔽网，不用再往洞口屏蔽网里加围网了

        '                                     _|      |_
        '在原来的版本中暂时策策认可上面墙围网不用考虑了,但是存在下面的围网，也就是短边有平行墙的情况，
        '1、需要计算洞口的呢高度，
        '2、以短边为基准，把洞口和短边求交算出洞口在短边的相对位置，在加上短边长度的一半就是洞口中线位置
        '3、通过洞口中线位置和在平行的中线墙上找到洞口，可以算出洞口处的墙宽度，在加上短边长度的一半就是长边
        '4、用对象1和对象2求交算出平行长度
        '高度的算算法比如 12.80  12.3    13.3
        '1、 58高  110高   150高    2条短边就选择110的那到边    
        '2、 110高  150 高  58高    2条短边就选择150的那到边

        If crossMCD Is Nothing OrElse crossMCD.Count = 0 Then
            Return 0
        End If
        Dim retCaltemp As Double = 0
        '得到围网的宽度的那一边
        Dim glObjLine As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, glElem)
        Dim glObjLineBase As GraphicsBlock = glObjLine
        Dim sideColl As Collection = GetWallSideObj(glElem, False)
        Dim sideObj1 As GraphicsBlock = Nothing '短边1
        Dim sideObj2 As GraphicsBlock = Nothing '短边2
        ' The two short sides are set only when exactly two come back; otherwise both stay
        ' Nothing.
        If Not sideColl Is Nothing AndAlso sideColl.Count = 2 Then
            sideObj1 = sideColl.Item(1)
            sideObj2 = sideColl.Item(2)
        End If
        Dim glName As String = GetComponentClassName(glElem, m_doc, gcPole)
        Dim qfHeight As Double
        Dim qfbottom As Double
        ' Bottom first, then top: these absolute heights of glElem bound every overlap test below.
        GetQFAbsoluteUDHeight(m_doc, m_app, glElem, qfbottom, qfHeight)
        ' glObjArea is the element's area shape; its overlaps with the host's edges become
        ' sideInterObj2Area.
        Dim glObjArea As GraphicsBlock = ConstructGirderAreaObj(glElem)
        For Each ele As Element In crossMCD
            Dim mcName As String = GetComponentClassName(ele, m_doc, gcPole)
            If mcName = gcKTerminal OrElse mcName = gcKTwine OrElse mcName = gcKFlag _
               OrElse mcName = gcKNewton1 Then      '洞口
                Dim mcdParent As Wall = Nothing
                If TypeOf ele Is FamilyInstance Then
                    mcdParent = TryCast(CType(ele, FamilyInstance).Host, Wall)
                ElseIf TypeOf ele Is Opening Then
                    mcdParent = TryCast(CType(ele, Opening).Host, Wall)
                End If
                ' TypeOf on Nothing is False, so elements without a Wall host are skipped here,
                ' and mcdParent is never Nothing past this point.
                If Not TypeOf mcdParent Is Wall Then '只有附着在墙上的屏蔽网相交才可以计算
                    Continue For
                End If
                Dim mcdMidObj As GraphicsBlock = Nothing
                If Not mcdParent Is Nothing Then
                    mcdMidObj = GetWallMidlineObj(mcdParent)
                    ' wallWidth is overwritten for each element with the host wall thickness, so
                    ' the caller sees the value from the last matching element.
                    wallWidth = GetWallPlyByType(m_doc, mcdParent)
                End If
                Dim mcdAreaObj As GraphicsBlock = GetAreaObj(mcdMidObj, CInt(wallWidth / 2))
                Dim flg As Boolean = False '长边是否和洞口在一侧

                ' Reset because a previous element may have switched the reference to a short
                ' side.
                glObjLine = glObjLineBase
                ' If the main line misses the host's widened area, the first short side that hits
                ' it becomes the reference and flg is set; if none hits, the element is skipped.
                ' If the main line hits, flg is still set when a short side also hits, which later
                ' halves the area term.
                If Not OverlayClass.IsLineOverAreaGraphy(glObjLine, mcdAreaObj) Then
                    If OverlayClass.IsLineOverAreaGraphy(sideObj1, mcdAreaObj) Then
                        flg = True
                        glObjLine = sideObj1
                    ElseIf OverlayClass.IsLineOverAreaGraphy(sideObj2, mcdAreaObj) Then
                        flg = True
                        glObjLine = sideObj2
                    Else
                        Continue For
                    End If
                Else
                    If OverlayClass.IsLineOverAreaGraphy(sideObj1, mcdAreaObj) Then
                        flg = True
                    ElseIf OverlayClass.IsLineOverAreaGraphy(sideObj2, mcdAreaObj) Then
                        flg = True
                    End If
                End If
                ' index counts every segment of curMLC from 1, parallel or not.
                Dim curMLC As Collection = ConstructMLCLocation(m_doc, ele)
                Dim index As Double = 0
                For Each mlcLg As LevelLineGraphy In curMLC
                    index += 1
                    Dim uph = mlcLg.upheight
                    Dim bph = mlcLg.downheight

                    ' Only segments parallel to the reference line are measured; each is widened
                    ' by half the wall thickness.
                    If IsParallelObj(mlcLg.lineGraphy, glObjLine) = True Then
                        Dim mcdLineArea As GraphicsBlock = GetAreaObj(mlcLg.lineGraphy, CInt(wallWidth / 2))
                        If mcdLineArea Is Nothing Then Continue For
                        Dim sideInterObj1() As GraphicsBlock = Nothing
                        Dim no1() As GraphicsBlock = Nothing
                        Dim interSecObj As Collection

                        ' When the host mid line has exactly two non-parallel edges against the
                        ' widened segment, no1 takes the first edge's overlap with glObjArea, or
                        ' the second's if the first gives none.
                        interSecObj = GetNotParallelEdges1(mcdMidObj, mcdLineArea)
                        ' sideInterObj1 holds the reference line's pieces inside the widened
                        ' segment; their summed lengths become SideGraphy1Area.
                        OverlayClass.GetOverObj1Graphy(CadObj, glObjLine, mcdLineArea, sideInterObj1)
                        '2014.05.31增加


                        Dim sideGraphy1 As GraphicsBlock
                        Dim sideGraphy2 As GraphicsBlock
                        '1、计算墙的平行的夹角能组成矩形
                        If Not interSecObj Is Nothing AndAlso interSecObj.Count = 2 Then
                            sideGraphy1 = Nothing
                            sideGraphy2 = Nothing
                            sideGraphy1 = interSecObj.Item(1)
                            sideGraphy2 = interSecObj.Item(2)
                            OverlayClass.GetOverObj1Graphy(CadObj, sideGraphy1, glObjArea, no1)
                            If no1 Is Nothing Then
                                OverlayClass.GetOverObj1Graphy(CadObj, sideGraphy2, glObjArea, no1)
                            End If
                        End If
                        If Not sideInterObj1 Is Nothing Then
                            Dim SideGraphy1Area As Double = 0
                            Dim sideInterObj2Area As Double = 0
                            Dim mcdCol1Height As Integer = CInt(qfHeight)
                            Dim mcdCol1BPHeight As Integer = CInt(qfbottom)
                            Dim col2Height As Integer = CInt(uph)
                            Dim col2BPHeight As Integer = CInt(bph)
                            ' The value left in uptemp after comparing the segment's heights with
                            ' glElem's becomes retCaltemp, which carries across segments.
                            Dim uptemp As Integer = CInt(retCaltemp)
                            IsCross(col2Height, col2BPHeight, mcdCol1Height, mcdCol1BPHeight, uptemp)
                            retCaltemp = uptemp  '相交高度
                            Dim uphtemp As Integer = CInt(uph)
                            Dim bphtemp As Integer = CInt(bph)
                            Dim moudelUpHeight As Integer = CInt(qfHeight)
                            Dim moudelDpHeight As Integer = CInt(qfbottom)
                            Dim uptemp1 As Integer = 0
                            ' crossHeight normally takes retCaltemp. When no overlap is found and
                            ' retCaltemp is 0, it becomes 0 only if qfbottom equals uph; otherwise
                            ' the caller's crossHeight is kept.
                            If Not IsCross(uphtemp, bphtemp, moudelUpHeight, moudelDpHeight, uptemp1) Then
                                If retCaltemp = 0 Then
                                    If qfbottom = uph Then
                                        crossHeight = 0 '开口部分高度
                                    End If
                                Else
                                    crossHeight = retCaltemp   '开口部分高度
                                End If
                            Else
                                crossHeight = retCaltemp   '开口部分高度
                            End If

                            Dim MCDWidth As Integer = 0
                            Dim doorBottomHeight As Integer = 0
                            Dim qfMatParent = ele
                            Dim mcdParen As Element = Nothing
                            If TypeOf qfMatParent Is FamilyInstance Then
                                mcdParen = CType(qfMatParent, FamilyInstance).Host
                            ElseIf TypeOf qfMatParent Is Opening Then
                                mcdParen = CType(qfMatParent, Opening).Host
                            End If

                            If Not mcdParen Is Nothing Then
                                ' doorBottomHeight comes from glElem and MCDWidth from the host
                                ' thickness; when they are equal, the whole running retDoorLen is
                                ' reset to 0 below.
                                GetGriderHeight(m_doc, glElem, 0, doorBottomHeight, Nothing)
                                MCDWidth = GetWallPlyByType(m_doc, mcdParen)

                                ' Only the first segment of curMLC reaches the accumulation, but
                                ' later segments still update retCaltemp and crossHeight before
                                ' being skipped.
                                If index > 1 Then
                                    Continue For
                                End If
                                ' Both branches accumulate the same way. The first is taken when
                                ' the distance from qfbottom to uph is at least the element's
                                ' height span, and it also requires sideInterObj2Area to differ
                                ' from ply.
                                If Math.Abs(qfbottom - uph) >= Math.Abs(qfHeight - qfbottom) Then
                                    For Each ipgb As GraphicsBlock In sideInterObj1
                                        SideGraphy1Area += ipgb.CalcLen
                                    Next
                                    If Not no1 Is Nothing Then
                                        For Each ipgb As GraphicsBlock In no1
                                            sideInterObj2Area += ipgb.CalcLen
                                        Next
                                    End If
                                    If sideInterObj2Area <> ply Then
                                        '20150730---开始
                                        '洞口处里程计算有
                                        Dim curScale As Double = 0
                                        Dim curHeight As Double = 0
                                        GetMCDWH(m_doc, ele, curScale, curHeight)
                                        '20150730---结束
                                        retDoorLen += SideGraphy1Area
                                        ' With flg set the area term is halved: SideGraphy1Area
                                        ' 120 and crossHeight 40 add 2400, otherwise 4800.
                                        If flg = True Then '坡脚
                                            area += SideGraphy1Area * crossHeight / 2
                                        Else
                                            area += SideGraphy1Area * crossHeight
                                        End If
                                        ' toparea is overwritten, not added to, when crossHeight
                                        ' falls short of the element's height span by more than
                                        ' 0.01; it uses the running retDoorLen.
                                        If crossHeight - (qfHeight - qfbottom) < -0.01 Then
                                            toparea = retDoorLen * sideInterObj2Area '
                                        End If
                                        waiArea += SideGraphy1Area * sideInterObj2Area
                                        ' The id string is the key, so each element is recorded
                                        ' once however many segments or calls count it.
                                        If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                        End If
                                        If doorBottomHeight = MCDWidth Then
                                            retDoorLen = 0
                                        End If
                                        ' Outside the five listed names, when glElem's height
                                        ' range strictly contains the segment's range, toparea is
                                        ' doubled and area cleared, unless mcName is gcKTerminal.
                                        If glName <> gcLagoonFence AndAlso glName <> gcTr AndAlso glName <> gcPie AndAlso glName <> gcElecNet AndAlso glName <> gcBankfish _
                                           AndAlso qfbottom < bph AndAlso qfHeight > uph AndAlso mcName <> gcKTerminal Then
                                            toparea = toparea * 2
                                            area = 0
                                        End If
                                    End If
                                Else
                                    ' Same accumulation as the branch above, without the ply test.
                                    For Each ipgb As GraphicsBlock In sideInterObj1
                                        SideGraphy1Area += ipgb.CalcLen
                                    Next
                                    If Not no1 Is Nothing Then
                                        For Each ipgb As GraphicsBlock In no1
                                            sideInterObj2Area += ipgb.CalcLen
                                        Next
                                    End If
                                    '20150730---开始
                                    '洞口处里程计算有
                                    Dim curScale1 As Double = 0
                                    Dim curHeight1 As Double = 0
                                    GetMCDWH(m_doc, ele, curScale1, curHeight1)
                                    '20150730---结束
                                    retDoorLen += SideGraphy1Area
                                    If flg = True Then '坡脚
                                        area += SideGraphy1Area * crossHeight / 2
                                    Else
                                        area += SideGraphy1Area * crossHeight
                                    End If
                                    If crossHeight - (qfHeight - qfbottom) < -0.01 Then
                                        toparea = retDoorLen * sideInterObj2Area
                                    End If
                                    waiArea += SideGraphy1Area * sideInterObj2Area
                                    If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                    End If

                                    If doorBottomHeight = MCDWidth Then
                                        retDoorLen = 0
                                    End If
                                    If glName <> gcLagoonFence AndAlso glName <> gcTr AndAlso glName <> gcPie AndAlso glName <> gcElecNet AndAlso glName <> gcBankfish _
                                       AndAlso qfbottom < bph AndAlso qfHeight > uph AndAlso mcName <> gcKTerminal Then
                                        toparea = toparea * 2
                                        area = 0
                                    End If


                                End If
                            End If
                        End If

                    End If
                Next
                '20171227围网在洞口屏蔽网底下才算平面
                If glName <> gcLagoonFence AndAlso glName <> gcTr AndAlso glName <> gcPie AndAlso glName <> gcElecNet AndAlso glName <> gcBankfish Then
                    ' For names outside the five listed, area is cleared after every element that
                    ' reaches the segment loop. For those names, area leaves as 0 once any such
                    ' element gets this far.
                    area = 0
                End If
            End If
        Next

        ' retDoorLen is 0 when no element qualifies or when the height reset fired after the last
        ' addition.
        Return retDoorLen
    End Function


#End Region

End Class
