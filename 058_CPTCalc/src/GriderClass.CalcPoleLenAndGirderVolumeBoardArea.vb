' Partial GriderClass members that measure how crossing poles, hjd elements and floor or board
' levels cut into a girder. CalcPoleLen and CalcHJDLen1 walk a collection of crossing elements and
' turn each one into a 2D area block. Each element then adds either an overlap length to an
' Integer total or an area-times-height-factor to a ByRef volume. Both methods append to the same
' kinds of output: a growing GraphicsBlock array, an OverObjClass collection, a solid-element
' collection, and col3DCheckId keyed by the element id string. GetHjdLen and GetPoleLen do the
' per-element length measuring, while GetGirderVolumeBoardAreaByEntity makes an adding pass and
' then a subtracting pass over elevation-ordered level groups. The fields m_doc, m_app, CadObj,
' CurGraphy and curEle are read but never set here, so they must be ready before these methods
' run.
Imports Autodesk.Revit.DB
Imports CadLib.CADCoreClass
Imports CadLib.DrawingClass
Imports CadLib.MathClass
Imports CadLib.LayerOpClass
Imports Func.CommonClass
Imports CptLib.CptClass
Imports CadLib.CentralLineClass
Imports ComponentProper
Imports RevitLib.RevitDBOClass
Imports CadLib.LayerClass
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib
Imports CadLib
Imports ElevationLib.MemoryProperDataClass
Imports Func
Imports CptLib
Imports RevitLib
Imports CommonLib

Partial Public Class GriderClass
    Inherits BaseGraphy
    '-----------------------------------------------------------
    '-----------------------------------------------------------
    Private Function CalcPoleLen(ByVal elem As Element, ByVal colCrossKQZ As Collection, _
        ByRef poleVol As Double, ByRef PoleObj() As GraphicsBlock, _
        ByRef objParam As Collection, ByRef colPoleSolidElem As Collection, _
        ByRef col3DCheckId As Collection) As Double

        ' Both output collections are replaced on every call, so the caller's earlier entries are
        ' lost even when the method returns early; poleVol and PoleObj are not reset and keep
        ' accumulating.
        objParam = New Collection
        colPoleSolidElem = New Collection

        If colCrossKQZ Is Nothing OrElse colCrossKQZ.Count = 0 Then
            Return 0
        End If

        Dim len As Integer = 0
        '获取数据库中构件参数
        Dim QFHighest As Integer = 0
        Dim QFlowest As Integer = 0
        QFHighest = 0
        QFlowest = 0
        ' Argument order is lowest, then highest; this girder range is what each pole's own range
        ' is tested against below.
        GetQFAbsoluteUDHeight(m_doc, m_app, elem, QFlowest, QFHighest)
        '获取构件的面
        Dim comLine As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, elem)
        ' Without the component line no length can be measured, so the call yields 0; areaObj, in
        ' contrast, is only checked when a volume is about to be computed.
        If comLine Is Nothing Then
            Return 0
        End If
        '获取主体的面
        Dim areaObj As GraphicsBlock = ConstructGirderAreaObj(elem)
        '剖交出来的面
        Dim sideObjs() As GraphicsBlock = GetGirderSideParallelMidLine(elem)
        ' At least two side lines are required, and only the first two are used, to test whether a
        ' pole area reaches across both sides.
        If sideObjs Is Nothing OrElse sideObjs.Length < 2 Then
            Return 0
        End If
        Dim sideobj1 As GraphicsBlock = sideObjs(0)
        Dim sideobj2 As GraphicsBlock = sideObjs(1)
        '获取剖交的柱
        For Each pole As Element In colCrossKQZ
            Dim polHighest As Integer = 0
            Dim polLowest As Integer = 0
            GetPoleAbsoluteUDHeight(m_doc, pole, polHighest, polLowest)
            Dim percent As Double = 0
            '获取梁与孔的剖交
            If IsCross(polHighest, polLowest, QFHighest, QFlowest, percent) = False Then
                Continue For
            End If
            Dim poleObje As GraphicsBlock = Nothing
            GetComponentAreaGraphy(m_doc, m_app, pole, poleObje)
            If poleObje Is Nothing Then
                Continue For
            End If
            Dim oneLen As Integer = 0
            Dim poleVolNew As Double = 0
            Dim PoleGraphs() As GraphicsBlock = Nothing
            ' When the pole area lies under both side lines, the heights decide the branch. A pole
            ' top or bottom strictly inside the girder range goes to the volume branch; otherwise
            ' the overlap length along the component line is counted. AndAlso binds tighter than
            ' OrElse, so each end is tested as its own pair. Example: with a girder at 3000–3600,
            ' a pole at 0–3300 gives volume, while a pole at 0–3000 fails both strict tests and
            ' gives length.
            If IsLineOverAreaGraphy(sideobj1, poleObje) AndAlso IsLineOverAreaGraphy(sideobj2, poleObje) Then
                If polHighest < QFHighest AndAlso polHighest > QFlowest OrElse _
                        polLowest < QFHighest AndAlso polLowest > QFlowest Then
                    If areaObj Is Nothing Then
                        Continue For
                    End If
                    ' Overlap pieces of the girder area and the pole area are each weighted by
                    ' percent and summed; a pole that yields zero volume is skipped and not
                    ' recorded at all.
                    GetOverGraphy(CadObj, areaObj, poleObje, PoleGraphs)
                    If PoleGraphs Is Nothing Then
                        Continue For
                    End If
                    For Each PoleGraph As GraphicsBlock In PoleGraphs
                        poleVolNew += PoleGraph.CalcArea() * percent
                    Next
                    If poleVolNew = 0 Then
                        Continue For
                    End If
                    poleVol += poleVolNew
                Else
                    ' Length branch: a pole whose overlap with the component line has zero length
                    ' is skipped and not recorded.
                    oneLen = GetPoleLen(comLine, poleObje)
                    If oneLen = 0 Then
                        Continue For
                    End If
                    len += oneLen
                End If
            Else
                ' A pole that does not span both side lines is always treated as volume, whatever
                ' its heights.
                If areaObj Is Nothing Then
                    Continue For
                End If
                GetOverGraphy(CadObj, areaObj, poleObje, PoleGraphs)
                If PoleGraphs Is Nothing Then
                    Continue For
                End If
                For Each PoleGraph As GraphicsBlock In PoleGraphs
                    poleVolNew += PoleGraph.CalcArea() * percent
                Next
                If poleVolNew = 0 Then
                    Continue For
                End If
                poleVol += poleVolNew
            End If
            ' Grows the array by one and stores the pole area in the last slot; only poles that
            ' added a nonzero length or volume get this far.
            If PoleObj Is Nothing Then
                ReDim PoleObj(0)
            Else
                ReDim Preserve PoleObj(PoleObj.Length)
            End If
            PoleObj(PoleObj.Length - 1) = poleObje
            '生成参数信息
            Dim objParam2 As New OverObjClass
            objParam2.obj = poleObje
            objParam2.id = pole.Id.IntegerValue
            objParam2.upHeight = polHighest
            objParam2.downHeight = polLowest
            objParam.Add(objParam2)
            colPoleSolidElem.Add(pole)
            ' The id string is the key, so a pole already recorded by an earlier call or by
            ' another method is not added twice.
            If col3DCheckId.Contains(pole.Id.IntegerValue.ToString) = False Then
                col3DCheckId.Add(pole.Id.IntegerValue, pole.Id.IntegerValue.ToString)
            End If
        Next

        ' Only the length total is returned; the volume comes back through poleVol.
        Return len
    End Function
    '-------------------------------------------------------------------
    Private Function CalcHJDLen1(ByVal colCrossHJD As Collection, _
        ByRef hjdObjs() As GraphicsBlock, ByRef objParam As Collection, _
        ByRef colHjdSolidElem As Collection, _
        ByRef col3DCheckId As Collection) As Integer
        ' Unlike CalcPoleLen, collections that already exist are kept, so repeated calls append to
        ' them.
        If objParam Is Nothing Then
            objParam = New Collection
        End If
        If colHjdSolidElem Is Nothing Then
            colHjdSolidElem = New Collection
        End If
        Dim len As Integer = 0
        If colCrossHJD Is Nothing OrElse colCrossHJD.Count = 0 Then
            Return 0
        End If
        Dim Highest As Double = 0
        Dim lowest As Double = 0
        Dim QFHighest As Integer = 0
        Dim QFlowest As Integer = 0
        QFHighest = 0
        QFlowest = 0
        ' Heights come from the curEle field rather than from a parameter, so curEle must be the
        ' girder whose crossings are passed in.
        GetQFAbsoluteUDHeight(m_doc, m_app, curEle, QFlowest, QFHighest)
        For Each hjd As Element In colCrossHJD
            ' A FilledRegion takes the girder's own range. Any other element counts only when its
            ' innerBeLoadID property, converted with CInt, equals curEle's id, and it then uses
            ' its own elevation.
            If TypeOf hjd Is FilledRegion Then
                Highest = QFHighest
                lowest = QFlowest
            Else
                '判断遍历的构件是否是当前构件所装的
                Dim name As String = GetProperValue(hjd, m_doc, ObjFieldConst.innerBeLoadID)
                If name Is Nothing OrElse name.Length = 0 OrElse _
                        CInt(name) <> curEle.Id.IntegerValue Then
                    Continue For
                End If
                GetComponentElevation(m_doc, hjd, Highest, lowest)
            End If
            '获取底盘高度
            Dim tempPoleObj As GraphicsBlock = Nothing
            ' hjdObjs holds the areas of elements already handled, so GetHjdLen can subtract
            ' lengths those areas already cover.
            Dim oneLen As Integer = GetHjdLen(hjd, tempPoleObj, hjdObjs)
            len += oneLen
            ' Each accepted element is appended, even when GetHjdLen returned 0 early and
            ' tempPoleObj is still Nothing, so there is one array entry and one objParam entry per
            ' accepted element.
            If hjdObjs Is Nothing Then
                ReDim hjdObjs(0)
            Else
                ReDim Preserve hjdObjs(hjdObjs.Length)
            End If
            hjdObjs(hjdObjs.Length - 1) = tempPoleObj
            '生成参数信息
            Dim objParam2 As New OverObjClass
            objParam2.obj = tempPoleObj
            objParam2.id = hjd.Id.IntegerValue
            objParam2.upHeight = Highest
            objParam2.downHeight = lowest
            objParam.Add(objParam2)
            ' Only a returned length other than 1 puts the element into col3DCheckId and
            ' colHjdSolidElem.
            If oneLen <> 1 Then
                If col3DCheckId.Contains(hjd.Id.IntegerValue.ToString) = False Then
                    col3DCheckId.Add(hjd.Id.IntegerValue, hjd.Id.IntegerValue.ToString)
                End If
                colHjdSolidElem.Add(hjd)
            End If
        Next

        Return len
    End Function
    '-------------------------------------------------------------------------------
    '获取与承台剖交的底盘的长度
    Private Function GetHjdLen(ByVal pole As Element, ByRef tempPoleObj As GraphicsBlock, _
                        ByVal hjdObjs() As GraphicsBlock) As Integer
        ' Measures the element's top face against CurGraphy; a missing face or one with no
        ' positive area returns 0 and leaves tempPoleObj untouched.
        Dim upObj As GraphicsBlock = BaseGraphy.GetUpGraphy(m_doc, m_app, pole)
        If upObj Is Nothing OrElse upObj.CalcArea <= 0 Then
            Return 0
        End If
        Dim len As Integer = 0
        Dim overObjs() As GraphicsBlock = Nothing
        ' overObjs receives the pieces where CurGraphy and the top face overlap; tempPoleObj is
        ' set only after such pieces exist.
        GetOverObj1Graphy(CadObj, CurGraphy, upObj, overObjs)
        If overObjs Is Nothing Then
            Return 0
        End If
        tempPoleObj = upObj
        ' For each piece, an earlier area either fully contains it, which skips the piece, or cuts
        ' across it, and the lengths of those cuts are subtracted. Example: a piece 1200 long cut
        ' by two earlier areas over 300 and 200 adds 700.
        For Each obj As GraphicsBlock In overObjs
            Dim i As Integer = 0
            Dim areaLen As Double = 0
            If hjdObjs IsNot Nothing Then
                For i = 0 To hjdObjs.Length - 1
                    '分析创建的底盘与底盘是否在横向构件上，如果横方向的主体构件的面与底盘是完全包括，那么就不算入纵筋
                    If IsFullContain(hjdObjs(i), obj) Then
                        Exit For
                    End If
                    Dim jiaoPoints As New Collection
                    ' A nonzero LineArea result means jiaoPoints was filled; its first four items
                    ' go to CalcDistance to give the cut length.
                    If LineArea(obj, hjdObjs(i), jiaoPoints) <> 0 Then
                        areaLen += CalcDistance(jiaoPoints.Item(1), jiaoPoints.Item(2), jiaoPoints.Item(3), jiaoPoints.Item(4))
                    End If
                Next
                If i < hjdObjs.Length Then
                    Continue For
                End If
            End If
            ' A piece cut over its whole length or more adds nothing; len is Integer, so each
            ' addition is rounded.
            If obj.CalcLen - areaLen <= 0 Then
                Continue For
            End If
            len += (obj.CalcLen - areaLen)
        Next
        Return len
    End Function
    '--------------------------------------------------------------
    Private Function GetPoleLen(ByVal lineGraphy As GraphicsBlock, ByVal poleAreaGraphy As GraphicsBlock) As Integer
        ' Sums the lengths of the pieces where lineGraphy passes over the pole area, returning 0
        ' when there is no area or no overlap; the Integer total rounds after each added length.
        If poleAreaGraphy Is Nothing Then
            Return 0
        End If
        Dim uplen As Integer = 0
        Dim overObjs() As GraphicsBlock = Nothing
        GetOverObj1Graphy(CadObj, lineGraphy, poleAreaGraphy, overObjs)
        If overObjs Is Nothing Then
            Return 0
        End If
        For Each obj As GraphicsBlock In overObjs
            uplen += obj.CalcLen
        Next
        Return uplen
    End Function

    Public Function GetHoleObj(ByVal doc As Document, _
                        ByVal app As Autodesk.Revit.ApplicationServices.Application, _
                        ByVal elem As Element) As Collection
        ' Non-Nothing hole blocks are gathered, and an empty Collection, not Nothing, comes back
        ' when there are none, so callers can loop without a null check.
        Dim holes() As GraphicsBlock = BoardClass.GetBoardHoleObjs(doc, app, elem)
        Dim returnColl As New Collection
        If holes Is Nothing Then
            Return returnColl
        End If
        For Each hole As GraphicsBlock In holes
            If hole Is Nothing Then
                Continue For
            End If
            returnColl.Add(hole)
        Next
        Return returnColl
    End Function

    ''' <summary>
    ''' Returns the board volume over the girder area and sets boardPly to that volume divided by
    ''' the girder area left after the net overlap area. girderVol and tytgVol are only added to,
    ''' never reset, so the caller must zero them. An early return for a missing area leaves
    ''' boardPly as the caller set it.
    ''' </summary>
    Public Function GetGirderVolumeBoardAreaByEntity(ByVal girder As Element, _
            ByVal girderAreaObj As GraphicsBlock, ByVal xs As Double, _
            ByVal colCrossFloor As Collection, _
            ByVal colParallelGirderParam As Collection, _
            ByVal colTYTGParam As Collection, _
                ByVal poleWallGirderParam As Collection, _
                ByRef boardPly As Double, _
                ByRef girderVol As Double, ByRef tytgVol As Double, _
                ByRef col3DCheckId As Collection) As Double

        If girderAreaObj Is Nothing Then
            Return 0
        End If
        boardPly = 0
        Dim boardVol As Double = 0

        Dim currUpHeight As Double = 0
        Dim currLowestHeight As Double = 0
        ' Lowest comes before highest; IsCross compares this range with each overlap's range.
        GetQFAbsoluteUDHeight(m_doc, m_app, girder, currLowestHeight, currUpHeight)
        ' girderPersent holds the girder's plan area, the base from which the overlap area is
        ' subtracted at the end.
        Dim girderPersent As Double = girderAreaObj.CalcArea()
        Dim area As Double = 0

        ' These id sets ensure each overlapping element's area is added at most once in the first
        ' pass and subtracted at most once in the second, whichever level group it shows up in.
        Dim AddAreaId As New Collection
        Dim DeleteAreaId As New Collection
        Dim deleteFloorTypeNames As New Collection
        ' Each name set uses the names themselves as keys; all three sets go unchanged to
        ' GetOverObjWithoutRepeat in both passes.
        deleteFloorTypeNames.Add(QMFY1pdFGWpC55aIFfOBucar8Yak, QMFY1pdFGWpC55aIFfOBucar8Yak)
        deleteFloorTypeNames.Add(QMFY14psad9Wuq2, QMFY14psad9Wuq2)
        deleteFloorTypeNames.Add(QMFY14PSAD4TYM, QMFY14PSAD4TYM)
        deleteFloorTypeNames.Add(QMFYQMFY1pdFGWpC55aIFfOBucar8Yak6TY, QMFYQMFY1pdFGWpC55aIFfOBucar8Yak6TY)
        deleteFloorTypeNames.Add(QMFY2PSAD2, QMFY2PSAD2)
        Dim addFloorTypeNames As New Collection
        addFloorTypeNames.Add(GBXBBTX, GBXBBTX)
        addFloorTypeNames.Add(GBXBBTZ, GBXBBTZ)
        addFloorTypeNames.Add(GBXBBPJZJ, GBXBBPJZJ)
        addFloorTypeNames.Add(GBXBBGBH, GBXBBGBH)
        Dim boardTypeNames As New Collection
        boardTypeNames.Add(QMFY6BFXBJSF, QMFY6BFXBJSF)
        Dim dic As Collection = Nothing
        ' Besides the returned levels, GetLevelAreaGraphy fills dic, which drives the second,
        ' subtracting pass.
        Dim lsLevels As Collection = GetLevelAreaGraphy(girder, xs, girderAreaObj, poleWallGirderParam, colCrossFloor, colParallelGirderParam, colTYTGParam, dic)
        Dim allLevels As Collection = OrderAreaGraphysByElevation(lsLevels)
        '模板板算法
        If allLevels IsNot Nothing AndAlso allLevels.Count > 0 Then
            Dim girderObj As New OverObjClass
            girderObj.obj = girderAreaObj
            girderObj.upHeight = currUpHeight
            girderObj.downHeight = currLowestHeight
            girderObj.id = girder.Id.IntegerValue
            ' Each level group is converted to OverObjClass items and overlapped with the girder
            ' separately.
            For Each lls As Collection In allLevels
                If lls.Count = 0 Then
                    Continue For
                End If
                '转换方式以更好地表达包含关系
                Dim nallLevels As New Collection
                For Each pl As LevelAreaGraphy In lls
                    Dim objparam As New OverObjClass
                    objparam.obj = pl.areaGraphy
                    objparam.upHeight = pl.upHeight
                    objparam.downHeight = pl.downHeight
                    objparam.id = pl.elem.Id.IntegerValue
                    nallLevels.Add(objparam)
                Next
                '求集合中的构件与当前构件重叠部分，但不包括最上层的板
                Dim overPoles As Collection = Nothing
                GetOverObjWithoutRepeat(girderObj, deleteFloorTypeNames, _
                                        addFloorTypeNames, _
                                    boardTypeNames, Nothing, Nothing, nallLevels, _
                                            overPoles)
                If overPoles Is Nothing OrElse overPoles.Count <= 0 Then
                    Continue For

                End If
                '解析所有剖交出来的设备
                For i As Integer = 1 To overPoles.Count
                    Dim overPole As OverObjClass = overPoles.Item(i)
                    ' Overlaps without a usable id or class name are skipped, since the element
                    ' must be looked up by id to classify it.
                    If IsDBNull(overPole.id) Then
                        Continue For
                    End If
                    If overPole.id = 0 Then
                        Continue For
                    End If
                    Dim className As String = GetComponentClassName(m_doc.GetElement(New ElementId(overPole.id)), m_doc, "")
                    If className = "" Then
                        Continue For
                    End If
                    If className <> QMFY6BFXBJSF Then
                        Dim percent2 As Integer = 0
                        ' For non-board elements whose range crosses the girder's, class YTTG adds
                        ' area times percent2 to tytgVol. The four GBX classes add to girderVol
                        ' only when colParallelGirderParam holds their id string, and a GBX
                        ' element missing from that set is skipped before its plan area is
                        ' counted. Any other class adds only plan area.
                        If IsCross(currUpHeight, currLowestHeight, overPole.upHeight, overPole.downHeight, percent2) = True Then
                            If className = YTTG Then
                                tytgVol += overPole.obj.CalcArea() * percent2
                            ElseIf className = GBXBBTX _
                                    OrElse className = GBXBBTZ OrElse className = GBXBBPJZJ OrElse className = GBXBBGBH Then
                                If colParallelGirderParam Is Nothing OrElse colParallelGirderParam.Contains(CStr(overPole.id)) = False Then
                                    Continue For
                                End If
                                girderVol += overPole.obj.CalcArea() * percent2
                            End If
                            If AddAreaId.Contains(CStr(overPole.id)) = False Then
                                area += overPole.obj.CalcArea()
                                AddAreaId.Add(overPole.id, CStr(overPole.id))
                            End If
                            If col3DCheckId.Contains(overPole.id.ToString) = False Then
                                col3DCheckId.Add(overPole.id, overPole.id.ToString)
                            End If
                        End If
                    Else
                        Dim percent2 As Integer = 0
                        If IsCross(currUpHeight, currLowestHeight, overPole.upHeight, overPole.downHeight, percent2) = True Then
                            Dim tyHighest As Double = 0
                            ' For the board class the height factor is capped at the type's board
                            ' ply before the area-times-factor goes into boardVol.
                            If className = QMFY6BFXBJSF Then
                                tyHighest = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overPole.id)))
                                If percent2 > tyHighest Then
                                    percent2 = tyHighest
                                End If
                            End If
                            boardVol += overPole.obj.CalcArea() * percent2
                            If col3DCheckId.Contains(overPole.id.ToString) = False Then
                                col3DCheckId.Add(overPole.id, overPole.id.ToString)
                            End If
                        End If
                    End If
                Next
            Next
        End If
        '加钢编
        Dim allLevelsGB As Collection = OrderAreaGraphysByElevation(dic)
        If allLevelsGB IsNot Nothing AndAlso allLevelsGB.Count > 0 Then
            Dim girderObj As New OverObjClass
            girderObj.obj = girderAreaObj
            girderObj.upHeight = currUpHeight
            girderObj.downHeight = currLowestHeight
            girderObj.id = girder.Id.IntegerValue
            For Each lls As Collection In allLevelsGB
                If lls.Count = 0 Then
                    Continue For
                End If
                '转换方式以更好地表达包含关系
                Dim nallLevels As New Collection
                For Each pl As LevelAreaGraphy In lls
                    Dim objparam As New OverObjClass
                    objparam.obj = pl.areaGraphy
                    objparam.upHeight = pl.upHeight
                    objparam.downHeight = pl.downHeight
                    objparam.id = pl.elem.Id.IntegerValue
                    nallLevels.Add(objparam)
                Next
                '求集合中的构件与当前构件重叠部分，但不包括最上层的板
                Dim overPoles As Collection = Nothing
                GetOverObjWithoutRepeat(girderObj, deleteFloorTypeNames, _
                                        addFloorTypeNames, _
                                    boardTypeNames, Nothing, Nothing, nallLevels, _
                                            overPoles)
                If overPoles Is Nothing OrElse overPoles.Count <= 0 Then
                    Continue For

                End If
                '解析所有剖交出来的设备
                For i As Integer = 1 To overPoles.Count
                    Dim overPole As OverObjClass = overPoles.Item(i)
                    If IsDBNull(overPole.id) Then
                        Continue For
                    End If
                    If overPole.id = 0 Then
                        Continue For
                    End If
                    Dim className As String = GetComponentClassName(m_doc.GetElement(New ElementId(overPole.id)), m_doc, "")
                    If className = "" Then
                        Continue For
                    End If
                    If className <> QMFY6BFXBJSF Then
                        If DeleteAreaId.Contains(CStr(overPole.id)) = False Then
                            area -= overPole.obj.CalcArea
                            DeleteAreaId.Add(overPole.id, CStr(overPole.id))
                        End If
                    Else
                        Dim percent2 As Integer = 0
                        If IsCross(currUpHeight, currLowestHeight, overPole.upHeight, overPole.downHeight, percent2) = True Then
                            ' When the element's height span exceeds 1000, the factor is replaced
                            ' outright by the type's board ply rather than capped as in the first
                            ' pass.
                            If Math.Abs(overPole.upHeight - overPole.downHeight) > 1000 Then
                                percent2 = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overPole.id)))
                            End If
                            boardVol -= overPole.obj.CalcArea() * percent2
                        End If
                    End If
                Next
            Next
        End If

        ' Example: a girder area of 10000 with a net overlap area of 2000 leaves 8000, and a board
        ' volume of 1,200,000 then gives boardPly 150; a zero or negative remainder leaves
        ' boardPly at 0.
        Dim girderGraphVolume As Double = girderPersent - area

        If girderGraphVolume > 0 Then
            boardPly = boardVol / girderGraphVolume
        End If

        Return boardVol
    End Function


End Class
