' Works out two kinds of wall-finish measurement for a room decoration. CalcColumeSideLen pairs
' each room line with its nearest wall side line, finds columns on the same level whose outline
' meets the room line and whose height range overlaps the wall's, and returns a net length from
' their overlaps. GetTJXParam handles each wall of each room in turn. It measures the opening
' along the wall, gathers door, window, sill and MLC deductions, collects window records through
' GetTJXWindowParam, and appends one positional ten-value record per wall. MoveMCDEdgeToMid1
' shifts a door or window line onto the wall's location line so overlaps can be taken against it.
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports ElevationLib
Imports CptLib
Imports RevitLib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

#Region "画面函数"

    ''' <summary>
    ''' 获取墙面阴角墙柱面边线圈
    ''' </summary>
    '墙柱面边线转成的多段线集————目前适用于矩形柱
    Public Function CalcColumeSideLen(elem As Dictionary(Of GraphicsBlock, Microsoft.VisualBasic.Collection), DedMcmPRECISION As Double,
                                      colCrossPole As Microsoft.VisualBasic.Collection, colCrossRoom As Microsoft.VisualBasic.Collection, colCrossWall As Microsoft.VisualBasic.Collection,
                                      colLineDecorateOrBW As Microsoft.VisualBasic.Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass, wallUpheight As Double,
                                      wallDownheight As Double) As Double

        ' Running total handed back to the caller; it collects column side lengths across every
        ' room line and is returned unchanged as 0.0 when there are no columns or no rooms.
        Dim deductLen As Double = 0.0

        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return deductLen
        End If
        ' Level of the current element; only columns resolving to this same level id are counted
        ' further down.
        Dim elevationid As ElementId = Elevation.GetElementElevationID(m_doc, curEle)

        Dim closestCADLine As GraphicsBlock = Nothing

        If elem Is Nothing OrElse elem.Count = 0 Then
            Return deductLen
        End If
        ' Keys and Values of a Dictionary enumerate in matching order, so index m pairs a room
        ' line rooms(m) with its own wall collection walls(m).
        Dim rooms As Dictionary(Of GraphicsBlock, Microsoft.VisualBasic.Collection).KeyCollection = elem.Keys
        Dim walls As Dictionary(Of GraphicsBlock, Microsoft.VisualBasic.Collection).ValueCollection = elem.Values
        ' Spatial index of column areas keyed by column id, so each room line only tests columns
        ' whose bounding box it touches instead of every crossing column.
        Dim QtreeComponent As QuadTreeClass = New QuadTreeClass
        '创造柱四叉树,将柱的面域放入四叉树,四叉树的Id为柱的Id
        For Each pole As Autodesk.Revit.DB.Element In colCrossPole
            '柱不是异性柱（2019.5.21）*****
            Dim shipWindowParams As List(Of Parameter) = pole.GetParameters("无半径")
            ' Columns whose first 无半径 parameter reads 是 are left out of the index and so never
            ' contribute length.
            If shipWindowParams IsNot Nothing AndAlso shipWindowParams.Count > 0 AndAlso shipWindowParams(0).AsValueString = "是" Then
                Continue For
            End If
            Dim ee As GraphicsBlock = Nothing
            ' A column whose area graphic cannot be built is skipped, since the quad tree needs a
            ' region to store.
            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, ee)
            If ee Is Nothing Then
                Continue For
            Else
                QtreeComponent.InsertObj(pole.Id.IntegerValue, ee)
            End If
        Next
        ' Ids of columns already measured against the room outline, so the same column's outline
        ' length is added only once across all room lines.
        Dim temWallId As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        For m = 0 To walls.Count - 1
            If walls(m) Is Nothing OrElse walls(m).Count = 0 Then
                Continue For
            End If
            Dim tmpWall As Autodesk.Revit.DB.Wall = Nothing
            ' Integer.MaxValue acts as a large starting distance, so the first qualifying side
            ' line always replaces it; e.g. candidates at 120 and 80 end with maxDist 80.
            Dim maxDist As Double = Integer.MaxValue
            For Each wallElem As Autodesk.Revit.DB.Wall In walls(m)
                Dim lines() As GraphicsBlock = Me.GetWallSideParallelMidLine(wallElem, True)
                If (lines Is Nothing) Then
                    Continue For
                End If
                For Each paral As GraphicsBlock In lines
                    Dim layerDist As Double = Math.Abs(GetTwoObjDist(rooms(m), paral))
                    ' A side line is kept only if it is nearer than the best so far and actually
                    ' overlaps the room line along its length, so a close but offset wall is
                    ' ignored.
                    If (layerDist) < maxDist AndAlso BaseGraphy.GetCrossPartLen(rooms(m), paral) > 0 Then
                        closestCADLine = paral
                        maxDist = layerDist
                        tmpWall = wallElem
                    End If
                Next
            Next

            ' Runs its body exactly once; the body only acts when some wall side line qualified
            ' for this room line.
            For j = 0 To 0
                If tmpWall IsNot Nothing Then
                    Dim closestCADLineBegPt As New PointDouble, closestCADLineEndPt As New PointDouble
                    closestCADLine.GetBegEndPoint(closestCADLineBegPt, closestCADLineEndPt)
                    Dim tmpWallPtS As New PointDouble, tmpWallPtE As New PointDouble
                    rooms(m).GetBegEndPoint(tmpWallPtS, tmpWallPtE)
                    LayerObjectClass.GetMoveObj(rooms(m), maxDist, closestCADLineBegPt)
                    If QtreeComponent IsNot Nothing Then
                        ' Columns are fetched by the room line's bounding rectangle, then
                        ' re-checked below by level, overlap and height.
                        For Each mm As Integer In QtreeComponent.GetIdListByMBR(rooms(m).DblMbr)
                            Dim item As Element = m_doc.GetElement(New ElementId(mm))
                            Dim elevationClass As Element = Elevation.GetElementElevation(m_doc, item, listProjectLevel)
                            If elevationClass IsNot Nothing Then
                                Dim itemLevelId As ElementId = elevationClass.Id
                                If (elevationid.IntegerValue = itemLevelId.IntegerValue) Then
                                    Dim FrameAreaObj As GraphicsBlock = Nothing
                                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, item, FrameAreaObj)
                                    If Not FrameAreaObj Is Nothing Then
                                        ' Starts true and turns false when any overlap piece lies
                                        ' off the column's outline path, or when there is no
                                        ' overlap at all; only the false case goes on to be
                                        ' measured.
                                        Dim overLayIsBelongObj As Boolean = True
                                        Dim overLayObj() As GraphicsBlock = Nothing
                                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, rooms(m), FrameAreaObj, overLayObj)
                                        If overLayObj IsNot Nothing Then
                                            For Each overLayUnit As GraphicsBlock In overLayObj
                                                If GraphicsMathLib.OverlayClass.IsOnObjPath(FrameAreaObj, overLayUnit) = False Then
                                                    overLayIsBelongObj = False
                                                End If
                                            Next
                                        Else
                                            overLayIsBelongObj = False
                                        End If
                                        If overLayIsBelongObj = False Then

                                            Dim poleUpHeight As Integer = 0

                                            Dim poleDownHeight As Integer = 0
                                            ' Absolute top and bottom of the column, compared with
                                            ' the wall's range so columns outside the wall's
                                            ' height band add nothing.
                                            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, item, poleUpHeight, poleDownHeight)

                                            Dim intCrossType As Integer = 0
                                            If BaseGraphy.IsCross(wallUpheight, wallDownheight, poleUpHeight, poleDownHeight, intCrossType) Then

                                                Dim DedmcmLines As GraphicsBlock() = Nothing

                                                '柱面域轮廓转换成线条
                                                Dim DedObjList As Microsoft.VisualBasic.Collection = BaseGraphy.TransAreaobjToLineObj(FrameAreaObj)

                                                ' Only columns with real overlap pieces are
                                                ' measured; the outline-to-line conversion above is
                                                ' then used for the room-outline intersection.
                                                If overLayObj IsNot Nothing AndAlso overLayObj.Count > 0 Then

                                                    '求出当前的柱子不在墙上的线条长度

                                                    For Each unit As GraphicsBlock In overLayObj
                                                        ' Overlap between the room line and the column area
                                                        ' is taken off first, so the result is the column
                                                        ' outline length meeting the room outline minus what
                                                        ' already lies along the room line.
                                                        deductLen -= unit.CalcLen()
                                                    Next
                                                    ' Contains on a VB Collection checks keys; the
                                                    ' column id is added below with itself as key, which
                                                    ' blocks a second addition of its outline.
                                                    If temWallId.Contains(mm) = False Then

                                                        ' Each outline edge of the column is intersected
                                                        ' with the room area outline, and every resulting
                                                        ' piece's length is added; e.g. two edges
                                                        ' overlapping by 300 and 200 add 500.
                                                        For Each dedObj In DedObjList
                                                            '在房间轮廓线和柱子的CadLine求交，得到相交线条
                                                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, dedObj, roomAreaObj.areaObj, DedmcmLines)
                                                            If DedmcmLines IsNot Nothing AndAlso DedmcmLines.Count > 0 Then
                                                                For Each mcmLine As GraphicsBlock In DedmcmLines
                                                                    deductLen = deductLen + mcmLine.CalcLen()
                                                                Next
                                                            End If
                                                        Next
                                                        ' A column is marked as done only when the running
                                                        ' total is non-zero at this point.
                                                        If deductLen <> 0 Then
                                                            temWallId.Add(mm, mm)
                                                        End If

                                                    End If
                                                End If
                                            End If
                                        End If

                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        Next
        ' Net length over all room lines; it can be negative when subtracted overlaps outweigh
        ' added outline pieces.
        Return deductLen
    End Function
    ''' <summary>
    ''' 获取通视洞数据
    ''' </summary>
    Private Sub GetTJXParam(ByVal tjxGraphy As GraphicsBlock, ByVal wlist As Dictionary(Of GraphicsBlock, Microsoft.VisualBasic.Collection), ByRef TJXParam As Microsoft.VisualBasic.Collection,
                            ByRef QM3DCheckIdClass As QM3DCheckIdClass, ByRef mlcParam As Microsoft.VisualBasic.Collection, tjxUpheight As Double, tjxDownheight As Double)
        ' Both output collections are created before any early exit, so callers always get
        ' collections back, empty when there are no walls.
        TJXParam = New Microsoft.VisualBasic.Collection
        mlcParam = New Microsoft.VisualBasic.Collection
        If wlist Is Nothing OrElse wlist.Count = 0 Then
            Exit Sub
        End If

        Dim tjxLength As Integer = 0, tjxWidth As Double = 0.0, tjxHgt As Integer, tjxWindowParam As Microsoft.VisualBasic.Collection, windowParam As Microsoft.VisualBasic.Collection = Nothing

        Dim mlcstring As String = String.Empty
        Dim MLC_AREA As Double = 0.0

        ' Rooms and walls are read by shared index, relying on the dictionary's matching key and
        ' value order.
        Dim rooms As Dictionary(Of GraphicsBlock, Microsoft.VisualBasic.Collection).KeyCollection = wlist.Keys
        Dim walls As Dictionary(Of GraphicsBlock, Microsoft.VisualBasic.Collection).ValueCollection = wlist.Values

        For index As Integer = 0 To walls.Count - 1
            If walls(index).Count = 0 Then
                Continue For
            End If
            Dim wallcount As Integer = walls(index).Count
            ' VB Collection indices start at 1, hence 1 To wallcount.
            For k = 1 To wallcount
                Dim deductLen As Integer = 0
                Dim tmpWall As Element = walls(index)(k)
                ' The opening graphic worked with is the current room's key line, replaced for
                ' every room.
                tjxGraphy = rooms(index)
                Dim closestCADLine As GraphicsBlock = Nothing, closestCADLine1 As GraphicsBlock = Nothing
                Dim dedWallCl As GraphicsBlock = Nothing
                Dim wallLineList() As GraphicsBlock = Me.GetWallSideParallelMidLine(tmpWall, True)
                ' Same large-start search as in CalcColumeSideLen, picking the wall side line
                ' nearest the room line without requiring an overlap.
                Dim maxLayerDist As Double = Integer.MaxValue
                If (wallLineList IsNot Nothing) Then
                    For Each paral As GraphicsBlock In wallLineList
                        Dim layerDist As Double = Math.Abs(GetTwoObjDist(tjxGraphy, paral))
                        If (layerDist) < maxLayerDist Then
                            dedWallCl = paral
                            maxLayerDist = layerDist
                        End If
                    Next
                End If
                Dim closestWallLine = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpWall)
                ' Only walls whose location line is parallel to the room line produce a record;
                ' non-parallel walls and walls with no side lines are skipped.
                If LayerObjectClass.IsParallelObj(tjxGraphy, closestWallLine) Then
                    closestCADLine1 = dedWallCl
                    If closestCADLine1 Is Nothing Then
                        Continue For
                    End If
                    ' For polyline room graphics the chosen side line is replaced by the wall's
                    ' extended side line before projection.
                    If TypeOf (tjxGraphy) Is PolyLineBlock Then
                        closestCADLine1 = GetWallExtensionSideLine(CType(tmpWall, Autodesk.Revit.DB.Wall), closestCADLine1, colWallLB)
                    End If
                    Dim closestCADLineBegPt As New PointDouble, closestCADLineEndPt As New PointDouble
                    closestCADLine1.GetBegEndPoint(closestCADLineBegPt, closestCADLineEndPt)
                    ' The room line is moved onto the chosen side line, and its common part with
                    ' that line gives the opening length; no common part means no record for this
                    ' wall.
                    Dim moveLine As GraphicsBlock = LayerObjectClass.GetMoveObj(tjxGraphy, maxLayerDist, closestCADLineBegPt)
                    closestCADLine = LayerObjectClass.GetCrossPartObj(closestCADLine1, moveLine)
                    If closestCADLine Is Nothing Then
                        Continue For
                    End If
                Else
                    Continue For
                End If

                Dim crossPartObj As GraphicsBlock = Nothing
                ' Overlap of the wall location line with the decoration moved onto that location,
                ' used as the range in which doors, windows and MLC items are searched.
                Dim closestCADLine2 As GraphicsBlock = GetDecorateMoveToWallLocationLine(tmpWall, tjxGraphy)
                crossPartObj = LayerObjectClass.GetCrossPartObj(closestWallLine, closestCADLine2)
                windowParam = New Microsoft.VisualBasic.Collection
                ' tjxLength is an Integer, so the Double length is rounded on assignment; e.g.
                ' 1234.6 becomes 1235.
                tjxLength = closestCADLine.CalcLen()
                Dim strWD As String = ""
                '计算门洞面积面积
                CalcDoorArea(colMCD, crossPartObj, deductLen, tmpWall, windowParam, strWD, Nothing, Nothing, QM3DCheckIdClass, tjxUpheight, tjxDownheight, False)

                '计算窗洞面积
                CalcTJXWindowParam(colMCD, crossPartObj, deductLen, tmpWall, windowParam, strWD, Nothing, Nothing, QM3DCheckIdClass, tjxUpheight, tjxDownheight)
                '加上窗台上部扣减的长度-----------2019.10.31
                Dim windowSill38 As Double = CalcTJXQQMLCLength(colMCD, tmpWall, tmpWall, tjxUpheight, tjxDownheight)
                deductLen += windowSill38

                Dim strMLC As String = String.Empty
                ' MLC details for this wall go into strMLC and into mlcParam, which is shared by
                ' every wall of every room in this call.
                CalcMLCArea(colMCD, crossPartObj, tmpWall, tmpWall, strMLC, Nothing, Nothing, mlcParam, QM3DCheckIdClass, tjxUpheight, tjxDownheight, True)
                '加上窗台上部扣减的面积-----------2019.10.31
                Dim mlcArea3 As Double = CalcTJXQQMLCArea(colMCD, tmpWall, tmpWall, strMLC, QM3DCheckIdClass, tjxHeight)
                '门垛m²
                MLC_AREA += mlcArea3
                ' Both branches produce the same text; e.g. walls with strMLC a and then b give
                ' M1:adoors followed by M1:adoorsM1:bdoors.
                If mlcstring = "" Then
                    mlcstring = "M1:" & strMLC & "doors"

                Else
                    mlcstring = mlcstring & "M1:" & strMLC & "doors"

                End If

                ' Wall thickness by type, stored in the record so the caller can use it alongside
                ' the lengths.
                Dim wallply As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, tmpWall)

                tjxWindowParam = New Microsoft.VisualBasic.Collection
                ' A fresh window collection is filled for each wall, holding seven values per
                ' window found within crossPartObj.
                GetTJXWindowParam(colMCD, tmpWall, crossPartObj, tjxWindowParam, QM3DCheckIdClass, tjxUpheight, tjxDownheight)
                tjxHgt = tjxHeight
                '通视洞长度,通视洞宽度,扣减长度,通视洞高度
                TJXParam.Add(tjxLength)
                TJXParam.Add(tjxWidth)
                TJXParam.Add(deductLen)
                TJXParam.Add(tjxHgt)
                TJXParam.Add(tjxWindowParam)
                TJXParam.Add(wallply)
                TJXParam.Add(tjxDownheight)
                TJXParam.Add(windowParam)
                TJXParam.Add(MLC_AREA)
                TJXParam.Add(mlcstring)

            Next
        Next
    End Sub

    ''' <summary>
    ''' 取得通视洞上面的窗体对象（传进来的墙必须只有一段）
    ''' </summary>
    Private Sub GetTJXWindowParam(ByVal colCrossMCD As Microsoft.VisualBasic.Collection, ByVal wallElem As Autodesk.Revit.DB.Element, ByVal crossObj As GraphicsBlock, ByRef windowParam As Microsoft.VisualBasic.Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass, curDecoUpheight As Double, curDecoDownheight As Double)
        ' Without crossing door and window elements there is nothing to add, and windowParam is
        ' left as given.
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Exit Sub
        End If

        Dim wallpoleCrossUpDownHeight As Integer = 0, wallply As Double = 0.0
        Dim cadlineMcd As GraphicsBlock = Nothing
        Dim cadlineWall As GraphicsBlock = Nothing

        ' Only the wall's thickness and location line are used below, to test whether each window
        ' sits within this wall.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, wallElem, Nothing, wallpoleCrossUpDownHeight)
        wallply = MemoryProperDataClass.GetWallPlyByType(m_doc, wallElem)
        cadlineWall = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wallElem)
        Dim viewType As String = String.Empty
        For i = 1 To colCrossMCD.Count
            Dim elem As Element = colCrossMCD.Item(i)
            viewType = MemoryProperDataClass.GetComponentClassName(elem, m_doc, "门洞")
            ' Only the three window kinds go on; every other classified kind is skipped.
            If viewType = "窗" OrElse viewType = "天窗" OrElse viewType = "窗洞" Then
                Dim hostElem As Element = Nothing

                If TypeOf (elem) Is FamilyInstance Then '过滤掉自定义门窗
                    hostElem = CType(elem, FamilyInstance).Host
                ElseIf TypeOf (elem) Is Opening Then
                    hostElem = CType(elem, Opening)
                End If

                ' Continues when a host was found (family instance host or the opening itself) or
                ' when the element is a wall.
                If ((Not hostElem Is Nothing) OrElse TypeOf (elem) Is Autodesk.Revit.DB.Wall) Then
                    '2019.10.28这块代码只能是跟门洞一样，遍历方向跟当前创建的方向一致------'判断构件开始和结束高度 是否和称重所在的高度区间有交叉部分,无交叉continue
                    Dim windowBreastHeight As Integer = 0
                    windowBreastHeight = 0
                    ' Sill height comes from the element type's 离地高度 value and stays 0 unless that
                    ' value is numeric.
                    Dim windowSill As String = RevitDBOClass.GetProperValue(elem.Document.GetElement(elem.GetTypeId()), elem.Document, "离地高度")
                    If Not windowSill Is Nothing AndAlso IsNumeric(windowSill) Then
                        windowBreastHeight = CType(windowSill, Integer)
                    End If
                    Dim crossUpHeight As Integer = 0

                    Dim crossDnHeight As Integer = 0

                    MemoryProperDataClass.GetMCDRealUDHeight(m_doc, elem, crossUpHeight, crossDnHeight)
                    Dim mcdType As Integer = 0
                    ' Windows whose height range does not overlap the decoration's band between
                    ' curDecoDownheight and curDecoUpheight are dropped.
                    If BaseGraphy.IsCross(curDecoUpheight, curDecoDownheight, crossUpHeight, crossDnHeight, mcdType) = False Then
                        Continue For
                    End If

                    ' Reset for each element, so a failed construction cannot reuse the previous
                    ' window's line.
                    cadlineMcd = Nothing
                    If TypeOf (elem) Is Opening Then
                        cadlineMcd = BaseGraphy.ConstructHoleLocation(m_doc, elem)
                    ElseIf TypeOf (elem) Is FamilyInstance Then
                        cadlineMcd = BaseGraphy.ConstructDoorWindowLocation(m_doc, elem)
                    ElseIf TypeOf (elem) Is Autodesk.Revit.DB.Wall Then
                        cadlineMcd = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
                    End If
                    If cadlineMcd Is Nothing Then
                        Continue For
                    End If
                    ' A window line farther from the wall line than half the wall thickness
                    ' belongs to another wall; e.g. with a thickness of 200, lines more than 100
                    ' away are skipped.
                    If cadlineWall IsNot Nothing AndAlso BaseGraphy.GetTowObjDist(cadlineMcd, cadlineWall) > wallply / 2 Then
                        Continue For
                    End If
                    ' The window line is shifted onto the wall's location line, so its overlap
                    ' with crossObj measures only the part inside the opening.
                    Dim mcdBeyondWallCl As GraphicsBlock = MoveMCDEdgeToMid1(m_doc, m_app, wallElem, cadlineMcd)
                    Dim mcdCrossObjLine As GraphicsBlock = Nothing
                    mcdCrossObjLine = LayerObjectClass.GetCrossPartObj(mcdBeyondWallCl, crossObj)
                    If mcdCrossObjLine Is Nothing OrElse Not (mcdCrossObjLine.CalcLen() > 0) Then
                        Continue For
                    End If

                    Dim UpHeight As Double = 0.0, DownHeight As Double = 0.0, len As Double = 0.0, wid As Double = 0.0
                    Dim strWC As String = String.Empty

                    '获取门窗的宽度 长度
                    len = mcdCrossObjLine.CalcLen()
                    MemoryProperDataClass.GetMCDWH(m_doc, elem, Nothing, wid)
                    '获取门窗的高度
                    MemoryProperDataClass.GetMCDRealUDHeight(m_doc, elem, UpHeight, DownHeight)

                    ' All three window kinds add the same seven values: top, bottom, overlap
                    ' length, width, kind text, overlap length again, sill height; only the kind
                    ' text differs.
                    If viewType = "窗洞" Then
                        strWC = "窗洞"
                        windowParam.Add(UpHeight)
                        windowParam.Add(DownHeight)
                        windowParam.Add(len)
                        windowParam.Add(wid)
                        windowParam.Add(strWC)
                        windowParam.Add(len)
                        windowParam.Add(windowBreastHeight)
                    ElseIf viewType = "天窗" Then
                        strWC = "天窗"
                        windowParam.Add(UpHeight)
                        windowParam.Add(DownHeight)
                        windowParam.Add(len)
                        windowParam.Add(wid)
                        windowParam.Add(strWC)
                        windowParam.Add(len)
                        windowParam.Add(windowBreastHeight)
                    ElseIf viewType = "窗" Then
                        strWC = "窗"
                        windowParam.Add(UpHeight)
                        windowParam.Add(DownHeight)
                        windowParam.Add(len)
                        windowParam.Add(wid)
                        windowParam.Add(strWC)
                        windowParam.Add(len)
                        windowParam.Add(windowBreastHeight)
                    End If

                    '添加未查找到的窗洞id
                    If Not QM3DCheckIdClass.colMCD.Contains(elem.Id.IntegerValue.ToString) Then
                        QM3DCheckIdClass.colMCD.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                    End If
                End If

            Else
                Continue For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the door or window line moved onto the wall's location line, or the line itself when
    ''' no move is needed.
    ''' </summary>
    Private Function MoveMCDEdgeToMid1(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                      ByVal elm As Autodesk.Revit.DB.Element, ByVal mcdLineObj As GraphicsBlock) As GraphicsBlock
        Dim mcdBegPt As New PointDouble, mcdEndPt As New PointDouble
        mcdLineObj.GetBegEndPoint(mcdBegPt, mcdEndPt)
        Dim wallLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elm)
        Dim wallBegPt As New PointDouble, wallEndPt As New PointDouble
        wallLineObj.GetBegEndPoint(wallBegPt, wallEndPt)
        ' Distance from the wall's start point to the door or window line, used as the move
        ' amount.
        Dim dist As Double = ComponentMath.GetPtToLine(mcdBegPt, mcdEndPt, wallBegPt)
        ' Lines already less than 1 apart count as coincident and are returned unmoved.
        If (Math.Abs(GetTwoObjDist(mcdLineObj, wallLineObj))) < 1 Then
            Return mcdLineObj
        Else
            ' A non-positive distance also returns the line unmoved; otherwise, e.g. with dist 50,
            ' the line is moved 50 toward the wall's start point.
            If (dist <= 0) Then
                Return mcdLineObj
            End If
            Dim moveMcdLine As GraphicsBlock = LayerObjectClass.GetMoveObj(mcdLineObj, dist, wallBegPt)
            Return moveMcdLine
        End If
    End Function
#End Region

End Class
