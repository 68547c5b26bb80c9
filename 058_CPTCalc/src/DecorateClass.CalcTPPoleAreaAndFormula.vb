' Measures how much of the current board's outline is covered by crossing poles and builds display
' formulas for such areas; lengths are divided by 1000 and areas by 1,000,000 when written into
' formula text. CalcTPPoleArea filters the crossing poles, overlays each qualifying pole's outline
' on CurGraphy, adds up the overlap, and stores every overlap piece in growing arrays that the
' formula helpers join into one "∑S＝" expression. GetTPFormula writes one bracketed term from
' CurGraphy's size less a hole area, times a factor. GetTPMTJSJRelativHeight reads a level
' elevation in millimetres. CalcTPPoleArea and GetTPFormula read CurGraphy, and CalcTPPoleArea
' also reads curEle, from the instance rather than from parameters.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports RevitGeometryLib
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    '计算条砖量 
    Public Function CalcTPPoleArea(ByVal boardList As List(Of Element), ByVal IsDLZ As Boolean, ByVal PoleArea As Double, ByRef formula As String, ByVal colCrossPole As Collection, ByVal colCrossWallLB As Collection, ByRef col3DCheckId As Collection) As Double
        CalcTPPoleArea = 0
        Dim hasCrossPoles As Collection
        Dim subPoleAreaArray() As Double
        Dim subDKTAreaArray() As Double
        Dim subDKTLenArray() As Double
        ' An empty or missing pole collection returns 0 at once, and formula keeps whatever the
        ' caller passed in.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return 0
        Else
            Dim elemWidth As Integer = 0
            Dim elemHeight As Integer = 0
            ' The board's width and height come from curEle, not from boardList, and each pole is
            ' tested against them by IsCross with a tolerance of 0.
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, curEle, elemWidth, elemHeight)
            Dim RelationElev As Integer = elemHeight
            Dim RelationWidth As Integer = elemWidth
            subPoleAreaArray = Nothing
            subDKTAreaArray = Nothing
            subDKTLenArray = Nothing
            ' hasCrossPoles is cleared only here, before the loop, so the value left by one pole
            ' is what the next pole's lookup starts with.
            hasCrossPoles = Nothing
            For Each ele As Element In colCrossPole
                Dim iWidth As Integer = 0
                Dim iHeight As Integer = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, ele, iWidth, iHeight)
                Dim tmpHeight As Integer = iHeight
                Dim tmpWidth As Integer = iWidth
                If IsCross(RelationWidth, RelationElev, tmpWidth, tmpHeight, 0) Then
                    ' In single or some-component mode every pole shares the caller's
                    ' colCrossWallLB; otherwise the walls are looked up for each pole.
                    If PubModule.IsSingleComponentCalc OrElse PubModule.IsSomeComponentCalc Then
                        hasCrossPoles = colCrossWallLB
                    Else
                        GetLDMPoleCrossWallLB(ele, hasCrossPoles)
                    End If
                    '根据柱子的类型进行分类。
                    If IsDLPole(ele, False, hasCrossPoles) Then
                        Dim PoleGraph As GraphicsBlock = Nothing
                        If MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, ele, PoleGraph) Then
                            Dim oneArea As Double = 0
                            Dim unionGraphyArray As GraphicsBlock() = Nothing
                            ' The overlap of the board outline with the pole outline can come back
                            ' as several pieces, and their areas are summed into oneArea.
                            OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, PoleGraph, unionGraphyArray)
                            If Not unionGraphyArray Is Nothing Then
                                For Each tmp As GraphicsBlock In unionGraphyArray
                                    oneArea += tmp.CalcArea
                                Next
                                ' This is a strict comparison: with PoleArea 0.5, an overlap
                                ' totalling exactly 0.5 is skipped. Only poles that pass add to
                                ' the result, the formula arrays and col3DCheckId.
                                If oneArea > PoleArea Then
                                    CalcTPPoleArea += oneArea
                                    For Each piece As GraphicsBlock In unionGraphyArray
                                        Dim McrossArea As Double = 0
                                        Dim McrossLen As Double = 0
                                        ' Every overlap piece is measured for length, and oneArea
                                        ' adds up every piece. A positive area sends the piece
                                        ' to the area-and-length arrays. Otherwise the piece's area goes to the
                                        ' plain pole-area array.
                                        CalcArea(piece, McrossArea, McrossLen, 0)
                                        If McrossArea > 0 Then
                                            If subDKTAreaArray Is Nothing Then
                                                ' Each array grows by one slot per entry. The first
                                                ' ReDim gives length 1. Later, a length of 2 becomes
                                                ' (0 To 2), length 3, and the new value lands at
                                                ' index 2.
                                                ReDim subDKTAreaArray(0)
                                            Else
                                                ReDim Preserve subDKTAreaArray(0 To subDKTAreaArray.Length)
                                            End If
                                            subDKTAreaArray(subDKTAreaArray.Length - 1) = McrossArea
                                            If subDKTLenArray Is Nothing Then
                                                ReDim subDKTLenArray(0)
                                            Else
                                                ReDim Preserve subDKTLenArray(0 To subDKTLenArray.Length)
                                            End If
                                            subDKTLenArray(subDKTLenArray.Length - 1) = McrossLen

                                        Else
                                            If subPoleAreaArray Is Nothing Then
                                                ReDim subPoleAreaArray(0)
                                            Else
                                                ReDim Preserve subPoleAreaArray(0 To subPoleAreaArray.Length)
                                            End If
                                            subPoleAreaArray(subPoleAreaArray.Length - 1) = piece.CalcArea
                                        End If
                                    Next
                                    ' The pole is keyed by its id text, so a pole reached twice is
                                    ' recorded once.
                                    If Not col3DCheckId.Contains(ele.Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                    End If
                                End If
                            End If

                        End If
                    End If
                End If
            Next
            ' Plain pole pieces are written first, then the area-and-length pieces, and the result
            ' replaces the caller's formula.
            formula = ReturnSubPoleFormula(subPoleAreaArray)
            formula = formula & ReturnFormula(subDKTAreaArray, subDKTLenArray)

            If (Not formula Is Nothing And formula.Length > 0) Then
                ' The last character of the joined text is dropped and a full-width closing
                ' bracket is appended after the "∑S＝" prefix.
                formula = "  ∑S＝" & formula.Substring(0, formula.Length - 1) & "）"
            End If
            Return CalcTPPoleArea
        End If
    End Function

    '根据梁的类型，立线和跨线（或者是开间和侧面），xs，是否有洞口计算条砖量
    Private Sub GetTPFormula(ByVal tpXS As Double, ByVal isDedHole As Boolean, ByVal holeArea As Double, ByRef area As Double, ByRef formula As String)
        formula = ""
        area = 0
        Dim Length As Double = 0
        Dim Width As Double = 0


        ' When CalcArea returns True, the term is written as length × width. Otherwise it uses the
        ' area that CalcArea returned.
        If CalcArea(CurGraphy, Length, Width, area) Then
            ' A factor within PRECISION of 1 leaves out the "×factor" tail. For example, Length
            ' 3000, Width 200, no hole and factor 1.5 give 3000/1000, 200/1000 and 0, followed by
            ' ×1.5.
            If Math.Abs(tpXS - 1) < PRECISION Then
                formula = "  （" & CTDbl(Length / 1000) & "×" & CTDbl(Width / 1000) & "－" & CTDbl(holeArea / 1000 / 1000) & "）"
            Else
                formula = "  （" & CTDbl(Length / 1000) & "×" & CTDbl(Width / 1000) & "－" & CTDbl(holeArea / 1000 / 1000) & "）" & "×" & CTDbl(tpXS)
            End If
        Else
            If Math.Abs(tpXS - 1) < PRECISION Then
                formula = "  （" & CTDbl(area / 1000 / 1000) & "－" & CTDbl(holeArea / 1000 / 1000) & "）"
            Else
                formula = "  （" & CTDbl(area / 1000 / 1000) & "－" & CTDbl(holeArea / 1000 / 1000) & "）" & "×" & CTDbl(tpXS)
            End If
        End If

    End Sub

    Private Function GetTPMTJSJRelativHeight(ByVal board As Element)
        If board Is Nothing Then Return 0
        Dim tmp As Double = 0
        ' Returns 0 when the board or its level is missing. Otherwise the level that
        ' GetFormerLevel returns is preferred, with the board's own level as the fallback.
        Dim Lev1 As Element = Elevation.GetGirderElementElevation(PubModule.m_doc, board, PubModule.listProjectLevel)
        If Not Lev1 Is Nothing Then
            Dim Lev2 As Element = Elevation.GetFormerLevel(PubModule.m_doc, Lev1, PubModule.listProjectLevel)
            If Not Lev2 Is Nothing Then
                ' Revit stores elevations in feet, so a level at 10 ft gives 3048 mm.
                tmp = Lev2.get_Parameter(BuiltInParameter.LEVEL_ELEV).AsDouble * 304.8
            Else
                tmp = Lev1.get_Parameter(BuiltInParameter.LEVEL_ELEV).AsDouble * 304.8
            End If
        End If
        Return tmp
    End Function

End Class
