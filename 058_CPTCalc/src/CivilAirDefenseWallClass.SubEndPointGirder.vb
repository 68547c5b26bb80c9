' Measures how much of a girder's area overlaps CurGraphy at its two ends, using the girders
' listed for each end and comparing them with the current girder described by a GirderCalcInfo.
' SubEndPointGirder handles each end array in turn. It filters candidates by whether they run
' parallel to CurGraphy and by their height against the current girder, then picks at most one per
' end through GetEqualHeightGirder, GetMaxHeightGirder or IsBigger. subGirderLen gives the chosen
' girder's length by intersecting its rectangle with CurGraphy and removing the parts over pole
' blocks. A girder with a positive length is recorded in girderParam, colGirderSolidElem and
' col3DCheckId; taller-girder lengths feed bigger and cornerBigger, and equal-height corner
' lengths feed relater.
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports CadLib.MyTool
Imports ElevationLib.MemoryProperDataClass
Imports CadLib.MathClass
Imports Autodesk.Revit.DB.BuiltInParameter
Imports Autodesk.Revit.DB
Imports GraphicsMathLib.OverlayClass


Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy


    ''' <summary>
    ''' 计算裙板以上 长宽基本一致 的梁
    ''' </summary>
    ''' <param name="girderinfo"></param>
    ''' <param name="poleObjs"></param>
    ''' <returns></returns>
    Private Function SubEndPointGirder(ByVal girderinfo As GirderCalcInfo, poleObjs() As GraphicsBlock,
                                       ByVal endGirder0 As ElementArray, ByVal endGirder1 As ElementArray,
                                       ByRef relater As Double, ByRef bigger As Double, ByRef cornerBigger As Double, ByRef girderParam As Collection, ByRef colGirderSolidElem As Collection, ByRef col3DCheckId As Collection) As Double
        ' The returned value keeps this zero on every path, so callers get the measured lengths
        ' only through the ByRef arguments relater, bigger and cornerBigger.
        Dim relaterans As Double = 0
        ' With no neighbouring girder at either end nothing is measured, and the ByRef totals and
        ' collections are left exactly as passed in, still Nothing if they were Nothing.
        If endGirder0.Size = 0 AndAlso endGirder1.Size = 0 Then
            Return relaterans
        End If
        ' These two collections are created on demand so the caller may pass Nothing; col3DCheckId
        ' has no such guard and must already exist whenever a girder gets recorded.
        If girderParam Is Nothing Then girderParam = New Collection

        If colGirderSolidElem Is Nothing Then
            colGirderSolidElem = New Collection
        End If

        ' Heights are compared as whole numbers; CInt rounds to nearest with halves going to the
        ' even value, so a height of 400.4 becomes 400 and an end girder reported as 400 then
        ' counts as equal, not taller.
        Dim girderHeight As Integer = CInt(girderinfo.height)
        Dim girderWidth As Integer = CInt(girderinfo.width)

        ' Despite the name, this sums the taller-girder lengths from both ends; the total ends up
        ' in cornerBigger and is added to bigger.
        Dim subGirder0Length As Double = 0

        ' A single girder at this end is judged on its own; two or more go through the any-taller
        ' and equal-height rules further down.
        If endGirder0.Size > 0 Then
            '执行判断邻边梁与梁的高度
            If endGirder0.Size = 1 Then
                Dim otherElem = endGirder0.Item(0) '在另外一个墙上的梁
                Dim otherElemLineObj = ElevationLib.GetComponentLineGraphy(m_doc, m_app, otherElem)

                ' A girder parallel to the current one is skipped, so only a girder crossing it at
                ' this end can contribute.
                If Not LayerObjectClass.IsParallelObj(otherElemLineObj, CurGraphy) Then   '不平行才执行

                    Dim otherHeight As Integer = 0
                    Dim otherWidth As Integer = 0
                    ' GetGriderHeight fills height and width through its ByRef arguments; only the
                    ' height matters for this test.
                    GetGriderHeight(m_doc, otherElem, otherHeight, otherWidth, m_app)

                    ' Only a strictly taller single girder counts; an equal or lower one
                    ' contributes nothing, unlike the equal-height rules used when the end has
                    ' several girders.
                    If otherHeight > girderHeight Then
                        Dim tempLen = subGirderLen(otherElem, poleObjs)
                        subGirder0Length = subGirder0Length + tempLen

                        ' A zero length means the girder rectangle shares nothing with CurGraphy
                        ' outside the poles, so the girder is not recorded anywhere.
                        If tempLen > 0 Then
                            GetCrossGirderParam(otherElem, girderParam)
                            '体素化
                            colGirderSolidElem.Add(otherElem)
                            ' The id string is the collection key; checking it first avoids the
                            ' duplicate-key error Collection.Add raises when the same girder is
                            ' reached again, for example from both ends. colGirderSolidElem has no
                            ' such check and can hold the same element twice.
                            If Not col3DCheckId.Contains(otherElem.Id.IntegerValue.ToString) Then
                                col3DCheckId.Add(otherElem.Id.IntegerValue, otherElem.Id.IntegerValue.ToString)
                            End If
                        End If
                    End If
                End If
            Else
                ' Despite its name, this flag turns True as soon as any one girder at this end is
                ' taller than the current girder; the remaining girders are not examined.
                Dim isAllMaxHeight As Boolean = False
                '判断整体的高度
                For Each tempElem As Element In endGirder0
                    Dim height As Integer = 0
                    Dim width As Integer = 0
                    GetGriderHeight(m_doc, tempElem, height, width, m_app)
                    If height > girderHeight Then
                        isAllMaxHeight = True
                        Exit For
                    End If
                Next
                ' Once any girder is taller, the candidate is drawn from the non-parallel girders
                ' whichever of them was the taller one; for example a taller parallel girder plus
                ' one equal-height crossing girder makes the crossing girder the candidate.
                If isAllMaxHeight Then
                    '判断有转角的情况
                    Dim colGirder = New Collection

                    For Each otherElem As Element In endGirder0
                        Dim otherElemLineObj = ElevationLib.GetComponentLineGraphy(m_doc, m_app, otherElem)
                        If Not LayerObjectClass.IsParallelObj(otherElemLineObj, CurGraphy) Then   '不平行才执行
                            colGirder.Add(otherElem)
                        End If
                    Next

                    ' If every girder at this end is parallel the collection stays empty and this
                    ' end adds nothing. Collection indices start at 1, so colGirder(1) below is
                    ' the first crossing girder.
                    If colGirder IsNot Nothing AndAlso colGirder.Count > 0 Then
                        If colGirder.Count = 1 Then '1个不平行的梁
                            Dim tempLen = subGirderLen(colGirder(1), poleObjs)  '相交矩形面积
                            subGirder0Length = subGirder0Length + tempLen

                            If tempLen > 0 Then
                                GetCrossGirderParam(colGirder(1), girderParam)
                                '体素化
                                colGirderSolidElem.Add(colGirder(1))
                                If Not col3DCheckId.Contains(colGirder(1).Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(colGirder(1).Id.IntegerValue, colGirder(1).Id.IntegerValue.ToString)
                                End If
                            End If

                        ElseIf colGirder IsNot Nothing AndAlso colGirder.Count > 0 Then
                            '多个不平行的梁 找到最高的一个
                            Dim maxHeightMULTIPLE = GetMaxHeightGirder(colGirder)
                            ' With two or more crossing girders only the tallest, or the widest
                            ' among equally tall ones, is measured, so each end adds at most one
                            ' length.
                            Dim tempLen = subGirderLen(maxHeightMULTIPLE, poleObjs)
                            subGirder0Length = subGirder0Length + tempLen
                            If tempLen > 0 Then
                                GetCrossGirderParam(maxHeightMULTIPLE, girderParam)
                                '体素化
                                colGirderSolidElem.Add(maxHeightMULTIPLE)
                                If Not col3DCheckId.Contains(maxHeightMULTIPLE.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(maxHeightMULTIPLE.Id.IntegerValue, maxHeightMULTIPLE.Id.IntegerValue.ToString)
                                End If
                            End If


                        End If
                    End If
                Else
                    '等于或者小于的高度的情况
                    Dim colGirder = GetEqualHeightGirder(girderHeight, endGirder0)
                    ' In this branch no girder is taller, and only girders whose rounded height
                    ' equals the current one are kept, so lower girders never contribute. Only
                    ' exactly two or three equal girders are handled; any other count adds
                    ' nothing.
                    If colGirder Is Nothing = False Then
                        If colGirder.Count = 2 Then   '2个梁等厚度梁
                            ' True means neither of the two equal girders is parallel to the
                            ' current girder; a single parallel one turns it False and the end is
                            ' skipped.
                            Dim isParallel As Boolean = True
                            '判断以这个梁为基准节点，是否所有方向都是平行的

                            For Each tempElem As Element In colGirder
                                Dim otherElemLineObj = ElevationLib.GetComponentLineGraphy(m_doc, m_app, tempElem)
                                If LayerObjectClass.IsParallelObj(CurGraphy, otherElemLineObj) Then
                                    '有一个平行的就退出
                                    isParallel = False
                                    Exit For
                                End If
                            Next

                            ' Both girders cross the current one, yet only the first is measured,
                            ' and its length goes to relater instead of the taller-girder total.
                            If isParallel Then
                                '有转角的情况
                                Dim tempLen = subGirderLen(colGirder(1), poleObjs)
                                relater = relater + tempLen
                                If tempLen > 0 Then
                                    GetCrossGirderParam(colGirder(1), girderParam)
                                    '体素化
                                    colGirderSolidElem.Add(colGirder(1))
                                    If Not col3DCheckId.Contains(colGirder(1).Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(colGirder(1).Id.IntegerValue, colGirder(1).Id.IntegerValue.ToString)
                                    End If
                                End If
                            End If

                        ElseIf colGirder.Count = 3 Then   '3个梁等厚度梁，必然2个平行圆孔是端头的梁
                            ' Gathers the girders among the three that cross the current one;
                            ' parallel ones are left out.
                            Dim cornerGirderGraList = New Collection
                            '判断以这个梁为基准节点，是否所有方向都是平行的
                            For Each tempElem As Element In colGirder
                                Dim otherElemLineObj = ElevationLib.GetComponentLineGraphy(m_doc, m_app, tempElem)
                                If Not LayerObjectClass.IsParallelObj(CurGraphy, otherElemLineObj) Then
                                    '不平行才执行
                                    cornerGirderGraList.Add(tempElem)
                                End If
                            Next
                            ' Stays True when fewer than two crossing girders are found, so a lone
                            ' crossing girder is accepted without the IsBigger test.
                            Dim cornerIsBigger = True
                            ' With two or more crossing girders each must pass IsBigger against
                            ' the current girder's line, meaning the current line has the larger
                            ' folded angle; one failure drops the whole end.
                            If cornerGirderGraList.Count >= 2 Then
                                '判断转角两个梁是否大于第三个梁
                                For Each tempElem As Element In cornerGirderGraList
                                    If IsBigger(girderinfo, tempElem) = False Then
                                        cornerIsBigger = False
                                        Exit For
                                    End If
                                Next
                            End If
                            ' The tallest crossing girder, widest on a tie, has its length added
                            ' to relater; when no girder crosses, this end contributes nothing.
                            If cornerIsBigger AndAlso cornerGirderGraList Is Nothing = False AndAlso cornerGirderGraList.Count > 0 Then
                                '有转角的情况
                                Dim maxHeightBigger3Colgirder = GetMaxHeightGirder(cornerGirderGraList)
                                Dim tempLen = subGirderLen(maxHeightBigger3Colgirder, poleObjs)
                                relater = relater + tempLen
                                If tempLen > 0 Then
                                    GetCrossGirderParam(maxHeightBigger3Colgirder, girderParam)
                                    '体素化
                                    colGirderSolidElem.Add(maxHeightBigger3Colgirder)
                                    If Not col3DCheckId.Contains(maxHeightBigger3Colgirder.Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(maxHeightBigger3Colgirder.Id.IntegerValue, maxHeightBigger3Colgirder.Id.IntegerValue.ToString)
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        End If

        ' The second end follows the same rules as the first, and its taller-girder lengths land
        ' in the same running total, so cornerBigger covers both ends together.
        If endGirder1.Size > 0 Then
            '执行判断邻边梁与梁的高度
            If endGirder1.Size = 1 Then
                Dim otherElem = endGirder1.Item(0) '在另外一个墙上的梁
                Dim otherElemLineObj = ElevationLib.GetComponentLineGraphy(m_doc, m_app, otherElem)

                If Not LayerObjectClass.IsParallelObj(otherElemLineObj, CurGraphy) Then   '不平行才执行

                    Dim otherHeight As Integer = 0
                    Dim otherWidth As Integer = 0
                    GetGriderHeight(m_doc, otherElem, otherHeight, otherWidth, m_app)

                    If otherHeight > girderHeight Then
                        Dim tempLen = subGirderLen(otherElem, poleObjs)
                        subGirder0Length = subGirder0Length + tempLen

                        If tempLen > 0 Then
                            GetCrossGirderParam(otherElem, girderParam)
                            '体素化
                            colGirderSolidElem.Add(otherElem)
                            If Not col3DCheckId.Contains(otherElem.Id.IntegerValue.ToString) Then
                                col3DCheckId.Add(otherElem.Id.IntegerValue, otherElem.Id.IntegerValue.ToString)
                            End If
                        End If
                    End If
                End If
            Else
                Dim isAllMaxHeight As Boolean = False
                '判断整体的高度
                For Each tempElem As Element In endGirder1
                    Dim height As Integer = 0
                    Dim width As Integer = 0
                    GetGriderHeight(m_doc, tempElem, height, width, m_app)
                    If height > girderHeight Then
                        isAllMaxHeight = True
                        Exit For
                    End If
                Next
                If isAllMaxHeight Then
                    '判断有转角的情况
                    Dim colGirder = New Collection

                    For Each otherElem As Element In endGirder1
                        Dim otherElemLineObj = ElevationLib.GetComponentLineGraphy(m_doc, m_app, otherElem)
                        If Not LayerObjectClass.IsParallelObj(otherElemLineObj, CurGraphy) Then   '不平行才执行
                            colGirder.Add(otherElem)
                        End If
                    Next

                    If colGirder IsNot Nothing AndAlso colGirder.Count > 0 Then
                        If colGirder.Count = 1 Then '1个不平行的梁
                            Dim tempLen = subGirderLen(colGirder(1), poleObjs)  '相交矩形面积
                            subGirder0Length = subGirder0Length + tempLen

                            If tempLen > 0 Then
                                GetCrossGirderParam(colGirder(1), girderParam)
                                '体素化
                                colGirderSolidElem.Add(colGirder(1))
                                If Not col3DCheckId.Contains(colGirder(1).Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(colGirder(1).Id.IntegerValue, colGirder(1).Id.IntegerValue.ToString)
                                End If
                            End If

                        ElseIf colGirder IsNot Nothing AndAlso colGirder.Count > 0 Then
                            '多个不平行的梁 找到最高的一个
                            Dim maxHeightMULTIPLE = GetMaxHeightGirder(colGirder)
                            Dim tempLen = subGirderLen(maxHeightMULTIPLE, poleObjs)
                            subGirder0Length = subGirder0Length + tempLen
                            If tempLen > 0 Then
                                GetCrossGirderParam(maxHeightMULTIPLE, girderParam)
                                '体素化
                                colGirderSolidElem.Add(maxHeightMULTIPLE)
                                If Not col3DCheckId.Contains(maxHeightMULTIPLE.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(maxHeightMULTIPLE.Id.IntegerValue, maxHeightMULTIPLE.Id.IntegerValue.ToString)
                                End If
                            End If

                        End If
                    End If
                Else
                    '等于或者小于的高度的情况
                    Dim colGirder = GetEqualHeightGirder(girderHeight, endGirder1)
                    ' As at the first end, lengths from the equal-height cases here go to relater
                    ' rather than to the taller-girder total.
                    If colGirder Is Nothing = False Then
                        If colGirder.Count = 2 Then   '2个梁等厚度梁
                            Dim isParallel As Boolean = True
                            '判断以这个梁为基准节点，是否所有方向都是平行的

                            For Each tempElem As Element In colGirder
                                Dim otherElemLineObj = ElevationLib.GetComponentLineGraphy(m_doc, m_app, tempElem)
                                If LayerObjectClass.IsParallelObj(CurGraphy, otherElemLineObj) Then
                                    '有一个平行的就退出
                                    isParallel = False
                                    Exit For
                                End If
                            Next

                            If isParallel Then
                                '有转角的情况
                                Dim tempLen = subGirderLen(colGirder(1), poleObjs)
                                relater = relater + tempLen
                                If tempLen > 0 Then
                                    GetCrossGirderParam(colGirder(1), girderParam)
                                    '体素化
                                    colGirderSolidElem.Add(colGirder(1))
                                    If Not col3DCheckId.Contains(colGirder(1).Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(colGirder(1).Id.IntegerValue, colGirder(1).Id.IntegerValue.ToString)
                                    End If
                                End If
                            End If

                        ElseIf colGirder.Count = 3 Then   '3个梁等厚度梁，必然2个平行圆孔是端头的梁
                            Dim cornerGirderGraList = New Collection
                            '判断以这个梁为基准节点，是否所有方向都是平行的
                            For Each tempElem As Element In colGirder
                                Dim otherElemLineObj = ElevationLib.GetComponentLineGraphy(m_doc, m_app, tempElem)
                                If Not LayerObjectClass.IsParallelObj(CurGraphy, otherElemLineObj) Then
                                    '不平行才执行
                                    cornerGirderGraList.Add(tempElem)
                                End If
                            Next
                            Dim cornerIsBigger = True
                            If cornerGirderGraList.Count >= 2 Then
                                '判断转角两个梁是否大于第三个梁
                                For Each tempElem As Element In cornerGirderGraList
                                    If IsBigger(girderinfo, tempElem) = False Then
                                        cornerIsBigger = False
                                        Exit For
                                    End If
                                Next
                            End If
                            If cornerIsBigger AndAlso cornerGirderGraList Is Nothing = False AndAlso cornerGirderGraList.Count > 0 Then
                                '有转角的情况
                                Dim maxHeightBigger3Colgirder = GetMaxHeightGirder(cornerGirderGraList)
                                Dim tempLen = subGirderLen(maxHeightBigger3Colgirder, poleObjs)
                                relater = relater + tempLen
                                If tempLen > 0 Then
                                    GetCrossGirderParam(maxHeightBigger3Colgirder, girderParam)
                                    '体素化
                                    colGirderSolidElem.Add(maxHeightBigger3Colgirder)
                                    If Not col3DCheckId.Contains(maxHeightBigger3Colgirder.Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(maxHeightBigger3Colgirder.Id.IntegerValue, maxHeightBigger3Colgirder.Id.IntegerValue.ToString)
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If


            End If
        End If


        ' cornerBigger is overwritten with this call's total while bigger keeps accumulating; for
        ' example 150 at one end and 80 at the other give cornerBigger 230 and raise bigger by
        ' 230.
        cornerBigger = subGirder0Length
        bigger = bigger + subGirder0Length

        Return relaterans
    End Function

    '计算相等高度的梁
    Private Function GetEqualHeightGirder(ByVal curGirderHeight As Integer, endGirder As ElementArray) As Collection

        ' Returns a new collection, empty but never Nothing when nothing matches, in the order of
        ' endGirder.
        Dim results As New Collection
        For Each otherElem As Element In endGirder
            '判断的是长宽一样的
            Dim otherHeight As Integer = 0
            Dim otherWidth As Integer = 0
            GetGriderHeight(m_doc, otherElem, otherHeight, otherWidth, m_app)
            ' Only the rounded heights are compared; the width read alongside is unused, so a
            ' girder of equal height but different width still matches.
            If otherHeight = curGirderHeight Then
                results.Add(otherElem)
            End If
        Next
        Return results
    End Function


    ''' <summary>
    ''' 获取最高的梁，如果高度相同，长度最大的
    ''' </summary>
    ''' <param name="colGirder"></param>
    ''' <returns></returns>
    Private Function GetMaxHeightGirder(colGirder As Collection) As Element

        ' colGirder must hold at least one Element, since index 1 is its first item and an empty
        ' collection throws here. The first item starts as the answer, and its height and width
        ' are the values to beat.
        Dim maxElem = CType(colGirder(1), Element)
        Dim height As Integer = 0
        Dim width As Integer = 0
        GetGriderHeight(m_doc, CType(colGirder(1), Element), height, width, m_app)
        ' A strictly greater height is required, so among equally tall girders the earliest keeps
        ' the lead after this loop.
        For index = 2 To colGirder.Count
            Dim tempHeight As Integer = 0
            Dim tempWidth As Integer = 0
            GetGriderHeight(m_doc, CType(colGirder(index), Element), tempHeight, tempWidth, m_app)
            If tempHeight > height Then
                maxElem = CType(colGirder(index), Element)
                height = tempHeight
                width = tempWidth
            End If
        Next

        '判断相同高度的宽度
        Dim tempColGirder = New Collection
        ' A second pass gathers the other girders whose height equals the maximum; they are
        ' compared by element id so the leader itself is skipped.
        For Each tempElem As Element In colGirder
            If tempElem.Id = maxElem.Id Then
                Continue For
            End If
            Dim tempHeight As Integer = 0
            Dim tempWidth As Integer = 0
            GetGriderHeight(m_doc, CType(tempElem, Element), tempHeight, tempWidth, m_app)
            If tempHeight = height Then
                tempColGirder.Add(tempElem)
            End If
        Next

        ' With no tie, the tallest girder is returned at once.
        If tempColGirder.Count = 0 Then
            Return maxElem
        End If

        For Each tempElem As Element In tempColGirder
            Dim tempHeight As Integer = 0
            Dim tempWidth As Integer = 0
            GetGriderHeight(m_doc, CType(tempElem, Element), tempHeight, tempWidth, m_app)
            ' Width must be strictly greater and the bar rises with each winner, so the widest
            ' tied girder wins and the earlier one stays on equal width; for example heights 800,
            ' 800, 600 with widths 250, 350, 300 pick the second girder.
            If tempWidth > width Then
                maxElem = CType(tempElem, Element)
                width = tempWidth
            End If
        Next
        Return maxElem
    End Function

    ''' <summary>
    ''' Returns the length of the part of the girder's area rectangle that overlaps CurGraphy, less
    ''' any stretch of that overlap lying on a pole block, and never below zero.
    ''' </summary>
    Private Function subGirderLen(tempElem As Element, poleObjs() As GraphicsBlock) As Double
        Dim resLen As Double = 0
        ' The girder's rectangle is built first, then GetOverObj1Graphy fills overObjs with the
        ' pieces it shares with CurGraphy; if overObjs stays Nothing the length is 0.
        Dim girderRectGra As GraphicsBlock = ConstructGirderAreaObj(tempElem)
        Dim overObjs() As GraphicsBlock = Nothing
        GetOverObj1Graphy(CadObj, CurGraphy, girderRectGra, overObjs)
        If overObjs IsNot Nothing Then
            For Each tempObj In overObjs
                '默认的面积是计算到了圆孔
                If poleObjs Is Nothing Then
                    ' Without pole blocks the whole overlap length counts.
                    resLen = resLen + tempObj.CalcLen
                Else
                    resLen = resLen + tempObj.CalcLen
                    ' Each pole that a piece runs over has their shared part subtracted; for
                    ' example a piece of length 500 crossed by a pole over 120 of it leaves 380.
                    For Each curPole In poleObjs
                        If IsLineOverAreaGraphy(tempObj, curPole) Then
                            Dim overObjs1() As GraphicsBlock = Nothing
                            GetOverObj1Graphy(CadObj, tempObj, curPole, overObjs1)
                            If overObjs1 IsNot Nothing Then
                                For Each tempObj1 In overObjs1
                                    resLen = resLen - tempObj1.CalcLen
                                Next
                            End If
                        End If
                    Next
                End If
            Next
        End If
        ' The pole subtractions can exceed the summed length, so a negative total is clamped to 0.
        If resLen <= 0 Then resLen = 0
        Return resLen
    End Function


    ''' <summary>
    ''' 符号边梁的大小 
    ''' </summary>
    ''' <param name="girderinfo"></param>
    ''' <param name="otherElem"></param>
    ''' <returns></returns>
    Private Function IsBigger(ByVal girderinfo As GirderCalcInfo,
                              ByVal otherElem As Element,
                            Optional ByRef isEqual As Boolean = False) As Boolean
        ' Only line-shaped geometry is compared; a missing line or one with positive area makes
        ' the method return False and leaves isEqual untouched.
        Dim girderInfoGra = girderinfo.lineObj
        If girderInfoGra Is Nothing OrElse girderInfoGra.CalcArea > 0 Then
            Return False
        End If
        Dim girdConverPoint0 = New PointDouble
        Dim girdConverPoint1 = New PointDouble
        girderInfoGra.GetBegEndPoint(girdConverPoint0, girdConverPoint1)

        Dim otherElemLineObj = ElevationLib.GetComponentLineGraphy(m_doc, m_app, otherElem)
        If otherElemLineObj Is Nothing OrElse otherElemLineObj.CalcArea > 0 Then
            Return False
        End If
        Dim otherPoint0 = New PointDouble
        Dim otherPoint1 = New PointDouble
        otherElemLineObj.GetBegEndPoint(otherPoint0, otherPoint1)
        ' Both lines are brought to their common intersection point, and each line's angle is then
        ' taken from one of its end points to that point.
        Dim iPont = GetTowLineIntersecPt(girdConverPoint0, girdConverPoint1, otherPoint0, otherPoint1)

        Dim angle As Double = 0.0
        ' When the first end point sits on the intersection, the other end point is used, which
        ' avoids a zero-length segment.
        If IsSamePoint(girdConverPoint0, iPont) Then
            '使用点2计算
            angle = GetLineAngle(girdConverPoint1, iPont)
        Else
            '使用点1计算
            angle = GetLineAngle(girdConverPoint0, iPont)
        End If

        ' Folds the angle into the 0 to 180 degree range so opposite directions compare equal; for
        ' example 270 becomes 90 and 200 becomes 20.
        If angle >= 360 Then angle = angle - 360
        If angle >= 180 Then angle = angle - 180

        Dim angleOther As Double = 0.0
        If IsSamePoint(otherPoint0, iPont) Then
            '使用点2计算
            angleOther = GetLineAngle(otherPoint1, iPont)
        Else
            '使用点1计算
            angleOther = GetLineAngle(otherPoint0, iPont)
        End If

        If angleOther >= 360 Then angleOther = angleOther - 360
        If angleOther >= 180 Then angleOther = angleOther - 180
        ' isEqual is only ever set True here and never reset, so a caller reusing a variable must
        ' clear it first; the default is False.
        If Math.Abs(angle - angleOther) < 0.00001 Then
            isEqual = True
        End If
        ' True only when the current girder's folded angle is strictly larger; for example 90
        ' against 0 gives True, while 0 against 90 or 45 against 45 gives False.
        If angle > angleOther Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
