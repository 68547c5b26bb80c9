' Computes wall-face quantities on an elevation for the element being measured: the wall length
' covered by the elevation graphic, the column side length, and the door, window and
' equipment-line opening areas to deduct, each with a readable formula string. GetWqfsParam
' handles one wall at a time. It finds the wall edge nearest CurGraphy and clips it to the
' elevation. It then passes the wall location line, projected onto the elevation, to
' CalcWindowArea, CalcDoorArea and CalcMLCArea. CalcWindowArea reads the fields lineDecoUpheight
' and lineDecoDownheight, which GetLineDecorateUpDownheight sets per wall, so that call must come
' first. GetCTByWindow, GetCTAttachWall and GetCTOutWall decide whether a window meets a colCT
' element lying outside its wall.
Imports System.Math
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitLib

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase


    '墙立面
    '柱立面
    '门窗集合
    '包问轮廓集合
    '次梁
    '房间集合

    ''' <summary>
    ''' 计算外墙外侧窗的粉刷面积
    ''' </summary>
    ''' <param name="QM3DCheckIdClass"></param>
    ''' <param name="wlist"></param>
    ''' <param name="len"></param>
    ''' <param name="PolePartLen"></param>
    ''' <param name="DoorArea"></param>
    ''' <param name="WallHeight"></param>
    ''' <param name="WallPly"></param>
    ''' <param name="windowsPapram"></param>
    ''' <param name="doorParam"></param>
    ''' <param name="DoorAreaFormula"></param>
    ''' <param name="WindowAreaFormula"></param>
    ''' <param name="mlcAreaFormula"></param>
    ''' <param name="DoorWindowAreaFormula"></param>
    ''' <param name="IntOutParam"></param>
    ''' <remarks></remarks>
    Private Sub GetWqfsParam(ByRef QM3DCheckIdClass As QM3DCheckIdClass, ByVal wlist As List(Of Wall), ByRef len As Integer, ByRef PolePartLen As Double, ByRef DoorArea As Integer, ByVal WallHeight As Integer, ByRef WallPly As Integer, ByRef windowsPapram As Collection,
                                ByRef doorParam As Collection, ByRef DoorAreaFormula As String,
                                ByRef WindowAreaFormula As String, ByRef mlcAreaFormula As String, ByRef DoorWindowAreaFormula As String, ByVal IntOutParam As Collection)
        ' Holds only the current wall's window area; it is assigned afresh for each wall before
        ' being added into DoorArea.
        Dim WindowArea As Double

        ' A processed wall appends six entries to IntOutParam. A wall skipped with Continue For
        ' appends nothing. A wall whose CrossWallObj is still Nothing appends a zero group and
        ' ends the loop, so later walls are not processed.
        For i = 0 To wlist.Count - 1
            Dim elmW As Wall = wlist(i)

            '地面线上延高度、下延高度
            GetLineDecorateUpDownheight(m_doc, elmW, curEle, Me.lineDecoUpheight, Me.lineDecoDownheight)

            ' Set only on the parallel branch below; if it is still Nothing afterwards, the zero
            ' group is written and the loop exits.
            Dim CrossWallObj As GraphicsBlock = Nothing

            '计算墙面积时控制长度的轮廓与墙的相交线
            Dim wallCTCrossObj As GraphicsBlock = Nothing
            '墙的定位线
            Dim legw As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elmW)

            '墙的边线
            Dim wallBorderObj As GraphicsBlock = Nothing

            '墙的左右平行中线，用于获取墙的延伸边线
            Dim wallEdgeMidLineObjs() As GraphicsBlock = Me.GetWallSideParallelMidLine(elmW, True)

            ' Integer.MaxValue acts as a sentinel for the nearest-distance search. After the
            ' search it holds the distance to the chosen edge and is reused at the move step as
            ' the shift amount.
            Dim tempLen As Double = 2147483647

            ' Picks the side edge nearest to CurGraphy by absolute distance; strict < keeps the
            ' earlier edge on ties. For example, distances 120 and 80 pick the second edge, and
            ' tempLen becomes 80.
            If wallEdgeMidLineObjs IsNot Nothing Then
                For Each item In wallEdgeMidLineObjs
                    Dim temp As Double = System.Math.Abs(Me.GetTwoObjDist(CurGraphy, item))
                    If temp < tempLen Then
                        wallBorderObj = item
                        tempLen = temp
                    End If
                Next
            End If

            '如果墙边线与立面线平行重合,则计算墙边线与立面线的交线
            If LayerObjectClass.IsParallelObj(CurGraphy, legw) Then

                ' The nearest side edge becomes the line that bounds the measured wall length.
                wallCTCrossObj = wallBorderObj

                ' With no side edge, this wall is skipped without adding anything to IntOutParam.
                If wallCTCrossObj Is Nothing Then

                    Continue For

                End If

                ' For a polyline elevation graphic, the side edge is replaced by the extended side
                ' line built against colWallLB.
                If TypeOf (CurGraphy) Is PolyLineBlock Then

                    wallCTCrossObj = GetWallExtensionSideLine(elmW, wallCTCrossObj, colWallLB)

                End If

                Dim p1 As New PointDouble
                Dim p2 As New PointDouble

                ' p1, the edge's start point, is the target direction for shifting CurGraphy by
                ' tempLen onto the edge line, so the overlap taken next is measured on the edge
                ' itself.
                wallCTCrossObj.GetBegEndPoint(p1, p2)

                Dim moveObj = LayerObjectClass.GetMoveObj(CurGraphy, tempLen, p1)

                CrossWallObj = LayerObjectClass.GetCrossPartObj(wallCTCrossObj, moveObj)

                ' No overlap between the edge and the shifted elevation graphic means no length
                ' for this wall, so it is skipped with no output.
                If CrossWallObj Is Nothing Then

                    Continue For

                End If

            End If

            '墙厚度
            WallPly = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, elmW)

            '将墙定位线平移到立面，获取门窗洞的位置 

            Dim moveToWallLocationLine As GraphicsBlock = GetDecorateMoveToWallLocationLine(elmW, curEle)

            ' The overlap of the wall location line with its copy moved onto the elevation is the
            ' stretch on which door, window and equipment-line openings are measured.
            Dim wallLocateLineToWallElevationLine As GraphicsBlock = Nothing

            wallLocateLineToWallElevationLine = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(legw, moveToWallLocationLine)

            ' Only reached when the wall line is not parallel to CurGraphy. The group then holds
            ' CurGraphy's full length, zero column length, the height, zero area and two empty
            ' collections.
            If CrossWallObj Is Nothing Then

                '若墙体长度未计算成功
                IntOutParam.Add(CurGraphy.CalcLen())
                IntOutParam.Add(0)
                IntOutParam.Add(WallHeight)
                IntOutParam.Add(0)
                IntOutParam.Add(New Collection())
                IntOutParam.Add(New Collection())

                Exit For

            End If

            ' len is an Integer, so the Double length is rounded on assignment.
            len = CrossWallObj.CalcLen()

            Dim returnCTAndPoleObj() As GraphicsBlock = Nothing

            '获取墙柱长度
            PolePartLen = Me.CalcColumeSideLenBaoWen(colPole, colWallLB, elmW, CurGraphy, CrossWallObj, returnCTAndPoleObj, Me.colLineBaowen, colRoom, QM3DCheckIdClass)

            '获取特殊窗洞口组合参数
            windowsPapram = Nothing

            ' windowsPapram was set to Nothing just before, so CalcWindowArea creates a new
            ' collection that holds only this wall's windows; doorParam is reset the same way for
            ' CalcDoorArea.
            WindowArea = CalcWindowArea(colMCD, wallLocateLineToWallElevationLine, elmW, linearDecoHoleCondition,
                                                    windowsPapram, WindowAreaFormula, QM3DCheckIdClass)
            doorParam = Nothing

            '计算主梁中，减去构件门相交部分
            DoorArea = CalcDoorArea(colMCD, wallLocateLineToWallElevationLine, 0, elmW, doorParam, DoorAreaFormula, QM3DCheckIdClass)
            ' DoorArea is an Integer, so each added Double area is rounded. The final value is
            ' doors plus windows plus equipment-line openings.
            DoorArea = DoorArea + WindowArea


            '计算设备线面积
            Dim mcd_mlc As String = String.Empty

            Dim iMlcArea As Double = CalcMLCArea(colMCD, wallLocateLineToWallElevationLine, curEle, elmW, mcd_mlc,
                                                     QM3DCheckIdClass)

            '设备线中的门窗面积计入到成品里面
            DoorArea = DoorArea + iMlcArea


            ' Each wall's equipment-line formula piece ends with "+"; the trailing separator is
            ' cut off after the loop.
            If mcd_mlc.Length > 0 Then

                mlcAreaFormula = mlcAreaFormula & mcd_mlc & "+"

            End If

            ' Group order, which readers of IntOutParam rely on: length, column side length,
            ' height, deducted area, door parameters, window parameters.
            IntOutParam.Add(len)
            IntOutParam.Add(PolePartLen)
            IntOutParam.Add(WallHeight)
            IntOutParam.Add(DoorArea)
            IntOutParam.Add(doorParam)
            IntOutParam.Add(windowsPapram)

        Next
        ' The accumulated terms end with "+". Substring drops that last character before the label
        ' and unit are added, so "1.2*1.5+" becomes "门面积=1.2*1.5m²". An empty string is left
        ' unlabelled.
        If DoorAreaFormula.Length > 0 Then
            DoorAreaFormula = "门面积=" & DoorAreaFormula.Substring(0, DoorAreaFormula.Length - 1) & "m²"
        End If

        If WindowAreaFormula.Length > 0 Then
            WindowAreaFormula = "窗面积=" & WindowAreaFormula.Substring(0, WindowAreaFormula.Length - 1) & "m²"
        End If

        DoorWindowAreaFormula = DoorAreaFormula & WindowAreaFormula

        If mlcAreaFormula.Length > 0 Then
            mlcAreaFormula = "设备线门窗面积=" & mlcAreaFormula.Substring(0, mlcAreaFormula.Length - 1) & "m²"
        End If

        ' The combined text joins the door, window and equipment-line parts with no separator, and
        ' empty parts add nothing.
        DoorWindowAreaFormula = DoorAreaFormula & WindowAreaFormula & mlcAreaFormula

    End Sub

    ''' <summary>
    ''' Returns the sum of overlap length times crossing height for every window-type element whose
    ''' vertical range crosses the current band and whose location line overlaps crossObj. For each
    ''' counted window it appends five values to WindowsParam and adds the element id to
    ''' QM3DCheckIdClass. Lengths are used as given, and formula terms divide each length by 1000.
    ''' </summary>
    Private Function CalcWindowArea(ByVal colCrossMCD As Collection, crossObj As GraphicsBlock _
                                    , ByVal wall As Autodesk.Revit.DB.Element, condition As Double,
                                    ByRef WindowsParam As Collection, ByRef windowAreaFormula As String, ByRef QM3DCheckIdClass As QM3DCheckIdClass, Optional ByRef winCBFormula As String = "") As Double

        ' Saved so the per-window terms appended in the loop can be thrown away and replaced by
        ' grouped terms at the end.
        Dim priorWindowAreaFormula As String = windowAreaFormula
        Dim windowArea As Double = 0
        Dim WindowPartLenRecord() As GraphicsBlock = Nothing
        Dim WindowHeightRecord() As Double = Nothing

        ' With no candidates, 0 is returned and neither WindowsParam nor the formula is touched.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then

            Return 0

        Else

            Dim ihd As Integer = 0
            Dim iOpenHeight As Integer = 0
            ' The band set for this wall by GetLineDecorateUpDownheight. IsCross tests it against
            ' each window's real low and high heights and returns hostDist, which is used as the
            ' counted window height.
            ihd = lineDecoUpheight
            iOpenHeight = lineDecoDownheight
            ' A collection passed in by the caller is kept, so the new entries are appended after
            ' existing ones.
            If WindowsParam Is Nothing Then

                WindowsParam = New Collection

            End If

            Dim wallPly As Double = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wall)

            Dim winWidth As Double = 0

            Dim distWinHostEnd As Double = 0
            Dim distWinHostNext As Double = 0

            ' distWinHostNext receives the wall's upper height; it decides below whether a window
            ' reaches the wall top.
            MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, distWinHostEnd, distWinHostNext)

            ' VB Collection indexing is 1-based.
            For i = 1 To colCrossMCD.Count
                Dim mcd As Element = colCrossMCD(i)
                ' Only the two window type values are processed; elements of any other type are
                ' skipped.
                Dim sType As String = RevitLib.RevitDBOClass.GetProperValue(mcd, PubModule.m_doc, PropetyString.s_MCDType)
                '窗
                If sType = PubData.c_MCDTypeRWindow OrElse sType = PubData.c_MCDTypeRSWindow Then

                    Dim mcdLowHeight As Double = 0

                    Dim mcdUpHeight As Double = 0

                    MemoryProperDataClass.GetMCDRealUDHeight(PubModule.m_doc, mcd, mcdLowHeight, mcdUpHeight)

                    Dim hostDist As Double = 0

                    If BaseGraphy.IsCross(ihd, iOpenHeight, mcdLowHeight, mcdUpHeight, hostDist) Then

                        Dim mcdHost As Element = Nothing

                        If TypeOf (mcd) Is FamilyInstance Then

                            mcdHost = CType(mcd, FamilyInstance).Host

                        ElseIf TypeOf (mcd) Is Opening Then

                            mcdHost = CType(mcd, Opening).Host

                        End If

                        ' Continues for hosted family instances, hosted openings, or Wall
                        ' elements; Wall elements take their location line from Graphics2D.
                        If mcdHost IsNot Nothing OrElse TypeOf (mcd) Is Wall Then

                            Dim DoorWindowHeight As Double = 0
                            MemoryProperDataClass.GetMCDWH(PubModule.m_doc, mcd, 0, DoorWindowHeight)

                            If DoorWindowHeight = 0 Then

                                Dim wallLowHeight As Integer = 0
                                Dim wallUpheight As Integer = 0

                                MemoryProperDataClass.GetMCDRealUDHeight(PubModule.m_doc, mcd, wallLowHeight, wallUpheight)

                                DoorWindowHeight = Abs(wallLowHeight - wallUpheight)

                            End If

                            Dim windowLocationLine As GraphicsBlock = Nothing

                            ' The location line is built differently for walls, openings and other
                            ' family instances.
                            If TypeOf (mcd) Is Wall Then

                                windowLocationLine = Graphics2DLib.Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, mcd)

                            ElseIf TypeOf (mcd) Is Opening Then

                                windowLocationLine = ConstructHoleLocation(PubModule.m_doc, mcd)

                            Else

                                windowLocationLine = ConstructDoorWindowLocation(PubModule.m_doc, mcd)

                            End If

                            If windowLocationLine IsNot Nothing Then

                                Dim windowCrossCrossLine As GraphicsBlock = Nothing

                                windowCrossCrossLine = LayerObjectClass.GetCrossPartObj(windowLocationLine, crossObj)

                                ' A missing or zero-length overlap with crossObj contributes
                                ' nothing.
                                If windowCrossCrossLine IsNot Nothing AndAlso windowCrossCrossLine.CalcLen > 0 Then

                                    '当窗户为开洞时，将窗洞计算到实际窗中
                                    If (sType <> PubData.c_MCDTypeRSWindow AndAlso TypeOf (mcd) IsNot Opening) OrElse (windowCrossCrossLine.CalcLen * hostDist) > condition Then

                                        ' Ordinary windows that are not Openings are always
                                        ' counted. The second window type and Openings count only
                                        ' when overlap×height exceeds condition; for example,
                                        ' 800×1000 = 800000 counts only if condition is smaller.
                                        windowArea = windowArea + windowCrossCrossLine.CalcLen * hostDist

                                        ' The two arrays grow together, so the same index pairs an
                                        ' overlap line with its height for the grouping step.
                                        If WindowPartLenRecord Is Nothing Then

                                            ReDim WindowPartLenRecord(0)

                                            ReDim WindowHeightRecord(0)

                                        Else

                                            ReDim Preserve WindowPartLenRecord(UBound(WindowPartLenRecord) + 1)

                                            ReDim Preserve WindowHeightRecord(UBound(WindowHeightRecord) + 1)

                                        End If
                                        WindowPartLenRecord(UBound(WindowPartLenRecord)) = windowCrossCrossLine

                                        WindowHeightRecord(UBound(WindowHeightRecord)) = hostDist

                                        ' A temporary per-window term in metres; it is replaced by
                                        ' grouped terms after the loop.
                                        windowAreaFormula = windowAreaFormula & CTDbl(windowCrossCrossLine.CalcLen / 1000) & "*" & CTDbl((hostDist) / 1000) & "+"

                                        ' A window reaching the wall top (within 1) gets length
                                        ' plus two heights; otherwise it gets the full perimeter.
                                        ' For 1200 by 1500 this gives 4200 in the first case and
                                        ' 5400 in the second.
                                        If distWinHostNext >= mcdUpHeight OrElse Abs(distWinHostNext - mcdUpHeight) < 1 Then

                                            winWidth = windowCrossCrossLine.CalcLen + hostDist * 2

                                        Else

                                            winWidth = (windowCrossCrossLine.CalcLen + hostDist) * 2

                                        End If

                                        ' Five entries per counted window, in order: wall
                                        ' thickness, winWidth, family number, 100, and the length
                                        ' counted against colCT.
                                        WindowsParam.Add(wallPly)

                                        WindowsParam.Add(winWidth)

                                        Dim iWindName As Integer = 0
                                        Dim iWindNum As Integer = 100
                                        iWindName = 0
                                        ' Read from the window's type element; a missing or
                                        ' non-numeric value leaves 0.
                                        Dim temp As String = RevitDBOClass.GetProperValue(mcd.Document.GetElement(mcd.GetTypeId), mcd.Document, PropetyString.i_manufaturerFamily)
                                        If temp IsNot Nothing AndAlso IsNumeric(temp) Then
                                            iWindName = CInt(temp)
                                        End If
                                        WindowsParam.Add(iWindName)
                                        WindowsParam.Add(iWindNum)

                                        ' The fifth entry is the overlap length only when the
                                        ' window meets a colCT element lying outside its wall;
                                        ' otherwise it is 0.
                                        If GetCTByWindow(PubModule.m_doc, PubModule.m_app, mcd) Then
                                            WindowsParam.Add(windowCrossCrossLine.CalcLen)
                                        Else
                                            WindowsParam.Add(0)
                                        End If


                                        ' Keyed by the id string, so each element is recorded once
                                        ' even across repeated calls.
                                        If Not QM3DCheckIdClass.colMCD.Contains(mcd.Id.IntegerValue.ToString) Then
                                            QM3DCheckIdClass.colMCD.Add(mcd.Id.IntegerValue, mcd.Id.IntegerValue.ToString)
                                        End If
                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            Next '每一个构件操作

            ' Merges windows whose length and height both match within 1, and marks merged entries
            ' Nothing so they are not listed again. Three 1200×1500 windows and one 900×1500
            ' window give "×1.2*1.5*3+×0.9*1.5+".
            If WindowPartLenRecord IsNot Nothing Then
                windowAreaFormula = priorWindowAreaFormula
                Dim sameWinNum As Integer = 1
                For i = 0 To WindowPartLenRecord.Length - 1
                    If WindowPartLenRecord(i) IsNot Nothing Then
                        Dim len1 As Double = WindowPartLenRecord(i).CalcLen()
                        Dim height1 As Double = WindowHeightRecord(i)
                        For j = i + 1 To UBound(WindowPartLenRecord)
                            If WindowPartLenRecord(j) IsNot Nothing AndAlso (Abs(WindowPartLenRecord(j).CalcLen() - len1) < 1 And Abs(WindowHeightRecord(j) - height1) < 1) Then
                                sameWinNum = sameWinNum + 1
                                WindowPartLenRecord(j) = Nothing
                            End If
                        Next
                        If sameWinNum = 1 Then
                            windowAreaFormula = windowAreaFormula & "×" & CTDbl(len1 / 1000) & ("*") & CTDbl(height1 / 1000) & "+"
                        Else
                            windowAreaFormula = windowAreaFormula & "×" & CTDbl(len1 / 1000) & ("*") & CTDbl(height1 / 1000) & ("*") & sameWinNum & "+"
                        End If
                        ' Reset so the next distinct size starts its count at one.
                        sameWinNum = 1
                    End If
                Next
            End If
            Return windowArea

        End If

    End Function

    ''' <summary>
    ''' 窗是否与次梁连接
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="window"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCTByWindow(ByVal doc As Document, ByVal app As Application, ByVal window As Element) As Boolean

        ' Without any colCT elements no window can match.
        If colCT Is Nothing OrElse colCT.Count = 0 Then

            Return False

        End If

        '获取窗高度
        Dim winHigh As Double = 0
        ' Only the window's upper height is read; it is compared with each element's upper height.
        MemoryProperDataClass.GetMCDRealUDHeight(doc, window, 0, winHigh)

        ' The first element whose top is within 10 of the window top, and whose area outline
        ' crosses the window line, decides the result; later elements are not tried.
        For Each ct As Element In colCT

            Dim ctHigh As Double = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(doc, PubModule.m_app, ct, 0, ctHigh)

            If Abs(winHigh - ctHigh) < 10 Then

                Dim winLine As GraphicsBlock = BaseGraphy.ConstructDoorWindowLocation(doc, window)

                If winLine IsNot Nothing Then

                    '获取次梁线
                    Dim ctArea As GraphicsBlock = Nothing

                    MemoryProperDataClass.GetComponentAreaGraphy(doc, app, ct, ctArea)

                    If ctArea IsNot Nothing AndAlso ctArea.CalcArea() > 0 Then

                        If GraphyMath.GetLineAreaCrossLen(winLine, ctArea) > 0 Then

                            '判断大于10的窗中心点在次梁外部
                            Dim getObjPoint As New PointDouble

                            '测试线与次梁相交线
                            CurGraphy.GetBegEndPoint(getObjPoint, New PointDouble)

                            '获取次梁相交墙
                            Dim ctattachwall As Element = GetCTAttachWall(ct)

                            ' CurGraphy's start point serves as the test point. Without an
                            ' attached wall the answer is False, with no further elements tried.
                            If ctattachwall Is Nothing Then

                                Return False

                            End If

                            Dim wallGraphy As GraphicsBlock = Nothing

                            ' The wall's location line gives the two points that define the wall
                            ' line for the side test.
                            BaseGraphy.GetLocationGraphy(doc, app, ctattachwall, wallGraphy)

                            Dim wallBPT As New PointDouble
                            Dim wallEPT As New PointDouble

                            wallGraphy.GetBegEndPoint(wallBPT, wallEPT)

                            '若次梁在轮廓外侧，则返回TRUE
                            If GetCTOutWall(ct, ctArea, wallBPT, wallEPT, getObjPoint, Nothing) Then

                                Return True

                            Else

                                Return False

                            End If

                        End If

                    End If

                End If

            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' 获取CT次梁是否在墙外
    ''' </summary>
    ''' <param name="ctElem">CT次梁</param>
    ''' <param name="CTObj">CT次梁组合对象</param>
    ''' <param name="wallBPT">墙起点</param>
    ''' <param name="wallEPT">墙终点</param>
    ''' <param name="curGraphyPt">当前对象所在位置</param>
    ''' <param name="realPt">输出进入墙的点</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCTOutWall(ByVal ctElem As Element, ByVal CTObj As GraphicsBlock _
                                  , ByVal wallBPT As PointDouble, ByVal wallEPT As PointDouble, ByVal curGraphyPt As PointDouble, ByRef realPt() As PointDouble) As Boolean

        ' Elements that fail IsCT are never reported as outside.
        Dim judgeClass As New Judgement

        If Not judgeClass.IsCT(PubModule.m_doc, ctElem) Then

            Return False

        End If

        '次梁定位线
        Dim ctLineObj As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ctElem)

        If ctLineObj Is Nothing Then

            Return False

        End If

        '获取垂直点
        Dim judgePt As New PointDouble
        ctLineObj.GetBegEndPoint(judgePt, New PointDouble)
        ' The perpendicular distance from the location line's start to the wall line. Shifting the
        ' line by it toward wallBPT should bring it onto the wall line, which the containment test
        ' below checks.
        Dim distMove As Double = ComponentMath.CalcDistance(ComponentMath.NormalLineInterSect(judgePt, wallBPT, wallEPT), judgePt)
        Dim moveObj As GraphicsBlock = LayerObjectClass.GetMoveObj(ctLineObj, distMove, wallBPT)

        If moveObj Is Nothing Then

            Return False

        End If

        Dim moveObjBpt As New PointDouble
        Dim moveObjEpt As New PointDouble
        moveObj.GetBegEndPoint(moveObjBpt, moveObjEpt)

        '判断定位线平移后是否与墙平行重合
        If Not ComponentMath.IsLineCantionLine(wallBPT, wallEPT, moveObjBpt, moveObjEpt, False) Then

            ' If the shifted line does not lie on the wall line, the element is not treated as
            ' running along this wall.
            Return False

        End If

        '次梁轮廓在定位线侧的点集合
        Dim sidePt() As PointDouble = Nothing

        ' Side points come only from polyline children of a UnionBlock. For any other outline
        ' sidePt stays Nothing, so the result is False.
        If TypeOf CTObj Is UnionBlock Then

            Dim childSubObj As GraphicsBlock = Nothing

            Dim sidePtArr() As PointDouble = Nothing

            For i = 1 To CType(CTObj, UnionBlock).data.Count

                childSubObj = CType(CTObj, UnionBlock).data(i)

                If TypeOf childSubObj Is PolyLineBlock Then

                    For ii = 0 To CType(childSubObj, PolyLineBlock).ps.Length - 1

                        If sidePtArr Is Nothing Then

                            ReDim sidePtArr(0)

                        Else

                            ReDim Preserve sidePtArr(UBound(sidePtArr) + 1)

                        End If

                        sidePtArr(UBound(sidePtArr)) = CType(childSubObj, PolyLineBlock).ps(ii)

                    Next

                End If

            Next

            If Not sidePtArr Is Nothing Then
                ' Removes repeated points and points matching the shifted line's ends, leaving the
                ' outline points away from the wall line.
                Call DeleteSamePs(sidePtArr, moveObjBpt, moveObjEpt, sidePt)
            End If

        End If

        '获取测试点到次梁的距离=距离轮廓线的距离
        Dim curPtCtSideIntersect As PointDouble = ComponentMath.NormalLineInterSect(curGraphyPt, wallBPT, wallEPT)
        ' The angle of the perpendicular from the test point to the wall line tells which side of
        ' the wall the point lies on. The distance is rounded to Integer.
        Dim testPtCtSideAngle As Double = ComponentMath.GetLineAngle(curGraphyPt, curPtCtSideIntersect)
        Dim testPtCtSideIntersectLen As Integer = ComponentMath.CalcDistance(curGraphyPt, curPtCtSideIntersect)

        '最远点到墙的距离
        Dim ctSideIntersect As PointDouble
        Dim SideWallAngle As Double
        '判断次梁下第一个点与当前测试点到墙的距离，是否小于次梁下第一个点到墙的距离
        If sidePt IsNot Nothing Then

            ' A side point is kept when it lies on the same side as the test point and farther
            ' from the wall. With a test point 200 away, a same-side point 350 away is kept.
            For i = 0 To sidePt.Length - 1

                ctSideIntersect = ComponentMath.NormalLineInterSect(sidePt(i), wallBPT, wallEPT)

                SideWallAngle = ComponentMath.GetLineAngle(sidePt(i), ctSideIntersect)

                '夹角相同时，且距离大于测试点则返回true
                If ComponentMath.IsSameAngle1(testPtCtSideAngle, SideWallAngle) AndAlso CInt(ComponentMath.CalcDistance(sidePt(i), ctSideIntersect)) > testPtCtSideIntersectLen Then

                    If realPt Is Nothing Then

                        ReDim realPt(0)

                    Else

                        ReDim Preserve realPt(UBound(realPt) + 1)

                    End If

                    realPt(UBound(realPt)) = sidePt(i)

                End If

            Next

        End If

        '判断realpt
        If realPt Is Nothing OrElse realPt.Length <> 2 Then

            ' Exactly two qualifying points are required; one, three or none give False.
            Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' 删除和cad端相同的点
    ''' </summary>
    ''' <param name="ps"></param>
    ''' <remarks></remarks>
    Private Sub DeleteSamePs(ByVal ps() As PointDouble, ByVal midLinePt1 As PointDouble, ByVal midLinePt2 As PointDouble, ByRef newPs() As PointDouble)

        ' The first input point is always kept, even if it equals a midline end. The caller passes
        ' an array with at least one element.
        ReDim newPs(0)

        newPs(0) = ps(0)

        Dim bFlag As Boolean

        For i = 1 To ps.Length - 1

            bFlag = False

            ' Each point is compared with every earlier input point, so a repeated point is
            ' dropped even if its first copy was excluded for matching a midline end.
            For j = 0 To i - 1

                If ComponentMath.IsSamePoint(ps(i), ps(j)) Then

                    bFlag = True

                    Exit For

                End If
            Next

            If Not bFlag AndAlso Not ComponentMath.IsSamePoint(ps(i), midLinePt1) AndAlso Not ComponentMath.IsSamePoint(ps(i), midLinePt2) Then

                ReDim Preserve newPs(UBound(newPs) + 1)

                newPs(UBound(newPs)) = ps(i)

            End If

        Next

    End Sub

    ''' <summary>
    ''' 获取次梁所在墙
    ''' </summary>
    ''' <param name="ctelem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCTAttachWall(ByVal ctelem As Element) As Element

        ' Without walls there is nothing to attach to.
        If colWall Is Nothing OrElse colWall.Count = 0 Then

            Return Nothing

        End If

        If colWall IsNot Nothing AndAlso colWall.Count > 0 Then

            Dim absHeigh As Integer = 0
            Dim absLowHeigh As Integer = 0

            ' The element's absolute low and high heights, compared below with each wall's
            ' vertical range.
            MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, ctelem, absLowHeigh, absHeigh)

            Dim crossObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(ctelem)

            For Each wallObj As Element In colWall

                Dim absHeight1 As Integer = 0
                Dim absLowHeight1 As Integer = 0

                ' Returns the first wall whose range crosses the element's range widened by 10 on
                ' each side and whose plan graphic overlaps the element's area outline.
                MemoryProperDataClass.GetWallAbsoluteUDHeight(wallObj.Document, wallObj, absLowHeight1, absHeight1)

                '次梁上下偏移10mm
                If BaseGraphy.IsCross(absHeigh + 10, absLowHeigh - 10, absLowHeight1, absHeight1, 0) Then

                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(GetWallGraphy(wallObj), crossObj) Then

                        Return wallObj

                    End If

                End If

            Next

        Else

            Return Nothing

        End If

        ' No wall met both tests.
        Return Nothing

    End Function

    ''' <summary>
    ''' 将设备线边线往中线平移
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elm"></param>
    ''' <param name="mcdLineObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MoveMCDEdgeToMid1(ByVal doc As Document, ByVal app As Application, ByVal elm As Element, ByVal mcdLineObj As GraphicsBlock) As GraphicsBlock
        Dim p3 As New PointDouble
        Dim p4 As New PointDouble
        mcdLineObj.GetBegEndPoint(p3, p4)

        Dim elmGraph As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, elm)
        Dim glP1 As New PointDouble
        Dim glP2 As New PointDouble
        elmGraph.GetBegEndPoint(glP1, glP2)
        ' The perpendicular distance from the start of elm's own line to mcdLineObj. It is the
        ' shift amount toward that start point.
        Dim hostDist As Double = GraphicsMathLib.ComponentMath.GetPtToLine(p3, p4, glP1)
        ' Lines already within 1 of elm's line are returned unchanged.
        If Abs(GetTwoObjDist(mcdLineObj, elmGraph)) < 1 Then
            Return mcdLineObj
        Else
            ' A zero or negative distance also leaves the line unmoved; only a positive distance
            ' moves it toward glP1.
            If hostDist <= 0 Then
                Return mcdLineObj
            Else
                Return LayerObjectClass.GetMoveObj(mcdLineObj, hostDist, glP1)
            End If
        End If

    End Function

End Class
