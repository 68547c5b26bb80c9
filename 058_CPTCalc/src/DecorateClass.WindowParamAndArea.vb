' Collects door, window and opening data where a wall's inserts meet a decoration line (crossObj),
' and totals the covered opening area. Each method walks a 1-based Collection of candidate
' elements and keeps those whose vertical range overlaps a height band according to IsCross. It
' then builds a 2D outline for each kept element and drops outlines farther than half the wall
' thickness from the wall's location line. The remaining outlines are intersected with crossObj to
' get an exposed length, which is written into a caller-supplied Collection. GetTJXWindowParam,
' GetQQWindowParam and CalcWindowArea share QM3DCheckIdClass.colMCD. CalcWindowArea skips any id
' already recorded there, so elements handled by the width methods are left out of the area if
' those methods run first.
Imports Autodesk.Revit.DB
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Imports Graphics2DLib
Imports RevitDBOClass = RevitLib.RevitDBOClass
Partial Public Class DecorateClass : Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 获取十字窗门信息
    ''' 1 根据取到的模型墙和平行墙交叉信息，找到洞口，在洞口基础上思考，那些门窗相交
    ''' 2 上下椎管道长度
    ''' 3 洞口宽度
    ''' </summary>
    ''' <param name="colCrossMCD"></param>
    ''' <param name="wallElem"></param>
    ''' <param name="crossObj"></param>
    ''' <param name="windowParam"></param>
    Private Sub GetTJXWindowParam(ByVal colCrossMCD As Collection, _
                               ByVal wallElem As Element, _
                               ByVal crossObj As GraphicsBlock, _
                               ByRef windowParam As Collection, _
                               ByRef QM3DCheckIdClass As QM3DCheckIdClass)
        ' A Nothing or empty collection adds nothing, and windowParam keeps whatever the caller
        ' put in it.
        If Not colCrossMCD Is Nothing AndAlso _
            colCrossMCD.Count <> 0 Then
            Dim iIsSearch As Integer = 0
            Call MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, wallElem, 0.0, iIsSearch)
            ' Wall thickness read from the wall type; it only feeds the half-thickness distance
            ' test further down.
            Dim dblPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wallElem)
            ' If no location graph comes back, the distance test is skipped and every element that
            ' overlaps goes on to the intersection step.
            Dim lineWallLocation As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wallElem)
            Dim crossLineUpHeight As Integer = 0
            Dim crossLineDownHeight As Integer = 0
            ' The band comes from the class fields lineDecoUpHeight and lineDecoDownHeight, so
            ' they must describe the current decoration line before this method is called.
            crossLineUpHeight = lineDecoUpHeight
            crossLineDownHeight = lineDecoDownHeight

            Dim strIsWindowOrDoor As String = String.Empty

            For i = 1 To colCrossMCD.Count
                Dim mcdElem As Element = colCrossMCD.Item(i)
                ' The class name decides whether the element is processed at all; it is also
                ' pushed as the type tag in each result group.
                strIsWindowOrDoor = MemoryProperDataClass.GetComponentClassName(mcdElem, m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                ' Only these three class names continue; any other class is passed over without
                ' touching windowParam or colMCD.
                If strIsWindowOrDoor = "推拉门" OrElse strIsWindowOrDoor = "墙窗" OrElse _
                strIsWindowOrDoor = "墙嵌入窗" Then
                    Dim hostElem As Element = Nothing
                    ' For a FamilyInstance the host is its Host; for an Opening the variable is
                    ' set to the opening itself, so any Opening passes the check below.
                    If TypeOf mcdElem Is FamilyInstance Then
                        hostElem = TryCast(mcdElem, FamilyInstance).Host
                    ElseIf TypeOf mcdElem Is Opening Then
                        hostElem = TryCast(mcdElem, Opening)
                    End If

                    ' Walls are let through even though no host is resolved for them.
                    If Not hostElem Is Nothing OrElse TypeOf mcdElem Is Wall Then
                        Dim mcdUpHeight As Integer = 0
                        Dim mcdDownHeight As Integer = 0
                        Call MemoryProperDataClass.GetMCDRealUDHeight(m_doc, mcdElem, mcdUpHeight, mcdDownHeight)
                        Dim isCrossInt As Integer = 0
                        ' IsCross is true when the element's vertical range overlaps the band; the
                        ' overlap amount written to isCrossInt is not used in this method.
                        If IsCross(crossLineUpHeight, _
                                   crossLineDownHeight, _
                                   mcdUpHeight, _
                                   mcdDownHeight, _
                                   isCrossInt) Then
                            Dim mcdObj As GraphicsBlock = Nothing
                            ' The outline builder depends on the element type; a type that matches
                            ' no branch leaves mcdObj as Nothing and is dropped by the check
                            ' below.
                            If TypeOf mcdElem Is Opening Then
                                mcdObj = BaseGraphy.ConstructHoleLocation(m_doc, mcdElem)
                            ElseIf TypeOf mcdElem Is FamilyInstance Then
                                mcdObj = BaseGraphy.ConstructDoorWindowLocation(m_doc, mcdElem)
                            ElseIf TypeOf mcdElem Is Wall Then
                                mcdObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, mcdElem)
                            End If

                            Dim window_Width As Integer = 0
                            window_Width = 0
                            ' A numeric width is read from a parameter of the element's type; a
                            ' Nothing or non-numeric value leaves 0, and CInt rounds a fractional
                            ' value.
                            Dim windowflag As String = RevitDBOClass.GetProperValue(mcdElem.Document.GetElement(mcdElem.GetTypeId), mcdElem.Document, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6736))
                            If Not windowflag Is Nothing Then
                                If IsNumeric(windowflag) Then
                                    window_Width = CInt(windowflag)
                                End If
                            End If

                            If Not mcdObj Is Nothing Then
                                If Not lineWallLocation Is Nothing Then
                                    '获得墙中心线与洞口的距离,当洞口与墙线重合时才计算
                                    Dim dblDistance As Double = GetTowObjDist(mcdObj, lineWallLocation)
                                    ' Only outlines lying within the wall count; with a 200 mm
                                    ' wall, an outline 150 mm from the centre line is over the 100
                                    ' mm limit and skipped.
                                    If dblDistance > dblPly / 2 Then
                                        Continue For
                                    End If
                                End If
                                ' The outline is adjusted against the wall by MoveMCDEdgeToMid1
                                ' before intersection, so the exposed length is measured on the
                                ' moved outline.
                                Dim moveMcdObj As GraphicsBlock = MoveMCDEdgeToMid1(m_doc, m_app, wallElem, mcdObj)
                                Dim crossPartObj As GraphicsBlock = Nothing
                                crossPartObj = LayerObjectClass.GetCrossPartObj(moveMcdObj, crossObj)
                                ' A missing or zero-length intersection means the element does not
                                ' reach crossObj, so nothing is recorded for it.
                                If Not crossPartObj Is Nothing AndAlso _
                                    crossPartObj.CalcLen > 0 Then
                                    Dim lineDownHeight As Double = 0.0
                                    Dim lineUpHeight As Double = 0.0
                                    Dim exposeLineLength As Double = 0.0
                                    Dim WindowsWidth As Double = 0.0
                                    Dim IsDoor As String = String.Empty
                                    exposeLineLength = crossPartObj.CalcLen
                                    ' The height output is passed as the literal 0.0, so only the
                                    ' width written to WindowsWidth is kept.
                                    Call MemoryProperDataClass.GetMCDWH(m_doc, mcdElem, 0.0, WindowsWidth)
                                    MemoryProperDataClass.GetMCDRealUDHeight(m_doc, mcdElem, lineDownHeight, lineUpHeight)
                                    ' Each matching element appends exactly six values in a fixed
                                    ' order: the two heights, the exposed length, the element
                                    ' width, the class tag and the type width. Readers must step
                                    ' through windowParam six at a time. The three branches differ
                                    ' only in the tag, which equals strIsWindowOrDoor.
                                    If strIsWindowOrDoor = "墙嵌入窗" Then
                                        IsDoor = "墙嵌入窗"
                                        windowParam.Add(lineDownHeight)
                                        windowParam.Add(lineUpHeight)
                                        windowParam.Add(exposeLineLength)
                                        windowParam.Add(WindowsWidth)
                                        windowParam.Add(IsDoor)
                                        windowParam.Add(window_Width)
                                    ElseIf strIsWindowOrDoor = "墙窗" Then
                                        IsDoor = "墙窗"
                                        windowParam.Add(lineDownHeight)
                                        windowParam.Add(lineUpHeight)
                                        windowParam.Add(exposeLineLength)
                                        windowParam.Add(WindowsWidth)
                                        windowParam.Add(IsDoor)
                                        windowParam.Add(window_Width)
                                    ElseIf strIsWindowOrDoor = "推拉门" Then
                                        IsDoor = "推拉门"
                                        windowParam.Add(lineDownHeight)
                                        windowParam.Add(lineUpHeight)
                                        windowParam.Add(exposeLineLength)
                                        windowParam.Add(WindowsWidth)
                                        windowParam.Add(IsDoor)
                                        windowParam.Add(window_Width)
                                    End If
                                    ' Ids are keyed by their string form; the Contains check
                                    ' avoids the exception Collection.Add raises on a duplicate
                                    ' key, and the record makes CalcWindowArea skip this element
                                    ' later.
                                    If Not QM3DCheckIdClass.colMCD.Contains(mcdElem.Id.IntegerValue.ToString) Then
                                        Call QM3DCheckIdClass.colMCD.Add(mcdElem.Id.IntegerValue, mcdElem.Id.IntegerValue.ToString)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    '返回十字窗高度的宽度
    Private Sub GetWindowParam(ByVal colCrossMCD As Collection, _
                               ByVal wallElem As Element, _
                               ByVal crossObj As GraphicsBlock, _
                               ByRef windowParam As Collection)
        ' A Nothing or empty collection returns without adding to windowParam.
        If Not colCrossMCD Is Nothing AndAlso _
            colCrossMCD.Count <> 0 Then
            Dim crossLineUpHeight As Integer = 0
            Dim crossLineDownHeight As Integer = 0
            crossLineUpHeight = lineDecoUpHeight
            crossLineDownHeight = lineDecoDownHeight
            ' wallElem must be a Wall or the cast throws; Width is in feet and 304.8 turns it into
            ' mm, for example 0.5 ft gives 152.4 mm and a distance limit of 76.2 mm.
            Dim dblPly As Double = CType(wallElem, Wall).Width * 304.8
            Dim lineWallLocation As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wallElem)
            Dim hostDownHeight As Integer = 0
            Dim hostUpHeight As Integer = 0
            ' The host range is taken from the curEle field rather than wallElem; hostUpHeight is
            ' later subtracted to give ctdownHeight.
            Call MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, hostDownHeight, hostUpHeight)

            For i = 1 To colCrossMCD.Count
                Dim hostElem As Element = Nothing
                ' Host resolution matches GetTJXWindowParam: the Host for a FamilyInstance, and
                ' the opening itself for an Opening.
                If TypeOf colCrossMCD.Item(i) Is FamilyInstance Then
                    hostElem = TryCast(colCrossMCD.Item(i), FamilyInstance).Host
                ElseIf TypeOf colCrossMCD.Item(i) Is Opening Then
                    hostElem = TryCast(colCrossMCD.Item(i), Opening)
                End If
                Dim mcdUpHeight As Integer = 0
                Dim mcdDownHeight As Integer = 0
                Call MemoryProperDataClass.GetMCDRealUDHeight(m_doc, colCrossMCD.Item(i), mcdUpHeight, mcdDownHeight)
                Dim isCrossInt As Integer = 0
                ' Unlike the other methods, the band overlap is tested before the host check, but
                ' the outcome is the same since both must pass.
                If IsCross(crossLineUpHeight, _
                           crossLineDownHeight, _
                           mcdUpHeight, _
                           mcdDownHeight, _
                           isCrossInt) Then
                    If Not hostElem Is Nothing OrElse TypeOf colCrossMCD.Item(i) Is Wall Then
                        Dim mcdObj As GraphicsBlock = Nothing
                        ' Walls use Graphics2D.GetLocationGraphy; every other type, FamilyInstance
                        ' included, that is not an Opening gets the door/window outline.
                        If TypeOf colCrossMCD.Item(i) Is Wall Then
                            mcdObj = Graphics2D.GetLocationGraphy(m_doc, m_app, colCrossMCD.Item(i))
                        ElseIf TypeOf colCrossMCD.Item(i) Is Opening Then
                            mcdObj = BaseGraphy.ConstructHoleLocation(m_doc, colCrossMCD.Item(i))
                        Else
                            mcdObj = BaseGraphy.ConstructDoorWindowLocation(m_doc, colCrossMCD.Item(i))
                        End If

                        If Not mcdObj Is Nothing Then
                            '获得墙中心线与洞口的距离,当洞口与墙线重合时才计算
                            If Not lineWallLocation Is Nothing Then
                                Dim dblDistance As Double = GetTowObjDist(mcdObj, lineWallLocation)
                                ' Outlines farther from the wall line than half its thickness are
                                ' skipped, as in the other methods.
                                If dblDistance > dblPly / 2 Then
                                    Continue For
                                End If
                            End If
                            Dim moveMcdObj As GraphicsBlock = MoveMCDEdgeToMid1(m_doc, m_app, wallElem, mcdObj)
                            Dim crossPartObj As GraphicsBlock = Nothing
                            crossPartObj = LayerObjectClass.GetCrossPartObj(moveMcdObj, crossObj)
                            If Not crossPartObj Is Nothing AndAlso _
                                crossPartObj.CalcLen > 0 Then
                                Dim ctdownHeight As Double = 0.0
                                Dim width As Double = 0.0
                                Dim height As Double = 0.0
                                Dim isWindowOrDoor As String = String.Empty
                                ' The stored width is the exposed length along crossObj, not the
                                ' element's own width.
                                width = crossPartObj.CalcLen
                                ' Only the second output of GetMCDWH is kept, and it is stored as
                                ' the height.
                                Call MemoryProperDataClass.GetMCDWH(m_doc, colCrossMCD.Item(i), 0.0, height)
                                Dim lineUpHeight As Integer = 0
                                ' Only the second output of GetMCDRealUDHeight is kept; the first
                                ' is passed as a literal.
                                Call MemoryProperDataClass.GetMCDRealUDHeight(m_doc, colCrossMCD.Item(i), 0.0, lineUpHeight)
                                ' ctdownHeight stays 0 when no host was found, as for walls;
                                ' otherwise it is lineUpHeight minus hostUpHeight from curEle.
                                If Not hostElem Is Nothing Then
                                    Dim wallDownHeight As Integer = 0
                                    Call MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, hostElem, 0.0, wallDownHeight)
                                    ctdownHeight = lineUpHeight - hostUpHeight
                                End If
                                isWindowOrDoor = MemoryProperDataClass.GetComponentClassName(colCrossMCD.Item(i), m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                                ' Results here are one MCDInfo object per element rather than flat
                                ' value groups, and no id goes into colMCD, so these elements are
                                ' not excluded from CalcWindowArea.
                                Dim winDoor As New MCDInfo
                                winDoor.ctdownHeight = ctdownHeight
                                winDoor.width = width
                                winDoor.height = height
                                winDoor.isWindowOrDoor = isWindowOrDoor
                                winDoor.Id = CType(colCrossMCD.Item(i), Element).Id.IntegerValue
                                windowParam.Add(winDoor)
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获得墙强弱电，推拉门，墙窗，墙嵌入窗的宽度信息
    ''' </summary>
    ''' <param name="colCrossMCD">强弱电以下开口</param>
    ''' <param name="wallElem"></param>
    ''' <param name="crossObj">坐垫的交线，标高坐垫与墙的交线</param>
    ''' <param name="holeCondition">大于多少就考虑的，墙上开口和元件实体之间大于600的间距就看做是开洞，建模单位要求是mm</param>
    ''' <param name="windowParam">求宽度</param>
    ''' <remarks></remarks>
    Private Sub GetQQWindowParam(ByVal colCrossMCD As Collection, _
                               ByVal wallElem As Element, _
                               ByVal crossObj As GraphicsBlock, _
                               ByVal holeCondition As Double, _
                               ByVal areaHoleCondition As Double, _
                               ByRef windowParam As Collection, _
                               ByRef QM3DCheckIdClass As QM3DCheckIdClass)
        ' A Nothing or empty collection returns without adding to windowParam.
        If Not colCrossMCD Is Nothing AndAlso _
           colCrossMCD.Count <> 0 Then
            ' Thickness comes from Wall.Width in feet times 304.8; the cast needs wallElem to be a
            ' Wall.
            Dim dblPly As Double = CType(wallElem, Wall).Width * 304.8
            Dim lineWallLocation As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wallElem)
            Dim crossLineUpHeight As Integer = 0
            Dim crossLineDownHeight As Integer = 0
            crossLineUpHeight = lineDecoUpHeight
            crossLineDownHeight = lineDecoDownHeight
            For i = 1 To colCrossMCD.Count
                Dim mcdElem As Element = colCrossMCD.Item(i)
                Dim hostElem As Element = Nothing
                If TypeOf mcdElem Is FamilyInstance Then
                    hostElem = TryCast(mcdElem, FamilyInstance).Host
                ElseIf TypeOf mcdElem Is Opening Then
                    ' Here an Opening's Host is used, and elements without a host, walls included,
                    ' are skipped entirely.
                    hostElem = TryCast(mcdElem, Opening).Host
                End If

                If Not hostElem Is Nothing Then
                    Dim mcdUpHeight As Integer = 0
                    Dim mcdDownHeight As Integer = 0
                    Call MemoryProperDataClass.GetMCDRealUDHeight(m_doc, mcdElem, mcdUpHeight, mcdDownHeight)
                    Dim isCrossInt As Integer = 0
                    ' The element must overlap the band from lineDecoUpHeight and
                    ' lineDecoDownHeight; the overlap amount is not used.
                    If IsCross(crossLineUpHeight, _
                               crossLineDownHeight, _
                               mcdUpHeight, _
                               mcdDownHeight, _
                               isCrossInt) Then
                        Dim mcdObj As GraphicsBlock = Nothing
                        ' Openings get the hole outline and every hosted non-Opening gets the
                        ' door/window outline.
                        If TypeOf mcdElem Is Opening Then
                            mcdObj = BaseGraphy.ConstructHoleLocation(m_doc, mcdElem)
                        Else
                            mcdObj = BaseGraphy.ConstructDoorWindowLocation(m_doc, mcdElem)
                        End If

                        If Not mcdObj Is Nothing Then
                            If Not lineWallLocation Is Nothing Then
                                '获得墙中心线与洞口的距离,当洞口与墙线重合时才计算
                                Dim dblDistance As Double = GetTowObjDist(mcdObj, lineWallLocation)
                                ' Outlines farther than half the wall thickness from the wall line
                                ' are skipped.
                                If dblDistance > dblPly / 2 Then
                                    Continue For
                                End If
                            End If
                            ' As in the other width methods, the intersection uses the outline
                            ' moved by MoveMCDEdgeToMid1.
                            Dim moveMcdObj As GraphicsBlock = MoveMCDEdgeToMid1(m_doc, m_app, wallElem, mcdObj)
                            Dim crossPartObj As GraphicsBlock = Nothing
                            crossPartObj = LayerObjectClass.GetCrossPartObj(moveMcdObj, crossObj)
                            If Not crossPartObj Is Nothing AndAlso _
                                crossPartObj.CalcLen > 0 Then
                                Dim lineUpHeight As Double = 0.0
                                Dim exposeLineLength As Double = 0.0
                                Dim WindowsWidth As Double = 0.0
                                Dim WindowsSill As String = String.Empty
                                exposeLineLength = crossPartObj.CalcLen
                                Dim WindowsHeight As Double = 0.0
                                ' Both outputs are kept here, because their product is tested
                                ' against the two area thresholds below.
                                Call MemoryProperDataClass.GetMCDWH(m_doc, mcdElem, WindowsHeight, WindowsWidth)
                                ' Only the second output is kept and stored as lineUpHeight.
                                Call MemoryProperDataClass.GetMCDRealUDHeight(m_doc, mcdElem, 0.0, lineUpHeight)
                                Dim IsDoor As String = MemoryProperDataClass.GetComponentClassName(mcdElem, m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                                ' Elements classed as "底框" are never recorded.
                                If IsDoor <> "底框" Then
                                    WindowsSill = IsDoor
                                    ' Products at or below areaHoleCondition are dropped first,
                                    ' for example 600 × 500 = 300000 against 400000.
                                    If CInt(WindowsHeight) * CInt(WindowsWidth) <= areaHoleCondition Then
                                        Continue For
                                    End If
                                    ' AndAlso binds tighter than OrElse, so an element passes if
                                    ' it has a non-empty class other than "墙嵌入窗", or if its area
                                    ' exceeds holeCondition. A "墙嵌入窗" of 1000 × 500 = 500000 is
                                    ' dropped with holeCondition 600000 but kept with 400000.
                                    If IsDoor <> "" AndAlso _
                                       IsDoor <> "墙嵌入窗" OrElse _
                                       Not (CInt(WindowsHeight) * CInt(WindowsWidth) <= holeCondition) Then
                                        Dim window_Width As Integer = 0
                                        Dim windowflag As String = RevitDBOClass.GetProperValue(mcdElem.Document.GetElement(mcdElem.GetTypeId), mcdElem.Document, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6736))
                                        If Not windowflag Is Nothing Then
                                            If IsNumeric(windowflag) Then
                                                window_Width = CInt(windowflag)
                                            End If
                                        End If
                                        ' Each accepted element appends five values: lineUpHeight,
                                        ' exposed length, width, class name and type width, so
                                        ' readers step through windowParam five at a time.
                                        windowParam.Add(lineUpHeight)
                                        windowParam.Add(exposeLineLength)
                                        windowParam.Add(WindowsWidth)
                                        windowParam.Add(WindowsSill)
                                        windowParam.Add(window_Width)
                                        ' Recording the id makes CalcWindowArea skip this element;
                                        ' the Contains check prevents a duplicate-key exception.
                                        If Not QM3DCheckIdClass.colMCD.Contains(mcdElem.Id.IntegerValue.ToString) Then
                                            Call QM3DCheckIdClass.colMCD.Add(mcdElem.Id.IntegerValue, mcdElem.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    '''  获得墙强弱电，推拉门，墙窗，墙嵌入窗的面积信息
    ''' </summary>
    ''' <param name="colCrossMCD">强弱电以下开口</param>
    ''' <param name="crossObj">坐垫的交线，标高坐垫与墙的交线</param>
    ''' <param name="wallElem">要求是墙，不是避免多线程问题</param>
    ''' <param name="WindowsParam">用来计算面积</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcWindowArea(ByVal colCrossMCD As Collection, _
                              ByVal crossObj As GraphicsBlock, _
                              ByVal wallElem As Element, _
                              ByRef WindowsParam As Collection, _
                              ByRef windowAreaFormula As String, _
                              ByRef widths As Double(), ByRef heights As Double(), ByVal condition As Double, ByRef QM3DCheckIdClass As QM3DCheckIdClass, Optional ByVal isWQM As Boolean = False) As Double
        ' The formula is cleared first, so the caller's value is overwritten even when the method
        ' returns 0.
        windowAreaFormula = ""
        Dim TotalArea As Double = 0
        ' Nothing to total: returns 0, leaving WindowsParam, widths and heights untouched.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If
        ' A Nothing WindowsParam is replaced with a new Collection, which the caller receives
        ' through ByRef.
        If WindowsParam Is Nothing Then
            WindowsParam = New Collection
        End If
        ' wallElem must be a Wall; the thickness in mm is pushed as the first value of each result
        ' group.
        Dim dblPly As Double = CType(wallElem, Wall).Width * 304.8
        Dim dblPlunderBox As Double = 0.0
        '取到墙的最高和最低值
        Dim hostDownHeight As Integer = 0
        Dim hostUpHeight As Integer = 0
        ' The overlap height used for area is measured against the curEle field's range, not
        ' against wallElem.
        Call MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, hostDownHeight, hostUpHeight)
        For i = 1 To colCrossMCD.Count
            Dim mcdElem As Element = colCrossMCD.Item(i)
            '要先去除QM3DCheckClass里的洞口
            If QM3DCheckIdClass.colMCD.Contains(mcdElem.Id.IntegerValue.ToString) Then
                Continue For
            End If
            Dim hostElem As Element = Nothing
            If TypeOf mcdElem Is FamilyInstance Then
                hostElem = TryCast(mcdElem, FamilyInstance).Host
            ElseIf TypeOf mcdElem Is Opening Then
                hostElem = TryCast(mcdElem, Opening).Host
            End If

            ' Elements without a host are skipped unless they are walls.
            If hostElem Is Nothing AndAlso Not TypeOf mcdElem Is Wall Then
                Continue For
            End If
            Dim strIsWindowOrDoor As String = MemoryProperDataClass.GetComponentClassName(mcdElem, m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
            ' "推拉门" is left out here; only "墙窗", "墙嵌入窗" and any Opening regardless of class go on.
            If strIsWindowOrDoor = "墙窗" OrElse _
            strIsWindowOrDoor = "墙嵌入窗" OrElse _
            TypeOf mcdElem Is Opening Then '只保留墙窗和墙嵌入窗
                Dim mcdUpHeight As Integer = 0
                Dim mcdDownHeight As Integer = 0
                Dim isCrossInt As Integer = 0
                Call MemoryProperDataClass.GetMCDRealUDHeight(m_doc, mcdElem, mcdUpHeight, mcdDownHeight)
                ' With isWQM set, the element must also overlap wallElem's own height range; that
                ' overlap amount is discarded.
                If isWQM Then
                    Dim iIsSearchWQC As Integer = 0
                    Dim iIsSearchWQD As Integer = 0
                    Call MemoryProperDataClass.GetWallAbsoluteUDHeight(wallElem.Document, wallElem, iIsSearchWQC, iIsSearchWQD)
                    Dim isCrossWQM As Integer = 0
                    If Not IsCross(iIsSearchWQC, iIsSearchWQD, mcdUpHeight, mcdDownHeight, isCrossWQM) Then
                        Continue For
                    End If
                End If
                ' The overlap amount IsCross writes into isCrossInt is used from here on as the
                ' element's height on this wall.
                If IsCross(hostDownHeight, _
                           hostUpHeight, _
                           mcdUpHeight, _
                           mcdDownHeight, _
                           isCrossInt) Then

                    Dim mcdObj As GraphicsBlock = Nothing
                    If TypeOf mcdElem Is Wall Then
                        mcdObj = Graphics2D.GetLocationGraphy(m_doc, m_app, mcdElem)
                    ElseIf TypeOf mcdElem Is Opening Then
                        mcdObj = BaseGraphy.ConstructHoleLocation(m_doc, mcdElem)
                    Else
                        mcdObj = BaseGraphy.ConstructDoorWindowLocation(m_doc, mcdElem)
                    End If
                    If mcdObj Is Nothing Then
                        Continue For
                    End If
                    Dim crossPartObj As GraphicsBlock = Nothing
                    ' Unlike the width methods, the unmoved outline is intersected with crossObj.
                    crossPartObj = LayerObjectClass.GetCrossPartObj(mcdObj, crossObj)
                    If crossPartObj Is Nothing OrElse _
                    crossPartObj.CalcLen <= 0 Then Continue For
                    Dim doorUpHeight As Double = 0.0
                    Dim doorDownHeight As Double = 0.0
                    ' Embedded windows and openings must also have an area above condition, for
                    ' example 800 × 600 = 480000 is dropped when condition is 500000.
                    If strIsWindowOrDoor = "墙嵌入窗" OrElse TypeOf mcdElem Is Opening Then
                        If Not crossPartObj.CalcLen * isCrossInt > condition Then
                            '墙嵌入窗，墙洞面积要满足大于条件值才卡线
                            Continue For
                        End If
                    End If
                    ' Area adds exposed length times overlap height, for example 1500 × 2100 =
                    ' 3150000 for one window.
                    TotalArea += crossPartObj.CalcLen * isCrossInt '面积要用墙中心线
                    ' Both arrays start at one slot when widths is Nothing and otherwise grow by
                    ' one together, so the caller must pass them both as Nothing or both with
                    ' equal lengths.
                    If widths Is Nothing Then
                        ReDim widths(0)
                        ReDim heights(0)
                    Else
                        ReDim Preserve widths(widths.Length), heights(heights.Length)
                    End If
                    widths(widths.Length - 1) = crossPartObj.CalcLen
                    heights(heights.Length - 1) = isCrossInt

                    ' Each term divides by 1000, so mm values appear as metres, and ends with " +
                    ' "; the final separator is trimmed after the loop.
                    windowAreaFormula += CTDbl(crossPartObj.CalcLen / 1000) & _
                    " * " & CTDbl(isCrossInt / 1000) & " + "
                    '得到墙窗的上下抠线的值
                    doorUpHeight = isCrossInt * 2
                    ' The box starts as twice the overlap height plus twice the exposed length,
                    ' for example 2 × 2100 + 2 × 1500 = 7200. Each side is counted once when the
                    ' element is cut: the length side when the overlap differs from the span
                    ' mcdUpHeight − mcdDownHeight. The height side when the outline length differs
                    ' from the exposed length.
                    doorDownHeight = crossPartObj.CalcLen() * 2
                    If isCrossInt <> mcdUpHeight - mcdDownHeight Then
                        doorDownHeight = crossPartObj.CalcLen()
                    End If
                    If mcdObj.CalcLen <> crossPartObj.CalcLen Then
                        doorUpHeight = isCrossInt
                    End If
                    dblPlunderBox = doorUpHeight + doorDownHeight

                    ' Each counted element appends six values: thickness, box length, type width,
                    ' a height slot, exposed length or 0, and element id, so readers step six at a
                    ' time.
                    WindowsParam.Add(dblPly)
                    WindowsParam.Add(dblPlunderBox)
                    Dim window_Width As Integer = 0
                    Dim heiht_height As Integer = 0
                    window_Width = 0
                    Dim windowflag As String = RevitDBOClass.GetProperValue(mcdElem.Document.GetElement(mcdElem.GetTypeId), mcdElem.Document, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6736))
                    If Not windowflag Is Nothing Then
                        If IsNumeric(windowflag) Then
                            window_Width = CInt(windowflag)
                        End If
                    End If
                    ' The height slot is always 0.
                    heiht_height = 0
                    WindowsParam.Add(window_Width)
                    WindowsParam.Add(heiht_height)
                    ' The exposed length is pushed only when GetCTByWindow returns true for the
                    ' element, otherwise 0.
                    If GetCTByWindow(m_doc, m_app, mcdElem) Then
                        WindowsParam.Add(crossPartObj.CalcLen)
                    Else
                        WindowsParam.Add(0)
                    End If

                    WindowsParam.Add(mcdElem.Id.IntegerValue)
                    ' The id is recorded so later passes, and the Contains check at the loop top,
                    ' skip this element.
                    If Not QM3DCheckIdClass.colMCD.Contains(mcdElem.Id.IntegerValue.ToString) Then
                        QM3DCheckIdClass.colMCD.Add(mcdElem.Id.IntegerValue, mcdElem.Id.IntegerValue.ToString)
                    End If
                End If
            End If
        Next
        ' Removes the trailing three-character " + "; with no terms the formula stays empty.
        If windowAreaFormula.Length > 0 Then
            windowAreaFormula = windowAreaFormula.Substring(0, windowAreaFormula.Length - 3)
        Else
            windowAreaFormula = String.Empty
        End If
        ' The total is in the model's length units squared, and it is 0 when nothing passed the
        ' filters.
        Return TotalArea
    End Function
End Class
