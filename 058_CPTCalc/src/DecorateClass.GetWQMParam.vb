' Measures a wall decoration element (curEle) against its host walls and returns the results as
' fixed-order blocks of 23 entries in IntOutParam. It also appends opening, girder, CT and GL
' formula pieces to the caller's ByRef strings. The flags first choose which deduction collections
' are handed to the area helpers. With no walls, one block is built from the element's own
' projection line. Otherwise each wall parallel to that line is overlapped with its nearest side
' line and measured, and its openings, girders, QQ and TJX are collected. Element ids that have
' been counted are recorded in QM3DCheckIdClass, which every helper call shares, so the same
' element is not registered twice.
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

#Region "图形（计算物理工）求值"
    ''' <summary>
    ''' 图形（计算物理工）求值
    ''' </summary>
    Private Sub GetWQMParam(ByVal wlist As List(Of Autodesk.Revit.DB.Wall), ByVal face As Autodesk.Revit.DB.Face, ByVal decSolid As Autodesk.Revit.DB.Solid, ByVal wqmGraphy As CadLib.GraphicsBlock,
                            ByVal isDedGirderEnd As Boolean,
                            ByVal isDedGirder As Boolean, ByVal isDedFloor As Boolean, ByVal isDedYP As Boolean, ByVal isDedTYTG As Boolean,
                            ByVal isDedYX As Boolean,
                            ByRef IntOutParam As Collection, ByRef griderHeight As Integer,
                            ByRef CTArea As Double, ByRef doorAreaFormula As String, ByRef doorWindowArea As Double, ByRef CTFormula As String,
                            ByRef GLFormula As String, ByRef MLCSideAreaFormula As String, ByRef MLCLen As Double, ByRef mlcParam As Collection, ByRef girderArea As Double, ByRef girderOutFormula As String,
                            ByVal dicMCDSideSubLen As Dictionary(Of Integer, Double), ByRef QM3DCheckIdClass As QM3DCheckIdClass,
                            ByVal isQDorDE As Double)
        ' The output collection is rebuilt on every call. The ByRef areas and formula strings are
        ' never reset here, so they keep growing from whatever the caller passed in.
        IntOutParam = New Collection

        Dim tempGraphyLen As Double
        tempGraphyLen = 0

        Dim tmpwqmGraphyWidth As Double

        Dim dblCTArea As Double
        dblCTArea = 0

        Dim tmpQQArea As Double
        tmpQQArea = 0

        Dim wtype As Integer
        wtype = 0

        Dim wallHeight As Integer
        wallHeight = 0

        Dim wqmgirderArea, wqmArea, tmpTYTGArea, dblYXArea, dblFBArea As Double
        wqmgirderArea = 0
        wqmArea = 0
        tmpTYTGArea = 0
        dblYXArea = 0
        dblFBArea = 0

        Dim dblStepSideArea, dblStairSideArea, dblYD_Area As Double
        dblStepSideArea = 0
        dblStairSideArea = 0
        dblYD_Area = 0

        Dim colGirder, colFloor, colYP As Collection
        colGirder = Nothing
        colFloor = Nothing
        colYP = Nothing

        ' Either girder flag selects the same stored girder collection. When both are False,
        ' Nothing is passed to the helpers instead.
        If isDedGirder = True Then
            colGirder = Me.colGirder
        End If
        If isDedGirderEnd = True Then
            colGirder = Me.colGirder
        End If
        If isDedFloor = True Then
            colFloor = Me.colFloor
        End If
        If isDedYP = True Then
            colYP = Me.colYP
        End If

        Dim colYX, colTYTG As Collection
        colYX = Nothing
        colTYTG = Nothing
        ' The TYTG and YX collections are passed through GetOtherParam first, while the girder,
        ' floor and YP collections are used as stored.
        If isDedTYTG = True Then
            colTYTG = GetOtherParam(Me.colTYTG)
        End If
        If isDedYX = True Then
            colYX = GetOtherParam(Me.colYX)
        End If

        ' The height comes from the decoration element, not from a wall, and is computed once.
        ' CInt rounds it to a whole number, and this value fills slot 2 of every block.
        wallHeight = CInt(GetWallHeight(m_doc, curEle))

        Dim colMCDGL As Collection
        Dim colZMZSPileRelationPole As List(Of Autodesk.Revit.DB.Element)
        Dim ZMZSElement As Autodesk.Revit.DB.Element
        Dim tmpColMcd As Collection

        ' With no walls, exactly one block is produced: the element's own length in slot 0, wall
        ' type 1 in slot 9, three empty collections in slots 5 to 7, and zeros where opening, CT,
        ' GL, QQ and TJX values would go.
        If IsNothing(wlist) = True OrElse wlist.Count = 0 Then
            tempGraphyLen = wqmGraphy.CalcLen

            wqmgirderArea = 0
            wqmArea = 0
            tmpTYTGArea = 0
            dblYXArea = 0
            dblFBArea = 0

            '按墙面积计算部分的代码
            colZMZSPileRelationPole = GetZMZSRelationPole(m_doc, Me.colPole, Me.curEle, wqmGraphy)

            ZMZSElement = Nothing
            ' Only the first related pole, if there is one, is passed to the area helper; with no
            ' related pole the helper gets Nothing.
            If IsNothing(colZMZSPileRelationPole) = False AndAlso colZMZSPileRelationPole.Count > 0 Then
                ZMZSElement = colZMZSPileRelationPole(0)
            End If

            tmpColMcd = Nothing
            Call GetWQMModuleOverGirderBoardArea(Me.curEle, ZMZSElement, Nothing, 0, colFloor, isDedGirderEnd, isDedGirder, colGirder, colYP, colTYTG, colYX, False, False, 0, Nothing, tmpColMcd,
                                                 wqmgirderArea, wqmArea, dblFBArea, tmpTYTGArea, dblYXArea, QM3DCheckIdClass)

            ' GetOtherCptArea fills the step, stair-side and YD areas through its ByRef arguments;
            ' they go to slots 14, 19 and 22.
            Call GetOtherCptArea(Me.curEle, face, decSolid, wqmGraphy, colStep, colRampway, colYD, dblStepSideArea, dblStairSideArea, dblYD_Area, QM3DCheckIdClass)
            IntOutParam.Add(tempGraphyLen) '0
            IntOutParam.Add(0) '1
            IntOutParam.Add(wallHeight) '2
            IntOutParam.Add(0)
            IntOutParam.Add(0) '4

            IntOutParam.Add(New Collection) '5
            IntOutParam.Add(New Collection) '6
            IntOutParam.Add(New Collection) '7

            IntOutParam.Add(0)
            IntOutParam.Add(1)
            IntOutParam.Add(0)
            IntOutParam.Add(0)
            IntOutParam.Add(wqmgirderArea) '12
            IntOutParam.Add(wqmArea)
            IntOutParam.Add(dblStepSideArea)

            IntOutParam.Add(0)
            IntOutParam.Add(tmpTYTGArea)
            IntOutParam.Add(dblYXArea)
            IntOutParam.Add(dblFBArea) '18
            IntOutParam.Add(dblStairSideArea)
            IntOutParam.Add(0) '20
            IntOutParam.Add(0)
            IntOutParam.Add(dblYD_Area)
            Return
        End If

        ' Created once before the loop, so getGirderArea receives the same collection for every
        ' wall.
        colMCDGL = New Collection

        For i As Integer = 0 To wlist.Count - 1 Step 1
            Dim curWall As Autodesk.Revit.DB.Wall, tmpMCDLineGraphy As CadLib.GraphicsBlock

            curWall = wlist(i)

            tmpMCDLineGraphy = Nothing

            Dim tmoMoveAbsoluteLine As CadLib.GraphicsBlock
            tmoMoveAbsoluteLine = Nothing

            Dim tmpCrossLineGraphy As CadLib.GraphicsBlock
            tmpCrossLineGraphy = Nothing

            Dim tmpMovedGraphy As CadLib.GraphicsBlock
            tmpMovedGraphy = Nothing

            Dim tpGrHy As New CadLib.GraphyRec

            Dim tmpWallLineGraphy As CadLib.GraphicsBlock
            tmpWallLineGraphy = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curWall)

            Dim tmpLineGraphy As CadLib.GraphicsBlock
            tmpLineGraphy = Nothing
            Dim nearestWallSideParallelLine As CadLib.GraphicsBlock
            nearestWallSideParallelLine = Nothing

            Dim wallSideParallelMidLine() As CadLib.GraphicsBlock

            wallSideParallelMidLine = GetWallSideParallelMidLine(curWall, True)
            Dim minDist As Double

            ' The search starts at Integer.MaxValue so the first side line found always replaces
            ' it, and a tie keeps the earlier line. Example: distances of 120 and 80 choose the
            ' second line, leaving minDist at 80 for the move below.
            minDist = Integer.MaxValue

            If Not IsNothing(wallSideParallelMidLine) Then
                For Each tmpSideParallelLine As CadLib.GraphicsBlock In wallSideParallelMidLine
                    Dim tmpDist As Double
                    tmpDist = Math.Abs(GetTwoObjDist(wqmGraphy, tmpSideParallelLine))
                    If tmpDist < minDist Then
                        nearestWallSideParallelLine = tmpSideParallelLine
                        minDist = tmpDist
                    End If
                Next
            End If
            ' Only a wall parallel to the element's projection can produce a cross line. For a
            ' non-parallel wall tmpCrossLineGraphy stays Nothing, and the fallback branch below
            ' runs.
            If GraphicsMathLib.LayerObjectClass.IsParallelObj(wqmGraphy, tmpWallLineGraphy) = True Then
                tmpLineGraphy = nearestWallSideParallelLine
                ' A parallel wall with no side line, or with no overlap further down, is skipped
                ' and adds no block.
                If IsNothing(tmpLineGraphy) Then
                    Continue For
                End If
                ' For a polyline projection, the chosen side line is replaced by its extended form
                ' built from colWallLB before the overlap is taken.
                If TypeOf wqmGraphy Is CadLib.PolyLineBlock Then
                    '构件投影线平行，计算投影线与墙两侧边线的关系，取交叉部分
                    tmpLineGraphy = GetWallExtensionSideLine(curWall, tmpLineGraphy, Me.colWallLB)
                End If

                Dim basicPoint As New CadLib.PointDouble, tmpPoint As New CadLib.PointDouble

                ' The element line is moved by minDist, using the start of the side line as the
                ' reference point, and then overlapped with that side line. The overlap length
                ' becomes slot 0.
                tmpLineGraphy.GetBegEndPoint(basicPoint, tmpPoint)
                tmpMovedGraphy = GraphicsMathLib.LayerObjectClass.GetMoveObj(wqmGraphy, minDist, basicPoint)

                tmpCrossLineGraphy = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(tmpLineGraphy, tmpMovedGraphy)

                If IsNothing(tmpCrossLineGraphy) Then
                    Continue For
                End If
            End If

            ' The element is moved onto the wall's location line. That line is used below for the
            ' door, window and MLC lookups, and crossed with the wall line to give the MCD line.
            tmoMoveAbsoluteLine = GetDecorateMoveToWallLocationLine(curWall, Me.curEle)
            tmpMCDLineGraphy = GetCrossPartObj(tmpWallLineGraphy, tmoMoveAbsoluteLine)

            ' A wall without a cross line appends a fallback block with the element's full length,
            ' then returns at once. Later walls are never visited, but blocks from earlier walls
            ' stay in the output.
            If IsNothing(tmpCrossLineGraphy) = True Then
                IntOutParam.Add(wqmGraphy.CalcLen) '0
                Dim tempHeight As Double

                tempHeight = 0
                ' The result of this parallel test is discarded; slot 1 gets tempHeight, which is
                ' zero.
                Call GraphicsMathLib.LayerObjectClass.IsParallelObj(wqmGraphy, tmpWallLineGraphy)

                ' These are zeroed before each helper call, so no value from an earlier wall
                ' remains if the helper adds to them instead of assigning them.
                wqmgirderArea = 0
                wqmArea = 0
                tmpTYTGArea = 0
                dblYXArea = 0
                dblFBArea = 0

                tmpColMcd = Nothing
                Call GetWQMModuleOverGirderBoardArea(Me.curEle, Nothing, Nothing, 0, colFloor, isDedGirderEnd, isDedGirder,
                                                     colGirder, colYP, colTYTG, colYX, False, False, 0, Nothing, tmpColMcd,
                                                     wqmgirderArea, wqmArea, dblFBArea, tmpTYTGArea, dblYXArea, QM3DCheckIdClass)

                Call GetOtherCptArea(Me.curEle, face, decSolid, wqmGraphy, colStep, colRampway, colYD, dblStepSideArea, dblStairSideArea, dblYD_Area, QM3DCheckIdClass)
                IntOutParam.Add(tempHeight)  '1
                IntOutParam.Add(wallHeight)
                IntOutParam.Add(0)
                IntOutParam.Add(0) '4

                IntOutParam.Add(New Collection) '5
                IntOutParam.Add(New Collection) '6
                IntOutParam.Add(New Collection) '7

                IntOutParam.Add(0)
                IntOutParam.Add(GetWalltype(curWall))
                IntOutParam.Add(0)
                IntOutParam.Add(0)

                IntOutParam.Add(wqmgirderArea) '12
                IntOutParam.Add(wqmArea)
                IntOutParam.Add(dblStepSideArea)

                IntOutParam.Add(0)
                IntOutParam.Add(tmpTYTGArea)
                IntOutParam.Add(dblYXArea)
                IntOutParam.Add(dblFBArea) '18
                IntOutParam.Add(dblStairSideArea)
                IntOutParam.Add(0) '20
                IntOutParam.Add(0)
                IntOutParam.Add(dblYD_Area)
                Return
            ElseIf IsNothing(tmpCrossLineGraphy) = False Then
                '成功获取投影面
                tempGraphyLen = tmpCrossLineGraphy.CalcLen

                ' Recomputed for each wall from the same colKTB collection; the result goes to
                ' slot 11, separate from CTArea in slot 10.
                dblCTArea = GetKTBoardArea(Me.colKTB)

                Dim colWindow As Collection

                colWindow = Nothing

                Dim imForumla As String

                ' The formula argument is built from character codes. The same value is rebuilt
                ' before the door call.
                imForumla = Chr(105) & Chr(109) & Chr(97) & Chr(103) & Chr(101)

                Dim windowLenArr() As Double
                windowLenArr = Nothing
                Dim windowHeightArr() As Double
                windowHeightArr = Nothing

                Dim tmpWindowArea As Double

                ' Any nonzero isQDorDE uses linearDecoHoleCondition for the window holes; zero
                ' uses linearDecoHoleConditionQD.
                If isQDorDE <> 0 Then
                    tmpWindowArea = CalcWindowArea(colMCD, tmoMoveAbsoluteLine, curWall, colWindow, imForumla, windowLenArr, windowHeightArr, linearDecoHoleCondition,
                                                   QM3DCheckIdClass, True)
                Else
                    tmpWindowArea = CalcWindowArea(colMCD, tmoMoveAbsoluteLine, curWall, colWindow, imForumla, windowLenArr, windowHeightArr, linearDecoHoleConditionQD,
                                                   QM3DCheckIdClass, True)
                End If

                doorWindowArea += tmpWindowArea

                Dim windowFormula As String
                ' ReturnFormula's result loses its final character when it is not empty. It is
                ' then wrapped as "(" & part & ")*1" and joined to earlier parts with "+".
                ' Example: a window part W and then a door part D give "(W)*1+(D)*1". An empty
                ' part still adds "()*1".
                windowFormula = ReturnFormula(windowLenArr, windowHeightArr)
                If Not (windowFormula Is Nothing) AndAlso windowFormula.Length > 0 Then
                    windowFormula = windowFormula.Substring(0, windowFormula.Length - 1)
                End If
                If doorAreaFormula = "" Then
                    doorAreaFormula = "(" & windowFormula & ")*" & 1
                Else
                    doorAreaFormula = doorAreaFormula & "+" & "(" & windowFormula & ")*" & 1
                End If

                Dim colDoor As Collection

                colDoor = Nothing
                imForumla = Chr(105) & Chr(109) & Chr(97) & Chr(103) & Chr(101)

                Dim doorLenArr() As Double
                doorLenArr = Nothing
                Dim doorHeightArr() As Double
                doorHeightArr = Nothing

                Dim doorFormula As String
                doorFormula = ""

                Dim dblDoorArea As Double

                dblDoorArea = CalcDoorArea(Me.colMCD, tmoMoveAbsoluteLine,
                                           0, curWall, colDoor, imForumla, doorLenArr, doorHeightArr, QM3DCheckIdClass, True)
                doorFormula = ReturnFormula(doorLenArr, doorHeightArr)
                If Not (doorFormula Is Nothing) AndAlso doorFormula.Length > 0 Then
                    doorFormula = doorFormula.Substring(0, doorFormula.Length - 1)
                End If
                If doorAreaFormula = "" Then
                    doorAreaFormula = "(" & doorFormula & ")*" & 1
                Else
                    doorAreaFormula = doorAreaFormula & "+" & "(" & doorFormula & ")*" & 1
                End If

                ' doorWindowArea keeps a running total over all matched walls and across calls:
                ' window, door and MLC area for each wall.
                doorWindowArea += dblDoorArea
                dblDoorArea += tmpWindowArea

                Dim tmpMLCSideFormula As String
                tmpMLCSideFormula = String.Empty
                Dim mlcFHHeight As String

                mlcFHHeight = String.Empty
                Dim tmpMLCArea As Double
                ' CalcMLCArea also writes MLCLen and mlcParam through its ByRef arguments. Its
                ' side formula is appended without trimming.
                tmpMLCArea = CalcMLCArea(Me.colMCD, tmoMoveAbsoluteLine, Me.curEle, curWall, tmpMLCSideFormula, MLCLen, mlcFHHeight, mlcParam, QM3DCheckIdClass, True)
                dblDoorArea += tmpMLCArea
                doorWindowArea += tmpMLCArea
                If doorAreaFormula = "" Then
                    doorAreaFormula = "(" & tmpMLCSideFormula & ")*" & 1
                Else
                    doorAreaFormula = doorAreaFormula & "+" & "(" & tmpMLCSideFormula & ")*" & 1
                End If

                Dim tpGLParam As String

                tpGLParam = ""
                ' The girder lookup uses the stored girder collection whatever the flags are,
                ' together with the moved projection. Its formula is trimmed and wrapped like the
                ' others, and nothing is appended when the lookup returns no text.
                girderArea += Me.getGirderArea(Me.colGirder, tmpMovedGraphy, curWall, tpGLParam, colMCDGL)
                If Not (tpGLParam Is Nothing) AndAlso tpGLParam.Length > 0 Then
                    If girderOutFormula = "" Then
                        girderOutFormula = "(" & tpGLParam.Substring(0, tpGLParam.Length - 1) & ")*" & 1
                    Else
                        girderOutFormula = girderOutFormula & "+" & "(" & tpGLParam.Substring(0, tpGLParam.Length - 1) & ")*" & 1
                    End If
                End If

                Dim decColHead As New Collection

                ' decColHead receives the opening records for this wall; the QQ loop below reads
                ' them, and they are returned in slot 5.
                Call GetWindowParam(colMCD, curWall, tmpMCDLineGraphy, decColHead)
                Dim ctParam As String

                ctParam = String.Empty

                ' The CT result accumulates in the caller's CTArea (slot 10). GL uses the same
                ' helper with a local area (slot 15). Both formulas are wrapped even when the
                ' piece is empty.
                Call GetCTArea(colCT, curWall, tmpMovedGraphy, CTArea, ctParam, QM3DCheckIdClass.colCT)
                If CTFormula = "" Then
                    CTFormula = "(" & ctParam & ")*" & 1
                Else
                    CTFormula = CTFormula & "+" & "(" & ctParam & ")*" & 1
                End If

                Dim GLParam As String

                GLParam = String.Empty

                Dim tpGLArea As Double

                tpGLArea = 0

                Call GetCTArea(colGL, curWall, tmpMovedGraphy, tpGLArea, GLParam, QM3DCheckIdClass.colGL)

                If GLFormula = "" Then
                    GLFormula = "(" & GLParam & ")*" & 1
                Else
                    GLFormula = GLFormula & "+" & "(" & GLParam & ")" & "*" & 1
                End If

                Dim tmpQQHeight, tmpTJXHeight As Integer

                tmpQQHeight = 0
                tmpTJXHeight = 0

                ' QQ and TJX are looked up only for walls whose ClassName is not CP_LIMB.
                ' Otherwise their heights stay 0 in slots 4 and 20.
                If ElevationLib.MemoryProperDataClass.GetComponentClassName(curWall, m_doc, "ClassName") <> "CP_LIMB" Then
                    Dim tmpQQ As Autodesk.Revit.DB.Element

                    tmpQQ = GetQQbyNWQ(Me.colLineDecorate, m_doc, Me.curEle)

                    If Not IsNothing(tmpQQ) Then
                        tmpQQHeight = CInt(GetWallHeight(m_doc, tmpQQ))

                        ' intOutDownHeight is reset to 0 for each opening, so the QQ range always
                        ' runs from 0 to tmpQQHeight. It is compared with the range from 昂头高 to
                        ' 昂头高 + 窗台高. Openings of type 201, 301 or 401 never add a deduction.
                        For k As Integer = 1 To decColHead.Count Step 1
                            intOutDownHeight = 0
                            Dim tmpIntHeight As Integer

                            tmpIntHeight = 0

                            If BaseGraphy.IsCross(intOutDownHeight + tmpQQHeight, intOutDownHeight, CInt(decColHead(k).昂头高) + CInt(decColHead(k).窗台高), CInt(decColHead(k).昂头高), tmpIntHeight) = True AndAlso decColHead(k).类型 <> "201" AndAlso decColHead(k).类型 <> "401" AndAlso decColHead(k).类型 <> "301" Then
                                Dim tpDeductParam As Double
                                tpDeductParam = 0
                                ' Width is added when the QQ top lies above the opening's top.
                                ' Type 101 adds twice the overlap that IsCross returned, and type
                                ' 501 adds twice that overlap plus the width. Example: type 101
                                ' with 宽 900, overlap 300 and the QQ top higher than the opening
                                ' gives 900 + 600 = 1500.
                                If intOutDownHeight + tmpQQHeight > (CInt(decColHead(k).昂头高) + CInt(decColHead(k).窗台高)) Then
                                    tpDeductParam = tpDeductParam + CInt(decColHead(k).宽)
                                End If

                                If decColHead(k).类型 = "101" Then
                                    tpDeductParam = tpDeductParam + tmpIntHeight * 2
                                ElseIf decColHead(k).类型 = "501" Then
                                    tpDeductParam = tpDeductParam + (tmpIntHeight * 2 + CInt(decColHead(k).宽))
                                End If

                                Dim subWindowPart As Integer

                                subWindowPart = CInt(decColHead(k).部分)
                                ' Deductions are merged by 部分. An existing value is added in and
                                ' the key is removed before Add, because Add fails on a duplicate
                                ' key. Example: part 2 already holding 200 becomes 1700 after the
                                ' example above.
                                If dicMCDSideSubLen.ContainsKey(subWindowPart) = True Then
                                    tpDeductParam += dicMCDSideSubLen(subWindowPart)
                                    dicMCDSideSubLen.Remove(subWindowPart)
                                End If

                                dicMCDSideSubLen.Add(subWindowPart, tpDeductParam)

                            End If

                        Next

                        If Not IsNothing(tmpQQ) Then
                            Dim tpQQTopArea As Double

                            tpQQTopArea = 0

                            Dim tpQQFHform As String

                            tpQQFHform = ""

                            ' The dictionary filled above is read here. A fresh QM3DCheckIdClass
                            ' is passed, so ids this call records never reach the caller's
                            ' tracker. Each wall's QQ top area adds to tmpQQArea, which goes to
                            ' slot 21.
                            Call CalcTJXQQMLCArea(Me.colMCD, tmpQQ,
                                                  curWall, "", tpQQTopArea, tpQQFHform, dicMCDSideSubLen, New QM3DCheckIdClass)
                            tmpQQArea += tpQQTopArea

                        End If
                        ' The id string is the key; checking Contains first avoids a duplicate-key
                        ' failure when several walls find the same QQ.
                        If QM3DCheckIdClass.colQQ.Contains(tmpQQ.Id.IntegerValue.ToString) = False Then
                            QM3DCheckIdClass.colQQ.Add(tmpQQ.Id.IntegerValue, tmpQQ.Id.IntegerValue.ToString)
                        End If

                    End If

                    Dim tmpTJX2 As Autodesk.Revit.DB.Element

                    tmpTJX2 = GetTJXbyNWQ(Me.colLineDecorate, m_doc, Me.curEle)

                    If Not IsNothing(tmpTJX2) Then
                        tmpTJXHeight = CInt(GetWallHeight(m_doc, tmpTJX2))

                        ' TJX ids are recorded in the same way, once per element.
                        If QM3DCheckIdClass.colTJX.Contains(tmpTJX2.Id.IntegerValue.ToString) = False Then
                            QM3DCheckIdClass.colTJX.Add(tmpTJX2.Id.IntegerValue, tmpTJX2.Id.IntegerValue.ToString)
                        End If
                    End If
                End If

                wqmgirderArea = 0
                wqmArea = 0
                tmpTYTGArea = 0
                dblYXArea = 0
                dblFBArea = 0

                tmpColMcd = Nothing
                ' Unlike the other two calls, this one passes the wall and the cross line, so the
                ' girder, floor, YP, TYTG and YX areas refer to the overlap found for this wall.
                Call GetWQMModuleOverGirderBoardArea(Me.curEle, curWall, tmpCrossLineGraphy, 0, colFloor, isDedGirderEnd,
                                                     isDedGirder, colGirder, colYP, colTYTG, colYX, False, False, 0, Nothing, tmpColMcd,
                                                     wqmgirderArea, wqmArea, dblFBArea, tmpTYTGArea, dblYXArea, QM3DCheckIdClass)
                Call GetOtherCptArea(Me.curEle, face, decSolid, wqmGraphy, colStep, colRampway, colYD, dblStepSideArea, dblStairSideArea, dblYD_Area, QM3DCheckIdClass)

                ' griderHeight is overwritten for each wall, so the caller sees the value from the
                ' last matched wall.
                griderHeight = GetDownGriderHeight(Nothing)

                wtype = GetWalltype(curWall)

                ' The order must match the other two blocks, because readers index by position:
                ' slot 3 is window area, 4 QQ height, 6 doors, 7 windows, 8 girder height, 9 wall
                ' type, 20 TJX height and 21 QQ area.
                IntOutParam.Add(tempGraphyLen) '0
                IntOutParam.Add(tmpwqmGraphyWidth) '1
                IntOutParam.Add(wallHeight) '2

                IntOutParam.Add(tmpWindowArea) '3
                IntOutParam.Add(tmpQQHeight) '4

                IntOutParam.Add(decColHead) '5

                IntOutParam.Add(colDoor) '6

                IntOutParam.Add(colWindow) '7

                IntOutParam.Add(griderHeight)
                IntOutParam.Add(wtype)

                IntOutParam.Add(CTArea)

                IntOutParam.Add(dblCTArea) '11

                IntOutParam.Add(wqmgirderArea)
                IntOutParam.Add(wqmArea)

                IntOutParam.Add(dblStepSideArea)

                IntOutParam.Add(tpGLArea) '15

                IntOutParam.Add(tmpTYTGArea)
                IntOutParam.Add(dblYXArea)
                IntOutParam.Add(dblFBArea)

                IntOutParam.Add(dblStairSideArea)

                IntOutParam.Add(tmpTJXHeight) '20
                IntOutParam.Add(tmpQQArea)

                IntOutParam.Add(dblYD_Area)
            End If
        Next
    End Sub

#End Region
End Class
