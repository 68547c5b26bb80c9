' Computes per-wall quantities for a linear decoration graphic, for use in finish calculation
' formulas. GetTbwcParam walks each wall in the list and locates the wall side line nearest the
' graphic. When the graphic is parallel to the wall, it clips the graphic to that side. It then
' gathers column, wall, opening, threshold and girder measurements. These are appended to
' IntOutParam as a fixed block of fourteen entries per wall, and formula text is accumulated in
' DoorAreaFormula and girderOutFormula. The class fields curEle, m_doc, m_app and the component
' collections (colPole, colMCD, colGirder, colFloor and others) must be populated before the call.
Imports CadLib
Imports CptLib
Imports GraphicsMathLib

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

#Region "集合"

#End Region

#Region "计算报文粉刷"
    ''' <summary>
    ''' IntOutParam and mlcParam are replaced with new collections and both formula strings are
    ''' reset, so anything the caller passed in is discarded rather than extended.
    ''' </summary>
    Private Sub GetTbwcParam(ByVal baowenGraphy As GraphicsBlock, ByRef QM3DCheckIdClass As QM3DCheckIdClass, ByVal wallList As List(Of Autodesk.Revit.DB.Wall), ByRef DoorAreaFormula As String, ByRef IntOutParam As Collection, ByRef girderOutFormula As String, ByRef mlcParam As Collection)
        Dim baoWenMinWidth As Integer
        Dim wallH, baoWenAreaWall, baowenArea, DoorArea, baowenPubLen, WindowArea, QwallArea, MLCArea As Double
        Dim baoWenColumnLen, girderLen, girderArea As Double
        Dim windowParam, doorAreaParam, doorParam As Collection
        mlcParam = New Collection
        Dim curPly As Integer
        WindowArea = 0
        QwallArea = 0
        girderArea = 0
        MLCArea = 0
        DoorAreaFormula = ""
        girderOutFormula = ""
        Dim girderFormula As String = ""
        IntOutParam = New Collection
        Dim Wall1 = curEle
        ' Height comes from curEle, not from the loop walls, so every wall block reports the same
        ' wallH.
        wallH = GetWallHeight(m_doc, Wall1)
        ' Fills lineDecoUpheight and lineDecoDownheight by reference, which are then copied into
        ' the intout height fields.
        Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, Me.lineDecoUpheight, Me.lineDecoDownheight)
        intoutUpHeight = lineDecoUpheight
        intOutDownheight = lineDecoDownheight
        For i As Integer = 0 To wallList.Count - 1
            Dim oWall As Autodesk.Revit.DB.Element = wallList(i)
            ' CInt rounds to the nearest integer with ties to even, e.g. 1234.5 becomes 1234 and
            ' 1235.5 becomes 1236.
            baoWenMinWidth = CInt(baowenGraphy.CalcLen)
            Dim baoWenSideLine As GraphicsBlock = Nothing
            Dim baoWenSideLine1 As GraphicsBlock = Nothing
            Dim walllineArr() As GraphicsBlock = GetWallSideParallelMidLine(oWall, True, colWallLB)
            ' Starts at Integer.MaxValue so the first candidate line always wins, and later lines
            ' replace it only when strictly closer (ties keep the earlier one).
            Dim baoWenSideLineMinLenth As Double = 2147483647
            If walllineArr IsNot Nothing Then
                For Each graphyBlock In walllineArr
                    Dim dis As Double = Math.Abs(GetTwoObjDist(baowenGraphy, graphyBlock))
                    If dis < baoWenSideLineMinLenth Then
                        baoWenSideLine1 = graphyBlock
                        baoWenSideLineMinLenth = dis
                    End If
                Next
            End If
            Dim baoWenSideLine2 As GraphicsBlock = Nothing
            Dim wallSideLine = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, oWall)
            ' Only a graphic parallel to the wall's component line is clipped; otherwise
            ' baoWenSideLine2 stays Nothing and the wall goes to the simplified branch below.
            If LayerObjectClass.IsParallelObj(baowenGraphy, wallSideLine) Then
                baoWenSideLine = baoWenSideLine1
                If baoWenSideLine Is Nothing Then Continue For
                Dim basePt As PointDouble = Nothing
                Dim endPt As PointDouble = Nothing
                baoWenSideLine.GetBegEndPoint(basePt, endPt)
                ' The graphic is shifted by the measured distance onto the chosen side line, and
                ' the overlap is taken. With no overlap the wall is skipped and adds no entries at
                ' all.
                Dim movedObj = LayerObjectClass.GetMoveObj(baowenGraphy, baoWenSideLineMinLenth, basePt)
                baoWenSideLine2 = LayerObjectClass.GetCrossPartObj(baoWenSideLine, movedObj)
                If baoWenSideLine2 Is Nothing Then Continue For
            End If
            Dim BaowenWallLocationPart As GraphicsBlock = Nothing
            Dim locationLine = GetDecorateMoveToWallLocationLine(oWall, curEle)
            ' The overlap of the wall side with the decoration's location line bounds the
            ' openings, floor boards and thresholds counted for this wall.
            BaowenWallLocationPart = LayerObjectClass.GetCrossPartObj(wallSideLine, locationLine)
            ' Even this branch adds exactly fourteen entries (positions 90 to 103), so per-wall
            ' blocks keep a constant stride for positional readers. Here the first entry is the
            ' unrounded CalcLen.
            If (baoWenSideLine2 Is Nothing) Then
                IntOutParam.Add(baowenGraphy.CalcLen)
                Dim poleLength As Double = 0 '不在一根线上的柱子长;
                If Not LayerObjectClass.IsParallelObj(baowenGraphy, wallSideLine) Then
                    poleLength = GetPoleLengthWithoutWall(curEle, colPole, baowenGraphy, QM3DCheckIdClass)
                End If
                IntOutParam.Add(poleLength)
                IntOutParam.Add(wallH) '92
                QwallArea = GetBoardPly1(curEle, colFloor, Nothing, True, BaowenWallLocationPart, QM3DCheckIdClass)
                IntOutParam.Add(QwallArea) '93
                IntOutParam.Add(0) '94
                IntOutParam.Add(New Collection) '95
                IntOutParam.Add(0) '96
                IntOutParam.Add(0) '97
                IntOutParam.Add(New Collection) '98
                IntOutParam.Add(New Collection) '99
                IntOutParam.Add(0) '100
                IntOutParam.Add(0) '101
                IntOutParam.Add(0) '102
                IntOutParam.Add(0) '103

                Continue For
            End If
            Dim girderBaowenObj() As GraphicsBlock = Nothing
            baoWenColumnLen = CalcColumeSideLenBaoWen(colPole, colWallLB, oWall, baowenGraphy, baoWenSideLine2, girderBaowenObj, colLineBaowen, colRoom, QM3DCheckIdClass)
            baoWenAreaWall = CalcWallLen(colTwall, oWall, baoWenSideLine2, girderBaowenObj, QM3DCheckIdClass) '砌混到顶
            baowenArea = CalcWallLen(colQwall, oWall, baoWenSideLine2, girderBaowenObj, QM3DCheckIdClass) '抹底到顶
            QwallArea = GetBoardPly1(curEle, colFloor, Nothing, True, baoWenSideLine2, QM3DCheckIdClass)
            windowParam = New Collection '0156
            doorAreaParam = New Collection
            Dim DoorAreaFormula1 As String = ""
            ' Each formula drops its final character before the "\\" separator is appended, e.g.
            ' "a+b+" becomes "a+b".
            Dim holeArea As Double = CalcWindowArea(colMCD, BaowenWallLocationPart, oWall, linearDecoHoleCondition, doorAreaParam, DoorAreaFormula1, QM3DCheckIdClass, "")
            If DoorAreaFormula1.Length > 0 Then
                DoorAreaFormula = DoorAreaFormula & "线性洞口减去门口及窗台进入计算式=" + DoorAreaFormula1.Substring(0, DoorAreaFormula1.Length - 1) + "\\"
            End If

            DoorAreaFormula1 = ""
            DoorArea = CalcDoorArea(colMCD, BaowenWallLocationPart, WindowArea, oWall, doorParam, DoorAreaFormula1, QM3DCheckIdClass)
            If DoorAreaFormula1.Length > 0 Then
                DoorAreaFormula = DoorAreaFormula & "门脚线进入洞口面积计算式=" + DoorAreaFormula1.Substring(0, DoorAreaFormula1.Length - 1) + "\\"
            End If
            ' The total opening area is door area plus hole area plus threshold stone area.
            DoorArea += holeArea
            Dim MLCFormula As String = String.Empty '门槛石面面积全部加入门洞面积
            MLCArea = CalcMLCArea1(colMCD, BaowenWallLocationPart, curEle, oWall, MLCFormula, baowenPubLen, Nothing, mlcParam, QM3DCheckIdClass, True)
            DoorArea += MLCArea
            ' The threshold formula is appended every time, even when MLCFormula is empty.
            If DoorAreaFormula = "" Then
                DoorAreaFormula = "门槛石面面积进入洞口面积计算式=" + MLCFormula + "\\"
            Else
                DoorAreaFormula = DoorAreaFormula + "门槛石面面积进入洞口面积计算式=" + MLCFormula + "\\"
            End If
            GetWindowParam(colMCD, oWall, BaowenWallLocationPart, windowParam)
            Dim GirderFormula1 As String = Nothing
            ' girderLen and girderFormula are set by this call, and girderLen is later stored at
            ' position 101.
            girderArea = GetGirderArea(colGirder, colPole, baoWenSideLine2, oWall, GirderFormula1, girderLen, girderFormula, QM3DCheckIdClass)
            If GirderFormula1 IsNot Nothing AndAlso GirderFormula1.Length > 0 Then
                girderOutFormula = girderOutFormula & "成品梁侧底面面积计算式=" + GirderFormula1.Substring(0, GirderFormula1.Length - 1) + "\\"
            End If
            ' Block order: 90 is rounded width, 91 column length, 92 wall height, 93 floor result,
            ' 94 opening area, 95 window collection, 96 WindowArea, 97 curPly, 98 and 99 door
            ' collections, 100 and 101 girder area and length, and 102 and 103 the two wall areas.
            IntOutParam.Add(baoWenMinWidth) '90
            IntOutParam.Add(baoWenColumnLen) '91
            IntOutParam.Add(wallH) '92
            IntOutParam.Add(QwallArea) '93
            IntOutParam.Add(DoorArea) '94
            IntOutParam.Add(windowParam) '95
            IntOutParam.Add(WindowArea) '96
            IntOutParam.Add(curPly) '97
            IntOutParam.Add(doorParam) '98
            IntOutParam.Add(doorAreaParam) '99
            IntOutParam.Add(girderArea) '100
            IntOutParam.Add(girderLen) '101
            IntOutParam.Add(baoWenAreaWall) '102
            IntOutParam.Add(baowenArea) '103


        Next
    End Sub

#End Region

End Class
