' Works out the top elevation of a pole element as an integer, choosing among several calculation
' modes read from configuration, and builds range-bucket remark text for a length.
' GetZcPoleUpHeight and GetZcPoleUpHeightQD share the same branches and differ only in which
' lookup (GetMethodValue or GetMethodQDValue) supplies the mode; the two hat variants pair up the
' same way. The slab-based modes all run one filter on each board in the collection: solid
' intersection with the pole, vertical overlap with the pole's own span, and plan overlap of the
' board's bottom area with CurGraphy. They rely on the class state upheight, downHeight, m_doc,
' m_app and CurGraphy already being set before they are called.
Imports CptLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports GraphicsMathLib
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.UI.Selection
Imports BaseControlLib
Imports ElevationLib

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "计算"
    ''' <summary>
    ''' 处理长度个性工况
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="colCalcCondition"></param>
    ''' <param name="len"></param>
    ''' <param name="remark"></param>
    Private Sub GetLenInstanceRemark(ByVal key As String, ByVal colCalcCondition As Microsoft.VisualBasic.Collection, ByVal len As Double, ByRef remark As String, ByRef remarkQD As String)
        ' Nothing is appended when there are no conditions or the length is zero or negative, so
        ' remark and remarkQD come back exactly as passed in.
        If colCalcCondition Is Nothing OrElse colCalcCondition.Count = 0 OrElse len <= 0 Then
            Exit Sub
        End If

        ' len is ByVal, so this rounding only affects the bucket comparison here, not the caller's
        ' value; for example 3.456 becomes 3.46 before it is compared with the thresholds.
        len = Math.Round(len, 2, MidpointRounding.AwayFromZero)
        Dim valueStr As String = String.Empty
        Dim value() As String = Nothing
        ' An empty key, or a key the Collection does not contain, leaves value as Nothing, and the
        ' method then appends nothing.
        If key <> "" AndAlso colCalcCondition.Contains(key) Then
            valueStr = DirectCast(colCalcCondition(key), CptLib.CalcCondition).value
            If valueStr.Length > 0 Then
                ' A full-width semicolon takes priority as the separator; only when none is
                ' present is the string split on the ASCII semicolon, so the two separators cannot
                ' be mixed in one value.
                If valueStr.Contains("；") Then
                    value = valueStr.Split("；"c)
                Else
                    value = valueStr.Split(";"c)
                End If
            End If
        End If

        ' The thresholds are read as an ascending list, and each token is converted with CDbl,
        ' which throws InvalidCastException on a non-numeric or empty token, for example from a
        ' trailing separator.
        If (Not value Is Nothing) AndAlso value.Length > 0 Then
            ' With value "3;6;9": a len of 2 appends "≤3", a len of 10 appends ">9", and a len of
            ' 7 falls through to the loop and appends "6<≤9".
            If len <= CDbl(value(0)) Then
                remark = remark + "≤" + value(0) + vbCrLf
                remarkQD = remarkQD + "≤" + value(0) + vbCrLf
            ElseIf len > CDbl(value(value.GetUpperBound(0))) Then
                remark = remark + ">" + value(value.GetUpperBound(0)) + vbCrLf
                remarkQD = remarkQD + ">" + value(value.GetUpperBound(0)) + vbCrLf
            Else
                Dim j As Integer
                ' Each adjacent pair of thresholds forms a half-open range (lower, upper]; with
                ' ascending thresholds exactly one pair matches, but unsorted input can match
                ' several pairs or none, appending several lines or nothing.
                For i As Integer = 0 To value.Length - 2
                    j = i + 1
                    If len > CDbl(value(i)) AndAlso len <= CDbl(value(j)) Then
                        remark = remark + value(i) + "<" + "≤" + value(j) + vbCrLf
                        remarkQD = remarkQD + value(i) + "<" + "≤" + value(j) + vbCrLf
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' 获取站长用材上端标高
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="colCrossFloor"></param>
    ''' <param name="listLevels"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetZcPoleUpHeight(ByVal elem As Element, ByVal colCrossFloor As Microsoft.VisualBasic.Collection, ByVal listLevels As List(Of Element)) As Integer
        ' The returned mode string picks one branch below; any mode not listed falls to Case Else
        ' and yields 0.
        Dim methodValue = GetMethodValue("站长用材上端标高")
        Select Case methodValue.mode
            Case "板中"
                If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
                    ' The loop keeps the elevation computed from the thickest qualifying board;
                    ' maxPly starts at the lowest double so the first qualifying board always wins
                    ' the first comparison.
                    Dim maxPly As Double = -Double.MaxValue '厚度
                    Dim UDValue As Double = -Double.MaxValue 'UD值
                    Dim sideArea As GraphicsBlock = Nothing '板侧面积几何对象
                    Dim validFloorCount As Integer = 0 '有效板的数量

                    ' Every board must pass three successive filters before it counts: solid
                    ' intersection, vertical overlap and plan overlap.
                    For Each board As Element In colCrossFloor
                        '判读实体是否相交
                        If Intersect.IsSolidIntersect(elem, board) = True Then
                            '获取UD值
                            Dim up As Double = 0
                            Dim down As Double = 0
                            ' up and down are filled ByRef with the board's absolute top and
                            ' bottom heights; they feed both the overlap test and the elevation
                            ' formula.
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, up, down)
                            ' The pole's own span from downHeight to upheight must overlap the
                            ' board's span from down to up, with a tolerance of 0; a board that
                            ' does not overlap is skipped.
                            If BaseGraphy.IsCross(upheight, downHeight, up, down, 0) = True Then
                                sideArea = BaseGraphy.GetBoardBottomAreaObj(board)
                                ' The board's bottom area object must exist and overlap the pole's
                                ' current graphic in plan; otherwise the board is ignored.
                                If (Not sideArea Is Nothing) AndAlso OverlayClass.IsOverGraphy1(Me.CurGraphy, sideArea) Then
                                    Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, board, False)
                                    '板实体厚度
                                    Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, board)

                                    Dim udzValue As Double = 0.0
                                    ' An xs within 0.00001 of 1 is treated as exactly 1, and the
                                    ' board's bottom height is used directly.
                                    If Math.Abs(xs - 1) < 0.00001 Then
                                        udzValue = down
                                    Else
                                        ' Otherwise the elevation is the midpoint less half of ply
                                        ' divided by xs. For example, with down 3000, up 3120, ply
                                        ' 120 and xs 1.2, the result is 3060 - 50 = 3010.
                                        udzValue = (down + up) / 2 - ply / xs / 2
                                    End If
                                    ' Because the comparison is strict, when two boards have the
                                    ' same thickness the one met first in the collection keeps its
                                    ' value.
                                    If ply > maxPly Then
                                        UDValue = udzValue
                                        maxPly = ply
                                    End If
                                    validFloorCount = validFloorCount + 1
                                End If
                            End If
                        End If
                    Next
                    ' If no board passes every filter, the pole's current upheight is returned
                    ' unchanged.
                    If validFloorCount = 0 Then
                        Return upheight
                    Else
                        ' CInt rounds to the nearest integer, with halves going to the even
                        ' neighbour, so 3010.5 becomes 3010.
                        Return CInt(UDValue)
                    End If
                Else
                    Return upheight
                End If

            ' Uses the same per-board formula, but returns the average over all qualifying boards
            ' instead of choosing by thickness.
            Case "板顶"
                If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
                    Dim sum As Double = 0
                    Dim sideArea As GraphicsBlock = Nothing '板侧面积几何对象
                    Dim validFloorCount As Integer = 0 '有效板的数量
                    For Each board As Element In colCrossFloor
                        '判读实体是否相交
                        If Intersect.IsSolidIntersect(elem, board) = True Then
                            '获取UD值
                            Dim up As Double = 0
                            Dim down As Double = 0
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, up, down)
                            If BaseGraphy.IsCross(upheight, downHeight, up, down, 0) = True Then
                                sideArea = BaseGraphy.GetBoardBottomAreaObj(board)
                                If (Not sideArea Is Nothing) AndAlso OverlayClass.IsOverGraphy1(Me.CurGraphy, sideArea) Then
                                    Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, board, False)
                                    '板实体厚度
                                    Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, board)

                                    Dim udzValue As Double = 0.0
                                    If Math.Abs(xs - 1) < 0.00001 Then
                                        udzValue = down
                                    Else
                                        udzValue = (down + up) / 2 - ply / xs / 2
                                    End If
                                    validFloorCount = validFloorCount + 1
                                    sum += udzValue
                                End If
                            End If
                        End If
                    Next
                    If validFloorCount = 0 Then
                        Return upheight
                    Else
                        ' With qualifying values 3010 and 3050, the sum 6060 divided by a count of
                        ' 2 gives 3030.
                        Return CInt(sum / validFloorCount)
                    End If
                Else
                    Return upheight
                End If

            ' Mirrors the thickest-board branch but keeps the value from the thinnest qualifying
            ' board; minPly starts at the highest double so the first qualifying board is always
            ' taken.
            Case "板底"
                If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
                    Dim minPly As Double = Double.MaxValue '厚度
                    Dim UDValue As Double = -Double.MaxValue 'UD值
                    Dim sideArea As GraphicsBlock = Nothing '板侧面积几何对象
                    Dim validFloorCount As Integer = 0 '有效板的数量

                    For Each board As Element In colCrossFloor
                        '判读实体是否相交
                        If Intersect.IsSolidIntersect(elem, board) = True Then
                            '获取UD值
                            Dim up As Double = 0
                            Dim down As Double = 0
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, up, down)
                            If BaseGraphy.IsCross(upheight, downHeight, up, down, 0) = True Then
                                sideArea = BaseGraphy.GetBoardBottomAreaObj(board)
                                If (Not sideArea Is Nothing) AndAlso OverlayClass.IsOverGraphy1(Me.CurGraphy, sideArea) Then
                                    Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, board, False)
                                    '板实体厚度
                                    Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, board)

                                    Dim udzValue As Double = 0.0
                                    If Math.Abs(xs - 1) < 0.00001 Then
                                        udzValue = down
                                    Else
                                        udzValue = (down + up) / 2 - ply / xs / 2
                                    End If
                                    ' Strict less-than, so among boards of equal thickness the
                                    ' first one in the collection is kept.
                                    If ply < minPly Then
                                        UDValue = udzValue
                                        minPly = ply
                                    End If
                                    validFloorCount = validFloorCount + 1
                                End If
                            End If
                        End If
                    Next
                    If validFloorCount = 0 Then
                        Return upheight
                    Else
                        Return CInt(UDValue)
                    End If
                Else
                    Return upheight
                End If

            ' This mode takes no geometry into account and returns upheight as it stands.
            Case "照明配电箱"
                Return upheight

            Case "标高差"
                ' The element's level is resolved from its LevelId, and GetLowerUpperLevel fills
                ' upElevation ByRef with the level above it, chosen from listLevels.
                Dim elemlevel As Element = m_doc.GetElement(elem.LevelId)
                Dim upElevation As Element = Nothing
                Elevation.GetLowerUpperLevel(m_doc, elemlevel, listLevels, Nothing, upElevation)
                ' When the lookup returns the element's own level, taken to mean there is no
                ' higher level, the current upheight is kept.
                If upElevation.Id.IntegerValue = elemlevel.Id.IntegerValue Then
                    Return upheight
                Else
                    ' LEVEL_ELEV is in Revit's internal unit of feet, and multiplying by 304.8
                    ' gives millimetres; a level at 10 ft gives 3048.
                    Return CInt(upElevation.Parameter(BuiltInParameter.LEVEL_ELEV).AsDouble * 304.8)
                End If

            ' Unlike the other slab modes, this one uses each board's top side and keeps the
            ' highest value among the qualifying boards, with no regard to thickness.
            Case "板中-跨层"
                If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
                    ' Despite its name, sum holds a running maximum; it starts at the lowest
                    ' double so the first qualifying board always replaces it.
                    Dim sum As Double = -Double.MaxValue
                    Dim sideArea As GraphicsBlock = Nothing '板侧面积几何对象
                    ' haveFloor stays True only while no board has qualified; the first qualifying
                    ' board sets it to False.
                    Dim haveFloor As Boolean = True

                    For Each board As Element In colCrossFloor
                        '判读实体是否相交
                        If Intersect.IsSolidIntersect(elem, board) = True Then
                            '获取UD值
                            Dim up As Double = 0.0
                            Dim down As Double = 0.0
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, up, down)
                            If BaseGraphy.IsCross(upheight, downHeight, up, down, 0) = True Then
                                sideArea = BaseGraphy.GetBoardBottomAreaObj(board)
                                If (Not sideArea Is Nothing) AndAlso OverlayClass.IsOverGraphy1(Me.CurGraphy, sideArea) Then
                                    Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, board, False)

                                    '板实体厚度
                                    Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, board)
                                    Dim udzValue As Double = 0.0
                                    If Math.Abs(xs - 1) < 0.00001 Then
                                        udzValue = up
                                    Else
                                        ' The midpoint plus half of ply divided by xs; with down
                                        ' 3000, up 3120, ply 120 and xs 1.2 this gives 3060 + 50 =
                                        ' 3110.
                                        udzValue = (down + up) / 2 + ply / xs / 2
                                    End If
                                    If udzValue > sum Then
                                        sum = udzValue
                                    End If
                                    haveFloor = False
                                End If
                            End If
                        End If
                    Next
                    ' With no qualifying board, sum still holds its starting value, so upheight is
                    ' returned instead.
                    If haveFloor = True Then
                        Return upheight
                    Else
                        Return CInt(sum)
                    End If
                Else
                    Return upheight
                End If


            ' An unrecognised or empty mode returns 0, not upheight, so callers receive a zero
            ' elevation.
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' 获取站长用材上端标高
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="colCrossFloor"></param>
    ''' <param name="listLevels"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetZcPoleUpHeightQD(ByVal elem As Element, ByVal colCrossFloor As Microsoft.VisualBasic.Collection, ByVal listLevels As List(Of Element)) As Integer
        ' Takes the same branches as GetZcPoleUpHeight but reads its mode through
        ' GetMethodQDValue, so the two can be configured independently under the same key.
        Dim methodValue = GetMethodQDValue("站长用材上端标高")
        Select Case methodValue.mode
            Case "板中"
                If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
                    Dim maxPly As Double = -Double.MaxValue '厚度
                    Dim UDValue As Double = -Double.MaxValue 'UD值
                    Dim sideArea As GraphicsBlock = Nothing '板侧面积几何对象
                    Dim validFloorCount As Integer = 0 '有效板的数量

                    For Each board As Element In colCrossFloor
                        '判读实体是否相交
                        If Intersect.IsSolidIntersect(elem, board) = True Then
                            '获取UD值
                            Dim up As Double = 0
                            Dim down As Double = 0
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, up, down)
                            If BaseGraphy.IsCross(upheight, downHeight, up, down, 0) = True Then
                                sideArea = BaseGraphy.GetBoardBottomAreaObj(board)
                                If (Not sideArea Is Nothing) AndAlso OverlayClass.IsOverGraphy1(Me.CurGraphy, sideArea) Then
                                    Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, board, False)
                                    '板实体厚度
                                    Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, board)

                                    Dim udzValue As Double = 0.0
                                    If Math.Abs(xs - 1) < 0.00001 Then
                                        udzValue = down
                                    Else
                                        udzValue = (down + up) / 2 - ply / xs / 2
                                    End If
                                    If ply > maxPly Then
                                        UDValue = udzValue
                                        maxPly = ply
                                    End If
                                    validFloorCount = validFloorCount + 1
                                End If
                            End If
                        End If
                    Next
                    If validFloorCount = 0 Then
                        Return upheight
                    Else
                        Return CInt(UDValue)
                    End If
                Else
                    Return upheight
                End If

            Case "板顶"
                If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
                    Dim sum As Double = 0
                    Dim sideArea As GraphicsBlock = Nothing '板侧面积几何对象
                    Dim validFloorCount As Integer = 0 '有效板的数量
                    For Each board As Element In colCrossFloor
                        '判读实体是否相交
                        If Intersect.IsSolidIntersect(elem, board) = True Then
                            '获取UD值
                            Dim up As Double = 0
                            Dim down As Double = 0
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, up, down)
                            If BaseGraphy.IsCross(upheight, downHeight, up, down, 0) = True Then
                                sideArea = BaseGraphy.GetBoardBottomAreaObj(board)
                                If (Not sideArea Is Nothing) AndAlso OverlayClass.IsOverGraphy1(Me.CurGraphy, sideArea) Then
                                    Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, board, False)
                                    '板实体厚度
                                    Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, board)

                                    Dim udzValue As Double = 0.0
                                    If Math.Abs(xs - 1) < 0.00001 Then
                                        udzValue = down
                                    Else
                                        udzValue = (down + up) / 2 - ply / xs / 2
                                    End If
                                    validFloorCount = validFloorCount + 1
                                    sum += udzValue
                                End If
                            End If
                        End If
                    Next
                    If validFloorCount = 0 Then
                        Return upheight
                    Else
                        Return CInt(sum / validFloorCount)
                    End If
                Else
                    Return upheight
                End If

            Case "板底"
                If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
                    Dim minPly As Double = Double.MaxValue '厚度
                    ' This branch starts UDValue at the highest double, not the lowest, but
                    ' UDValue is only returned after some board has assigned it, so the result
                    ' does not differ.
                    Dim UDValue As Double = Double.MaxValue 'UD值
                    Dim sideArea As GraphicsBlock = Nothing '板侧面积几何对象
                    Dim validFloorCount As Integer = 0 '有效板的数量

                    For Each board As Element In colCrossFloor
                        '判读实体是否相交
                        If Intersect.IsSolidIntersect(elem, board) = True Then
                            '获取UD值
                            Dim up As Double = 0
                            Dim down As Double = 0
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, up, down)
                            If BaseGraphy.IsCross(upheight, downHeight, up, down, 0) = True Then
                                sideArea = BaseGraphy.GetBoardBottomAreaObj(board)
                                If (Not sideArea Is Nothing) AndAlso OverlayClass.IsOverGraphy1(Me.CurGraphy, sideArea) Then
                                    Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, board, False)
                                    '板实体厚度
                                    Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, board)

                                    Dim udzValue As Double = 0.0
                                    If Math.Abs(xs - 1) < 0.00001 Then
                                        udzValue = down
                                    Else
                                        udzValue = (down + up) / 2 - ply / xs / 2
                                    End If
                                    If ply < minPly Then
                                        UDValue = udzValue
                                        minPly = ply
                                    End If
                                    validFloorCount = validFloorCount + 1
                                End If
                            End If
                        End If
                    Next
                    If validFloorCount = 0 Then
                        Return upheight
                    Else
                        Return CInt(UDValue)
                    End If
                Else
                    Return upheight
                End If

            Case "照明配电箱"
                Return upheight

            Case "标高差"
                Dim elemlevel As Element = m_doc.GetElement(elem.LevelId)
                Dim upElevation As Element = Nothing
                Elevation.GetLowerUpperLevel(m_doc, elemlevel, listLevels, Nothing, upElevation)
                If upElevation.Id.IntegerValue = elemlevel.Id.IntegerValue Then
                    Return upheight
                Else
                    Return CInt(upElevation.Parameter(BuiltInParameter.LEVEL_ELEV).AsDouble * 304.8)
                End If

            ' Mirrors the cross-layer branch above: the highest top-side value among qualifying
            ' boards, or upheight when no board qualifies.
            Case "板中-跨层"
                If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
                    Dim sum As Double = -Double.MaxValue
                    Dim sideArea As GraphicsBlock = Nothing '板侧面积几何对象
                    Dim haveFloor As Boolean = True

                    For Each board As Element In colCrossFloor
                        '判读实体是否相交
                        If Intersect.IsSolidIntersect(elem, board) = True Then
                            '获取UD值
                            Dim up As Double = 0.0
                            Dim down As Double = 0.0
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, up, down)
                            If BaseGraphy.IsCross(upheight, downHeight, up, down, 0) = True Then
                                sideArea = BaseGraphy.GetBoardBottomAreaObj(board)
                                If (Not sideArea Is Nothing) AndAlso OverlayClass.IsOverGraphy1(Me.CurGraphy, sideArea) Then
                                    Dim xs As Double = BoardClass.GetBoardXS(m_doc, m_app, board, False)

                                    '板实体厚度
                                    Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, board)
                                    Dim udzValue As Double = 0.0
                                    If Math.Abs(xs - 1) < 0.00001 Then
                                        udzValue = up
                                    Else
                                        udzValue = (down + up) / 2 + ply / xs / 2
                                    End If
                                    If udzValue > sum Then
                                        sum = udzValue
                                    End If
                                    haveFloor = False
                                End If
                            End If
                        End If
                    Next
                    If haveFloor = True Then
                        Return upheight
                    Else
                        Return CInt(sum)
                    End If
                Else
                    Return upheight
                End If


            ' As in the other method, an unlisted mode yields 0.
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' 获取站长用材上端标高帽子
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="listLevels"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetZcPoleHatUpHeight(ByVal elem As Element, ByVal listLevels As List(Of Element)) As Integer
        ' Picks the hat top elevation from the configured mode: two modes reuse the pole's
        ' existing span values, and one reads the level elevation.
        Dim methodValue = GetMethodValue("站长用材上端标高-帽子")
        Select Case methodValue.mode
            Case "标高帽"
                ' This mode returns the pole's lower height downHeight, not upheight.
                Return downHeight
            Case "标高"
                Return upheight
            Case "标高差"
                ' The level that Elevation.GetElementElevation picks for the element from
                ' listLevels supplies LEVEL_ELEV in feet, and multiplying by 304.8 converts it to
                ' integer millimetres.
                Return CInt(Elevation.GetElementElevation(m_doc, elem, listLevels).Parameter(BuiltInParameter.LEVEL_ELEV).AsDouble * 304.8)
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' 获取站长用材上端标高帽子
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="listLevels"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetZcPoleHatUpHeightQD(ByVal elem As Element, ByVal listLevels As List(Of Element)) As Integer
        ' Same branches as GetZcPoleHatUpHeight, with the mode read through GetMethodQDValue.
        Dim methodValue = GetMethodQDValue("站长用材上端标高-帽子")
        Select Case methodValue.mode
            Case "标高帽"
                Return downHeight
            Case "标高"
                Return upheight
            Case "标高差"
                ' Same feet-to-millimetre conversion of the element's level elevation as in the
                ' other hat method; any other mode returns 0.
                Return CInt(Elevation.GetElementElevation(m_doc, elem, listLevels).Parameter(BuiltInParameter.LEVEL_ELEV).AsDouble * 304.8)
            Case Else
                Return 0
        End Select
    End Function

#End Region

End Class
