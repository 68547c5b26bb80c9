' Works out a length-weighted board figure for a wall decoration element and reorders count label
' strings. The two board functions differ only in whether the wall or pole footprint is passed as
' an element or as a ready area graphic. Each one clips the decoration's height band and gets its
' plan line. It then asks GetPoleOverLineGraphy for the stretches of that line covered by crossing
' poles, builds elevation-ordered levels of line pieces, adds length times overlap for wall-class
' pieces and subtracts a second set. Finally it divides by the line length less the pole-covered
' length. Every line piece is passed around as a flat 4-item group: graphic, two heights and
' element id.
Imports System.Data.SqlClient
Imports Autodesk.Revit.DB
Imports CadLib.CADCommon
Imports CadLib.ContourRoomNs
Imports CadLib.Draw
Imports CadLib.GraphicsBase
Imports CadLib.Layer
Imports CadLib.Rooms
Imports CadLib.Stair

Imports CptLib.CptDecorateForm.CptDecorateForm
Imports CadLib

Imports DevExpress.XtraEditors
Imports CptLib.CptDecorateForm

Imports DevExpress.XtraTreeList

Imports System.Windows.Forms
Imports System.Windows.Forms.AxHost
Imports TJGraphy
Imports TJGraphy.TJDecorateClassNs
Imports TJReportData

Imports ElevationLib


Imports CLCalculateQM
Imports System.Data.Common
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns 0 when there is nothing to measure: no crossing floors and no crossing girders, a
    ''' height band wiped out by the ultra clip, no plan line, or no length left after poles. Wall
    ''' ids that add to the sum are recorded in QM3DCheckIdClass.colBoard.
    ''' </summary>
    Private Function GetNQMBoardPly(ByVal nqmDecorate As Element, ByVal poleOrWall As Element,
                                      ByVal lineGraphy As GraphicsBlock, ByVal mbGirderCondition As Double, ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection,
                                      ByVal colCrossPole As Collection, ByVal isCalcEdgeOverlay As Boolean, ByVal isUltra As Boolean, ByVal ultraCondition As Double,
                                      ByVal wallOrPoleLineParam As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        ' Either a crossing floor or a crossing girder is enough to continue. Only when both
        ' collections are empty or Nothing does the function return 0.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return 0
        End If
        Dim nqmUpheight As Integer = 0
        Dim nqmDownheight As Integer = 0
        ' Fills nqmUpheight and nqmDownheight by reference with the element's absolute top and
        ' bottom. Every later overlap test is made against this band.
        Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, nqmDecorate, nqmUpheight, nqmDownheight)
        ' In ultra mode only the part above ultraCondition is counted. For example, with a band
        ' from 0 to 3000 and ultraCondition 2800, the bottom becomes 2800. With ultraCondition
        ' 3000 the band is empty and the function returns 0.
        If isUltra Then
            If nqmUpheight <= nqmDownheight + ultraCondition Then Return 0
            nqmDownheight = nqmDownheight + ultraCondition
        End If
        Dim nqmLineGraphy As GraphicsBlock = Nothing
        If lineGraphy Is Nothing = False Then
            nqmLineGraphy = lineGraphy
        Else
            nqmLineGraphy = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, nqmDecorate)
        End If
        If nqmLineGraphy Is Nothing Then Return 0
        ' Column, girder and cross-plate aliases are the board classes passed for selection. The
        ' wall alias alone goes in the second set, which the later checks rely on when they keep
        ' only wall-class pieces.
        Dim colSelectBoardProp As Collection = New Collection
        '转变地面顶面的柱被梁的设定值 在下面
        colSelectBoardProp.Add(G_DecorateBoardValueColumn, G_DecorateBoardValueColumn)
        colSelectBoardProp.Add(G_DecorateBoardValueGirder, G_DecorateBoardValueGirder)
        colSelectBoardProp.Add(G_DecorateBoardValueCrossPl, G_DecorateBoardValueCrossPl)
        Dim colOnlyGetMBProp As Collection = New Collection
        colOnlyGetMBProp.Add(G_DecorateBoardValueWall, G_DecorateBoardValueWall)
        Dim crossPoleLen As Double = 0
        ' crossPoleLen is accumulated by reference here and later taken off the divisor. The
        ' returned pole pieces are handed on to the level builder below.
        wallOrPoleLineParam = GetPoleOverLineGraphy(nqmDecorate, nqmLineGraphy, nqmUpheight, nqmDownheight, colCrossPole, crossPoleLen)

        Dim colMBLevelL As Collection = Nothing
        Dim listArea As Collection = Nothing
        ' colMBLevelL is read by the second pass after this call. If it is still Nothing there,
        ' the Nothing check on the ordered result skips that pass.
        Dim colLLGOverWallOrPole As Collection = GetLevelLineGraphyWithGirderAndBoard(nqmDecorate, poleOrWall, 1,
                                                                                      0, nqmLineGraphy, wallOrPoleLineParam, colCrossFloor, Nothing, isCalcEdgeOverlay, listArea, colMBLevelL)
        Dim orderedLLGOnWall As Collection = OrderLineGraphysByElevation(colLLGOverWallOrPole)
        Dim MBPly As Double = 0
        If orderedLLGOnWall Is Nothing = False Then
            ' Each level is flattened into repeating groups of graphic, upheight, downheight and
            ' element id. This is the layout GetOrderObjParamWithoutRepeat takes in, and the Step
            ' 4 loop reads the same layout back out.
            For Each collOneLevel As Collection In orderedLLGOnWall
                If collOneLevel.Count = 0 Then Continue For
                Dim colLGUpDownHeight As Collection = New Collection
                For Each vv In collOneLevel
                    Dim aa = CType(vv, LevelLineGraphy)
                    colLGUpDownHeight.Add(aa.lineGraphy)
                    colLGUpDownHeight.Add(aa.upheight)
                    colLGUpDownHeight.Add(aa.downheight)
                    colLGUpDownHeight.Add(aa.elem.Id.IntegerValue)
                Next
                Dim colLGParam As Collection = Nothing
                GetOrderObjParamWithoutRepeat(nqmLineGraphy, colSelectBoardProp, colOnlyGetMBProp, colLGUpDownHeight, colLGParam)
                If colLGParam Is Nothing OrElse colLGParam.Count <= 0 Then Continue For
                ' i points at the graphic, i+1 and i+2 at the two heights, and i+3 at the element
                ' id. A count that is not a multiple of 4 would make the Item reads go past the
                ' end.
                For i As Integer = 1 To colLGParam.Count Step 4
                    Dim mEle As String = ""
                    ' An id of 0 has no element to look up, so that piece is skipped before
                    ' GetElement is called.
                    If colLGParam.Item(i + 3) = 0 Then Continue For Else mEle = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(colLGParam.Item(i + 3))), m_doc, G_DecorateElementAlias)
                    Dim isCross As Integer = 0
                    ' isCross receives the height overlap between the decoration band and the
                    ' piece. Pieces that do not overlap are dropped.
                    Dim isCross1 As Boolean = BaseGraphy.IsCross(nqmUpheight, nqmDownheight, colLGParam.Item(i + 1), colLGParam.Item(i + 2), isCross)
                    If isCross1 = False Then Continue For
                    If mEle = G_DecorateBoardValueWall Then
                        ' Each wall piece adds its plan length times its overlap height. For
                        ' example, a 2000 long piece overlapping 200 adds 400000.
                        MBPly += CType(colLGParam.Item(i), GraphicsBlock).CalcLen * isCross
                        ' The id string is the key, so a wall met in several levels or pieces is
                        ' recorded only once.
                        If QM3DCheckIdClass.colBoard.Contains(colLGParam.Item(i + 3).ToString) = False Then QM3DCheckIdClass.colBoard.Add(colLGParam.Item(i + 3), colLGParam.Item(i + 3).ToString)
                    End If
                Next
            Next
        End If

        ' The second pass takes away wall pieces from colMBLevelL, using the same 4-item layout
        ' and the same overlap test as the first pass.
        Dim ll As Collection = OrderLineGraphysByElevation(colMBLevelL)
        If ll IsNot Nothing AndAlso ll.Count > 0 Then
            For Each collOneLevel As Collection In ll
                If collOneLevel.Count = 0 Then Continue For
                Dim colLGUpDownHeight As Collection = New Collection
                For Each vv In collOneLevel
                    Dim aa = CType(vv, LevelLineGraphy)
                    colLGUpDownHeight.Add(aa.lineGraphy)
                    colLGUpDownHeight.Add(aa.upheight)
                    colLGUpDownHeight.Add(aa.downheight)
                    colLGUpDownHeight.Add(aa.elem.Id.IntegerValue)
                Next
                Dim colLGParam As Collection = Nothing
                GetOrderObjParamWithoutRepeat(nqmLineGraphy, colSelectBoardProp, colOnlyGetMBProp, colLGUpDownHeight, colLGParam)
                If colLGParam Is Nothing OrElse colLGParam.Count <= 0 Then Continue For
                For i As Integer = 1 To colLGParam.Count Step 4
                    If colLGParam.Item(i + 3) = 0 Then Continue For
                    If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(colLGParam.Item(i + 3))), m_doc, G_DecorateElementAlias) = G_DecorateBoardValueWall Then
                        Dim isCross As Integer = 0
                        Dim isCross1 As Boolean = BaseGraphy.IsCross(nqmUpheight, nqmDownheight, colLGParam.Item(i + 1), colLGParam.Item(i + 2), isCross)
                        If isCross1 = False Then Continue For
                        ' When a piece's own height span is more than 1000, the multiplier becomes
                        ' the board thickness from the element's type instead of the overlap. For
                        ' example, a 3000 span with a type thickness of 20 subtracts length times
                        ' 20.
                        If Math.Abs(colLGParam.Item(i + 1) - colLGParam.Item(i + 2)) > 1000 Then
                            isCross = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(colLGParam.Item(i + 3))))
                        End If
                        MBPly -= CType(colLGParam.Item(i), GraphicsBlock).CalcLen * isCross
                    End If
                Next
            Next
        End If

        ' Pole-covered stretches are not counted in the average. For example, a 6000 line with
        ' 1000 under poles and a sum of 400000 gives 400000 / 5000 = 80. A zero or negative
        ' remaining length returns 0 rather than dividing.
        Dim nqmLineGraphyLen As Double = nqmLineGraphy.CalcLen - crossPoleLen
        If nqmLineGraphyLen > 0 Then
            Return MBPly / nqmLineGraphyLen
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Same steps and result as GetNQMBoardPly. The only difference is that the wall or pole
    ''' footprint is given as an area graphic and is passed straight to the level builder.
    ''' </summary>
    Private Function GetNQMBoardPly1(ByVal nqmDecorate As Element, ByVal poleOrWallAreaGraphy As GraphicsBlock,
                                     ByVal lineGraphy As GraphicsBlock, ByVal mbGirderCondition As Double, ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection,
                                      ByVal colCrossPole As Collection, ByVal isCalcEdgeOverlay As Boolean, ByVal isUltra As Boolean, ByVal ultraCondition As Double,
                                      ByVal wallOrPoleLineParam As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return 0
        End If
        Dim nqmUpheight As Integer = 0
        Dim nqmDownheight As Integer = 0
        Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, nqmDecorate, nqmUpheight, nqmDownheight)
        If isUltra Then
            If nqmUpheight <= nqmDownheight + ultraCondition Then Return 0
            nqmDownheight = nqmDownheight + ultraCondition
        End If
        Dim nqmLineGraphy As GraphicsBlock = Nothing
        If lineGraphy Is Nothing = False Then
            nqmLineGraphy = lineGraphy
        Else
            nqmLineGraphy = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, nqmDecorate)
        End If
        If nqmLineGraphy Is Nothing Then Return 0
        Dim colSelectBoardProp As Collection = New Collection
        '转变地面顶面的柱被梁的设定值 在下面
        colSelectBoardProp.Add(G_DecorateBoardValueColumn, G_DecorateBoardValueColumn)
        colSelectBoardProp.Add(G_DecorateBoardValueGirder, G_DecorateBoardValueGirder)
        colSelectBoardProp.Add(G_DecorateBoardValueCrossPl, G_DecorateBoardValueCrossPl)
        Dim colOnlyGetMBProp As Collection = New Collection
        colOnlyGetMBProp.Add(G_DecorateBoardValueWall, G_DecorateBoardValueWall)
        Dim crossPoleLen As Double = 0
        wallOrPoleLineParam = GetPoleOverLineGraphy(nqmDecorate, nqmLineGraphy, nqmUpheight, nqmDownheight, colCrossPole, crossPoleLen)

        Dim colMBLevelL As Collection = Nothing
        Dim listArea As Collection = Nothing
        Dim colLLGOverWallOrPole As Collection = GetLevelLineGraphyWithGirderAndBoard(nqmDecorate, poleOrWallAreaGraphy, 1,
                                                                                      0, nqmLineGraphy, wallOrPoleLineParam, colCrossFloor, Nothing, isCalcEdgeOverlay, listArea, colMBLevelL)
        Dim orderedLLGOnWall As Collection = OrderLineGraphysByElevation(colLLGOverWallOrPole)
        Dim MBPly As Double = 0
        If orderedLLGOnWall Is Nothing = False Then
            For Each collOneLevel As Collection In orderedLLGOnWall
                If collOneLevel.Count = 0 Then Continue For
                Dim colLGUpDownHeight As Collection = New Collection
                For Each vv In collOneLevel
                    Dim aa = CType(vv, LevelLineGraphy)
                    colLGUpDownHeight.Add(aa.lineGraphy)
                    colLGUpDownHeight.Add(aa.upheight)
                    colLGUpDownHeight.Add(aa.downheight)
                    colLGUpDownHeight.Add(aa.elem.Id.IntegerValue)
                Next
                Dim colLGParam As Collection = Nothing
                GetOrderObjParamWithoutRepeat(nqmLineGraphy, colSelectBoardProp, colOnlyGetMBProp, colLGUpDownHeight, colLGParam)
                If colLGParam Is Nothing OrElse colLGParam.Count <= 0 Then Continue For
                For i As Integer = 1 To colLGParam.Count Step 4
                    Dim mEle As String = ""
                    If colLGParam.Item(i + 3) = 0 Then Continue For Else mEle = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(colLGParam.Item(i + 3))), m_doc, G_DecorateElementAlias)
                    Dim isCross As Integer = 0
                    Dim isCross1 As Boolean = BaseGraphy.IsCross(nqmUpheight, nqmDownheight, colLGParam.Item(i + 1), colLGParam.Item(i + 2), isCross)
                    If isCross1 = False Then Continue For
                    If mEle = G_DecorateBoardValueWall Then
                        MBPly += CType(colLGParam.Item(i), GraphicsBlock).CalcLen * isCross
                        If QM3DCheckIdClass.colBoard.Contains(colLGParam.Item(i + 3).ToString) = False Then QM3DCheckIdClass.colBoard.Add(colLGParam.Item(i + 3), colLGParam.Item(i + 3).ToString)
                    End If
                Next
            Next
        End If

        Dim ll As Collection = OrderLineGraphysByElevation(colMBLevelL)
        If ll IsNot Nothing AndAlso ll.Count > 0 Then
            For Each collOneLevel As Collection In ll
                If collOneLevel.Count = 0 Then Continue For
                Dim colLGUpDownHeight As Collection = New Collection
                For Each vv In collOneLevel
                    Dim aa = CType(vv, LevelLineGraphy)
                    colLGUpDownHeight.Add(aa.lineGraphy)
                    colLGUpDownHeight.Add(aa.upheight)
                    colLGUpDownHeight.Add(aa.downheight)
                    colLGUpDownHeight.Add(aa.elem.Id.IntegerValue)
                Next
                Dim colLGParam As Collection = Nothing
                GetOrderObjParamWithoutRepeat(nqmLineGraphy, colSelectBoardProp, colOnlyGetMBProp, colLGUpDownHeight, colLGParam)
                If colLGParam Is Nothing OrElse colLGParam.Count <= 0 Then Continue For
                For i As Integer = 1 To colLGParam.Count Step 4
                    If colLGParam.Item(i + 3) = 0 Then Continue For
                    If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(colLGParam.Item(i + 3))), m_doc, G_DecorateElementAlias) = G_DecorateBoardValueWall Then
                        Dim isCross As Integer = 0
                        Dim isCross1 As Boolean = BaseGraphy.IsCross(nqmUpheight, nqmDownheight, colLGParam.Item(i + 1), colLGParam.Item(i + 2), isCross)
                        If isCross1 = False Then Continue For
                        If Math.Abs(colLGParam.Item(i + 1) - colLGParam.Item(i + 2)) > 1000 Then
                            isCross = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(colLGParam.Item(i + 3))))
                        End If
                        MBPly -= CType(colLGParam.Item(i), GraphicsBlock).CalcLen * isCross
                    End If
                Next
            Next
        End If

        Dim nqmLineGraphyLen As Double = nqmLineGraphy.CalcLen - crossPoleLen
        If nqmLineGraphyLen > 0 Then
            Return MBPly / nqmLineGraphyLen
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns the pieces of the decoration line that lie under qualifying poles, as 4-item groups
    ''' in the same layout as the level pieces. poleLen is added to, not reset, so the caller must
    ''' start it at 0.
    ''' </summary>
    Private Function GetPoleOverLineGraphy(ByVal nqmDecorate As Element, ByVal nqmLineGraphy As GraphicsBlock, ByVal nqmUpheight As Double, nqmDownheight As Double, ByVal colCrossPole As Collection, ByRef poleLen As Double) As Collection
        ' With no crossing poles this returns Nothing and poleLen is left as it is, so the
        ' caller's divisor stays the full line length.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Return Nothing
        Dim colOverLineGraphy As New Collection
        ' Half of this band height is the minimum overlap a pole needs. For example, with a 3000
        ' band a pole overlapping 1200 is skipped, while one overlapping 1600 counts.
        Dim wallHeight As Double = nqmUpheight - nqmDownheight
        Dim poleDownHeight As Double = 0
        Dim poleUpHeight As Double = 0
        Dim poleAreaGraphy As GraphicsBlock = Nothing
        Dim overlayObj() As GraphicsBlock = Nothing
        For Each elem As Element In colCrossPole
            ' Unlike the wall height call, this one fills the pole's bottom before its top, and
            ' that order carries into the IsCross call and into the stored group.
            Call ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elem, poleDownHeight, poleUpHeight)
            Dim cross As Double = 0
            Dim isCross As Boolean = BaseGraphy.IsCross(nqmUpheight, nqmDownheight, poleDownHeight, poleUpHeight, cross)
            ' A pole only counts when its height overlap with the decoration is at least half the
            ' decoration band height. Shorter poles leave the line length untouched.
            If isCross = False OrElse cross < wallHeight / 2 Then Continue For
            ' The pole's plan footprint is fetched by reference. Poles without one are skipped.
            Call ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elem, poleAreaGraphy)
            If poleAreaGraphy Is Nothing Then Continue For
            ' overlayObj receives the parts of the decoration line that fall inside the pole
            ' footprint. There can be several parts if the line enters and leaves the footprint
            ' more than once.
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.CadObj, nqmLineGraphy, poleAreaGraphy, overlayObj)
            If overlayObj Is Nothing Then Continue For
            For Each gr As GraphicsBlock In overlayObj
                ' Every overlapping part adds its length to poleLen and is stored with the pole's
                ' heights and id, so one pole can give several groups.
                poleLen += gr.CalcLen
                colOverLineGraphy.Add(gr)
                colOverLineGraphy.Add(poleDownHeight)
                colOverLineGraphy.Add(poleUpHeight)
                colOverLineGraphy.Add(elem.Id.IntegerValue)
            Next
        Next
        Return colOverLineGraphy
    End Function

    ''' <summary>
    ''' Moves every string containing RectAreaParamAlisaValue to the front. Because each one is
    ''' inserted at index 0, those strings end up in reverse order while the rest keep theirs. For
    ''' example, a, R1, b, R2 becomes R2, R1, a, b.
    ''' </summary>
    Private Sub OrderWQMCountItem(ByRef colItem As Collection)
        If colItem Is Nothing OrElse colItem.Count = 0 Then Return
        Dim arr As New ArrayList
        ' Every item is cast to String as it is read, so a non-string item raises an exception
        ' here.
        For Each str As String In colItem
            If str.Contains(RectAreaParamAlisaValue) Then '找到长方形的标注线
                arr.Insert(0, str)
            Else
                arr.Add(str)
            End If
        Next
        If arr.Count <= 0 Then Return
        ' colItem is passed by reference and replaced with a new unkeyed Collection, so any keys
        ' on the old collection are lost.
        colItem = New Collection
        For Each str As String In arr
            colItem.Add(str)
        Next
    End Sub

End Class
