' Builds one griderParam1 record for a girder element and appends it to the caller's list. It
' first finds the pole length along the girder's calculation line, and along a second, shifted
' copy of that line when the girder has exactly two side surfaces. It then works out the height
' between the girder and the board, which depends on whether the board is sloped. Next it
' subtracts poles, board and girder deductions from the length to get DArea, along with a readable
' formula. Both overloads read the class state curEle, m_doc, m_app, isslopeTp and CurGraphy. They
' differ only in which helper supplies the deductions and in whether the second line also feeds
' the pole-area calculation.
Imports System.Math
Imports Autodesk.Revit.DB
Imports CadLib
Imports ComponentLib.GeometryClass
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib.LayerObjectClass

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Adds nothing to listGriderParam when the net length (calculation length minus pole length)
    ''' rounds to zero or the computed height is negative; otherwise adds exactly one record.
    ''' </summary>
    Private Sub GetGriderParam1(colCrossPole As Collection, colCrossGirder As Collection, boardElem As Element, girderElem As Element, calcAreaObj As GraphicsBlock, griderCalcObj As GraphicsBlock, toWallPLy As Double, ByRef listGriderParam As List(Of griderParam1))
        Dim myGriderParam As New griderParam1()
        Dim values As GraphicsBlock() = Nothing
        Dim polearea As Double = 0.0
        Dim BottomPolearea As Double = 0.0
        Dim S_surfs As Collection = GetWallSideObj(girderElem, False)
        Dim griderCalcObj1 As GraphicsBlock = griderCalcObj
        Dim griderCalcObj2 As GraphicsBlock = Nothing
        Dim objListLen As Integer = 0
        ' A second calculation line is made only when the girder reports exactly two side
        ' surfaces; with any other count, or none, only griderCalcObj is used.
        If Not S_surfs Is Nothing Then
            If S_surfs.Count = 2 Then
                Dim max As Double = 0.0 : Dim Col_griderCalcObj2 As GraphicsBlock = Nothing
                For Each obj As GraphicsBlock In S_surfs
                    Dim dist As Double = System.Math.Abs(GetTwoObjDist(griderCalcObj, obj))
                    ' Keeps the surface farthest from the calculation line; the strict comparison
                    ' keeps the first on ties, and if every distance is 0 no second line is
                    ' created.
                    If dist > max Then Col_griderCalcObj2 = obj : max = dist
                Next
                ' The copy is moved by the largest distance toward the far surface's begin point,
                ' e.g. surfaces at 0 and 250 give a copy shifted 250 toward the far side.
                If Not Col_griderCalcObj2 Is Nothing Then
                    Dim p1 As New PointDouble : Dim p2 As New PointDouble
                    Col_griderCalcObj2.GetBegEndPoint(p1, p2)
                    griderCalcObj2 = GetMoveObj(griderCalcObj, max, p1)
                End If
            End If
        End If
        ' Nothing is passed for the second line here, so polearea and BottomPolearea come from the
        ' first line only, although objListLen below still sums over both.
        CalcModulePoleArea(curEle, girderElem, griderCalcObj1, Nothing, True, False, colCrossPole, polearea, BottomPolearea)
        If Not griderCalcObj1 Is Nothing Then objListLen += CalcPoleLen(colCrossPole, girderElem, griderCalcObj1, calcAreaObj, values)
        If Not griderCalcObj2 Is Nothing Then objListLen += CalcPoleLen(colCrossPole, girderElem, griderCalcObj2, calcAreaObj, values)
        myGriderParam.poleArea = polearea
        myGriderParam.BottompoleArea = BottomPolearea
        Dim height As Integer = 0
        Dim relheight As Integer = 0
        Dim nameStr = girderElem.Name.ToString
        nameStr = ReplaceName(nameStr)

        GetGriderHeight(m_doc, girderElem, height, relheight, Nothing)
        ' CInt rounds half to even, so a length of 2500.5 becomes 2500, and every later comparison
        ' and the formula use this integer.
        Dim len As Integer = CInt(griderCalcObj.CalcLen)

        Dim girderArea As Double = 0.0
        Dim relater As Integer = 0
        Dim D_area As Double = 0.0
        Dim boardArea As Double = 0.0
        Dim boardPly As Double = 0.0
        Dim crossArea As Double = 0.0

        '计算主龙骨扣除交叉龙骨后的面积
        CalcGriderSubParam(colCrossGirder, griderCalcObj, girderElem, boardPly, relater, boardArea, girderArea, crossArea, values)

        '获取扣除的主龙骨号
        Dim xs1 As Double = GriderClass.GetGirderXS(GetComponentLineGraphy(m_doc, m_app, girderElem), girderElem)
        ' A coefficient within 1e-5 of 1 takes the first branch; both branches start from the same
        ' flat height and differ only in how the sloped case is measured.
        If Abs(xs1 - 1) < 0.00001 Then '等边吊杆
            Dim Zs As Double = 0
            Dim Zs1 As Double = 0
            GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, Zs1, Zs)
            Dim Botomzs1 As Double = 0
            Dim Botomzs2 As Double = 0
            GetBoardAbsoluteUDHeight(m_doc, curEle, Botomzs1, Botomzs2)
            ' Flat height is the board's first returned level minus the girder's first returned
            ' level, less 2, e.g. 3000 - 2 - 2500 = 498.
            height = CInt(Botomzs1 - 2 - Zs1)
            boardPly = 0
            ' For a sloped board, a vertical line through the midpoint of the calculation line is
            ' cut with the board's bottom face; millimetres are divided by 304.8 to get Revit's
            ' internal feet.
            If isslopeTp = True Then
                Dim botomFace As Face = CalcGeometry3D.GetHostObjectBottomFace(curEle)
                Dim startpt As New PointDouble
                Dim endpt As New PointDouble
                griderCalcObj.GetBegEndPoint(startpt, endpt)
                Dim x As Double = (startpt.X + endpt.X) / 2 / 304.8
                Dim y As Double = (startpt.Y + endpt.Y) / 2 / 304.8
                ' The test line is centred on the face's height at UV (0.5, 0.5) and reaches 40
                ' feet above and below it, so the sloped face is crossed at the midpoint's X and
                ' Y.
                Dim z As Double = botomFace.Evaluate(New UV(0.5, 0.5)).Z
                Dim startpointer As New XYZ(x, y, z + 40)
                Dim endpointer As New XYZ(x, y, z - 40)
                Dim checkLine As Line = CreateLine(startpointer, endpointer)
                Dim Results As IntersectionResultArray = Nothing
                botomFace.Intersect(checkLine, Results)
                If Not Results Is Nothing AndAlso Results.Size > 0 Then
                    ' Converts the hit back to millimetres, e.g. a hit at 10 ft gives 3048 - 3000
                    ' + 2 = 50 when Zs1 is 3000; the flat height is kept when nothing is hit.
                    height = CInt(Results.Item(0).XYZPoint.Z * 304.8 - Zs1 + 2)
                End If
            End If
        Else
            Dim Zs As Double = 0
            Dim Zs1 As Double = 0
            GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, Zs1, Zs)
            Dim Botomzs1 As Double = 0
            Dim Botomzs2 As Double = 0
            GetBoardAbsoluteUDHeight(m_doc, curEle, Botomzs1, Botomzs2)
            height = CInt(Botomzs1 - 2 - Zs1)
            boardPly = 0
            If isslopeTp = True Then
                Dim botomFace As Face = CalcGeometry3D.GetHostObjectBottomFace(curEle)
                Dim girderBottomFace As PlanarFace = CalcGeometry3D.GetBottomFace(girderElem, True)
                Dim startpt As New PointDouble
                Dim endpt As New PointDouble
                griderCalcObj.GetBegEndPoint(startpt, endpt)
                Dim x As Double = (startpt.X + endpt.X) / 2 / 304.8
                Dim y As Double = (startpt.Y + endpt.Y) / 2 / 304.8
                Dim z As Double = botomFace.Evaluate(New UV(0.5, 0.5)).Z
                ' Solves the plane equation n·(p - origin) = 0 for Z at (x, y), giving the girder
                ' bottom face's height under the midpoint; a face with FaceNormal.Z of 0 would
                ' divide by zero.
                Dim botomFaceZ As Double = girderBottomFace.Origin.Z - (girderBottomFace.FaceNormal.X * (x - girderBottomFace.Origin.X) + girderBottomFace.FaceNormal.Y * (y - girderBottomFace.Origin.Y)) / girderBottomFace.FaceNormal.Z
                Dim startpointer As New XYZ(x, y, z + 40)
                Dim endpointer As New XYZ(x, y, z - 40)
                Dim checkLine As Line = CreateLine(startpointer, endpointer)
                Dim Results As IntersectionResultArray = Nothing
                botomFace.Intersect(checkLine, Results)
                If Not Results Is Nothing AndAlso Results.Size > 0 Then
                    ' Height is the vertical gap between the board's bottom face and the girder's
                    ' bottom face at the same X and Y, in millimetres plus 2.
                    height = CInt((Results.Item(0).XYZPoint.Z - botomFaceZ) * 304.8 + 2)
                End If
            End If
        End If


        ' len - objListLen is an integer, so this test means the poles use up the entire length.
        If Abs(CInt(len - objListLen)) < 0.1 OrElse height < 0 Then
            Return
        End If

        myGriderParam.len = len
        myGriderParam.poleLen = objListLen '对有碰撞的模型不计算， 这个值还有用
        myGriderParam.bigger = 0
        myGriderParam.relater = relater
        myGriderParam.height = height


        '物体面积
        myGriderParam.bottomArea = GetGirderBottomArea(girderElem, griderCalcObj, CurGraphy, colCrossPole, colCrossGirder, 0, myGriderParam.girderArea)
        ' D_area = (net length - boardArea - girderArea) * toWallPLy, e.g. (6000 - 400 - 300 -
        ' 200) * 120 = 612000.
        D_area = (CInt(len - objListLen) - boardArea - girderArea) * toWallPLy
        myGriderParam.Ply = toWallPLy
        myGriderParam.DArea = D_area
        myGriderParam.griderxs = xs1
        myGriderParam.boardPly = boardPly
        myGriderParam.name = nameStr
        myGriderParam.crossArea = crossArea


        Dim formula As String = ""

        ' The formula mirrors D_area in metres, dividing each millimetre value by 1000; a zero
        ' pole length or zero board area drops that term, and negative values match no branch,
        ' leaving the formula empty.
        If objListLen > 0 And boardArea > 0 Then
            formula = "(主龙骨：" & CTDbl(len / 1000) & "-" & CTDbl(objListLen / 1000) & "-" & CTDbl(girderArea / 1000) & "-" & CTDbl(boardArea / 1000) & ")*" & CTDbl(toWallPLy / 1000)
        ElseIf objListLen > 0 And boardArea = 0 Then
            formula = "(主龙骨：" & CTDbl(len / 1000) & "-" & CTDbl(objListLen / 1000) & "-" & CTDbl(girderArea / 1000) & ")*" & CTDbl(toWallPLy / 1000)
        ElseIf objListLen = 0 And boardArea > 0 Then
            formula = "(主龙骨：" & CTDbl(len / 1000) & "-" & CTDbl(boardArea / 1000) & "-" & CTDbl(girderArea / 1000) & ")*" & CTDbl(toWallPLy / 1000)
        ElseIf objListLen = 0 And boardArea = 0 Then
            formula = "(主龙骨：" & CTDbl(len / 1000) & "-" & CTDbl(girderArea / 1000) & ")*" & CTDbl(toWallPLy / 1000)
        End If

        myGriderParam.strFormula = formula

        ' Stores the calculation line and the element's integer id with the record so later steps
        ' can relate it to the model.
        myGriderParam.griderCalcObj = griderCalcObj
        myGriderParam.id = girderElem.Id.IntegerValue
        listGriderParam.Add(myGriderParam)

    End Sub

    ''' <summary>
    ''' Takes the girder's side-line graphics and gets its deduction from CalcGriderSubParam1 as a
    ''' length (deductLen). relater is never set here, so it is always stored as 0.
    ''' </summary>
    Private Sub GetGriderParam1(colCrossPole As Collection, colCrossGirder As Collection, boardElem As Element, girderSideLineGraphys As GraphicsBlock(), girderElem As Element, calcAreaObj As GraphicsBlock, griderCalcObj As GraphicsBlock, toWallPLy As Double, ByRef listGriderParam As List(Of griderParam1))
        Dim myGriderParam As New griderParam1()
        Dim values As GraphicsBlock() = Nothing
        Dim polearea As Double = 0.0
        Dim BottomPolearea As Double = 0.0
        Dim S_surfs As Collection = GetWallSideObj(girderElem, False)
        Dim griderCalcObj1 As GraphicsBlock = griderCalcObj
        Dim griderCalcObj2 As GraphicsBlock = Nothing
        Dim objListLen As Integer = 0
        If Not S_surfs Is Nothing Then
            If S_surfs.Count = 2 Then
                Dim max As Double = 0.0 : Dim Col_griderCalcObj2 As GraphicsBlock = Nothing
                For Each obj As GraphicsBlock In S_surfs
                    Dim dist As Double = System.Math.Abs(GetTwoObjDist(griderCalcObj, obj))
                    If dist > max Then Col_griderCalcObj2 = obj : max = dist
                Next
                If Not Col_griderCalcObj2 Is Nothing Then
                    Dim p1 As New PointDouble : Dim p2 As New PointDouble
                    Col_griderCalcObj2.GetBegEndPoint(p1, p2)
                    griderCalcObj2 = GetMoveObj(griderCalcObj, max, p1)
                End If
            End If
        End If
        ' Unlike the other overload, the shifted second line is passed too, so the pole areas can
        ' cover both sides of the girder.
        CalcModulePoleArea(curEle, girderElem, griderCalcObj1, griderCalcObj2, True, False, colCrossPole, polearea, BottomPolearea)
        If Not griderCalcObj1 Is Nothing Then objListLen += CalcPoleLen(colCrossPole, girderElem, griderCalcObj1, calcAreaObj, values)
        If Not griderCalcObj2 Is Nothing Then objListLen += CalcPoleLen(colCrossPole, girderElem, griderCalcObj2, calcAreaObj, values)
        myGriderParam.poleArea = polearea
        myGriderParam.BottompoleArea = BottomPolearea
        Dim height As Integer = 0
        Dim relheight As Integer = 0
        Dim nameStr = girderElem.Name.ToString
        nameStr = ReplaceName(nameStr)

        GetGriderHeight(m_doc, girderElem, height, relheight, Nothing)
        Dim len As Integer = CInt(griderCalcObj.CalcLen)

        Dim girderArea As Double = 0.0
        Dim relater As Integer = 0
        Dim D_area As Double = 0.0
        Dim boardArea As Double = 0.0
        Dim boardPly As Double = 0.0
        Dim crossArea As Double = 0.0
        Dim deductLen As Double = 0.0

        '计算主龙骨扣除交叉龙骨后的面积
        CalcGriderSubParam1(colCrossGirder, griderCalcObj, girderElem, girderSideLineGraphys, boardPly, girderArea, boardArea, deductLen, crossArea, values)

        '获取扣除的主龙骨号
        Dim xs1 As Double = GriderClass.GetGirderXS(GetComponentLineGraphy(m_doc, m_app, girderElem), girderElem)
        If Abs(xs1 - 1) < 0.00001 Then '等边吊杆
            Dim Zs As Double = 0
            Dim Zs1 As Double = 0
            GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, Zs1, Zs)
            Dim Botomzs1 As Double = 0
            Dim Botomzs2 As Double = 0
            GetBoardAbsoluteUDHeight(m_doc, curEle, Botomzs1, Botomzs2)
            height = CInt(Botomzs1 - 2 - Zs1)
            boardPly = 0
            If isslopeTp = True Then
                Dim botomFace As Face = CalcGeometry3D.GetHostObjectBottomFace(curEle)
                Dim startpt As New PointDouble
                Dim endpt As New PointDouble
                griderCalcObj.GetBegEndPoint(startpt, endpt)
                Dim x As Double = (startpt.X + endpt.X) / 2 / 304.8
                Dim y As Double = (startpt.Y + endpt.Y) / 2 / 304.8
                Dim z As Double = botomFace.Evaluate(New UV(0.5, 0.5)).Z
                Dim startpointer As New XYZ(x, y, z + 40)
                Dim endpointer As New XYZ(x, y, z - 40)
                Dim checkLine As Line = CreateLine(startpointer, endpointer)
                Dim Results As IntersectionResultArray = Nothing
                botomFace.Intersect(checkLine, Results)
                If Not Results Is Nothing AndAlso Results.Size > 0 Then
                    height = CInt(Results.Item(0).XYZPoint.Z * 304.8 - Zs1 + 2)
                End If
            End If
        Else
            Dim Zs As Double = 0
            Dim Zs1 As Double = 0
            GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, Zs1, Zs)
            Dim Botomzs1 As Double = 0
            Dim Botomzs2 As Double = 0
            GetBoardAbsoluteUDHeight(m_doc, curEle, Botomzs1, Botomzs2)
            height = CInt(Botomzs1 - 2 - Zs1)
            boardPly = 0
            If isslopeTp = True Then
                Dim botomFace As Face = CalcGeometry3D.GetHostObjectBottomFace(curEle)
                Dim girderBottomFace As PlanarFace = CalcGeometry3D.GetBottomFace(girderElem, True)
                Dim startpt As New PointDouble
                Dim endpt As New PointDouble
                griderCalcObj.GetBegEndPoint(startpt, endpt)
                Dim x As Double = (startpt.X + endpt.X) / 2 / 304.8
                Dim y As Double = (startpt.Y + endpt.Y) / 2 / 304.8
                Dim z As Double = botomFace.Evaluate(New UV(0.5, 0.5)).Z
                Dim botomFaceZ As Double = girderBottomFace.Origin.Z - (girderBottomFace.FaceNormal.X * (x - girderBottomFace.Origin.X) + girderBottomFace.FaceNormal.Y * (y - girderBottomFace.Origin.Y)) / girderBottomFace.FaceNormal.Z
                Dim startpointer As New XYZ(x, y, z + 40)
                Dim endpointer As New XYZ(x, y, z - 40)
                Dim checkLine As Line = CreateLine(startpointer, endpointer)
                Dim Results As IntersectionResultArray = Nothing
                botomFace.Intersect(checkLine, Results)
                If Not Results Is Nothing AndAlso Results.Size > 0 Then
                    height = CInt((Results.Item(0).XYZPoint.Z - botomFaceZ) * 304.8 + 2)
                End If
            End If
        End If


        ' Same exit rule as the other overload: no record when the net length is zero or the
        ' height is negative.
        If Abs(CInt(len - objListLen)) < 0.1 OrElse height < 0 Then
            Return
        End If

        myGriderParam.len = len
        myGriderParam.poleLen = objListLen '对有碰撞的模型不计算， 这个值还有用
        myGriderParam.bigger = 0
        myGriderParam.relater = relater
        myGriderParam.height = height


        '物体面积
        myGriderParam.bottomArea = GetGirderBottomArea(girderElem, griderCalcObj, CurGraphy, colCrossPole, colCrossGirder, 0, myGriderParam.girderArea)
        ' deductLen replaces girderArea in the deduction, e.g. (6000 - 400 - 300 - 150) * 120 =
        ' 618000 with a deductLen of 150.
        D_area = (CInt(len - objListLen) - boardArea - deductLen) * toWallPLy
        myGriderParam.Ply = toWallPLy
        myGriderParam.DArea = D_area
        myGriderParam.griderxs = xs1
        myGriderParam.boardPly = boardPly
        myGriderParam.name = nameStr
        myGriderParam.crossArea = crossArea


        Dim formula As String = ""

        ' The formula mirrors the deductLen-based D_area, so the text and the stored value use the
        ' same terms.
        If objListLen > 0 And boardArea > 0 Then
            formula = "(主龙骨：" & CTDbl(len / 1000) & "-" & CTDbl(objListLen / 1000) & "-" & CTDbl(deductLen / 1000) & "-" & CTDbl(boardArea / 1000) & ")*" & CTDbl(toWallPLy / 1000)
        ElseIf objListLen > 0 And boardArea = 0 Then
            formula = "(主龙骨：" & CTDbl(len / 1000) & "-" & CTDbl(objListLen / 1000) & "-" & CTDbl(deductLen / 1000) & ")*" & CTDbl(toWallPLy / 1000)
        ElseIf objListLen = 0 And boardArea > 0 Then
            formula = "(主龙骨：" & CTDbl(len / 1000) & "-" & CTDbl(boardArea / 1000) & "-" & CTDbl(deductLen / 1000) & ")*" & CTDbl(toWallPLy / 1000)
        ElseIf objListLen = 0 And boardArea = 0 Then
            formula = "(主龙骨：" & CTDbl(len / 1000) & "-" & CTDbl(deductLen / 1000) & ")*" & CTDbl(toWallPLy / 1000)
        End If

        myGriderParam.strFormula = formula

        ' As in the other overload, the record keeps the calculation line and element id before it
        ' is appended.
        myGriderParam.griderCalcObj = griderCalcObj
        myGriderParam.id = girderElem.Id.IntegerValue
        listGriderParam.Add(myGriderParam)

    End Sub

End Class
