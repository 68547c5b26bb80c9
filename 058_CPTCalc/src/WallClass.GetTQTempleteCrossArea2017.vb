' Accumulates how much of one wall side meets crossing walls, either as a length or as an area,
' for the class's measurement of that wall. Both GetTQTempleteCrossArea2017 overloads first cut
' the side outline into the parts not overlapped by any pole graphic. They then test each part
' against every wall in colCrossTWall whose elevation range crosses this wall's, per
' BaseGraphy.IsCross. Each overlap piece between a side part and a cross wall's outline adds its
' length to len when the crossing height is within 10 of this wall's height, and otherwise adds
' length times crossing height to area. Cross wall ids are gathered in col3DCheckId, and the
' second overload can first raise the wall's bottom by ultraCondition.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports CptLib
Imports Autodesk.Revit.DB.Architecture
Imports CadLib.ComFuns
Imports ComponentProper
Imports Autodesk.Revit.UI.Selection
Imports System.Linq 
Imports System.Math
Imports System.Windows
Imports System.Windows.Controls
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports CadLib
Imports CadLib.XmlHelper
Imports CadLib.Guider
Imports Graphics2DLib
Imports CptLib.dllFileOpr
Imports Autodesk.Revit
Imports AxInterop.EWDRAWLib
Imports System.Windows.Forms

Partial Public Class WallClass : Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Adds to len and area rather than resetting them, so a caller can sum several sides into the
    ''' same totals. poleObjs may be Nothing, in which case the whole sideObj is tested.
    ''' col3DCheckId must already exist, because Contains and Add are called on it with no Nothing
    ''' check. Cross wall ids are recorded only in the shared counting step near the end, not in the
    ''' branches that count pieces themselves and then use Continue For.
    ''' </summary>
    Private Sub GetTQTempleteCrossArea2017(curWall As Element, poleObjs() As GraphicsBlock, colCrossTWall As Collection, sideObj As GraphicsBlock, ByRef len As Double, ByRef area As Double, ByRef col3DCheckId As Collection)
        ' With no cross walls there is nothing to measure, so len, area and col3DCheckId are left
        ' exactly as passed in.
        If colCrossTWall IsNot Nothing AndAlso colCrossTWall.Count <> 0 Then
            Dim dTop As Double = 0
            Dim dBottom As Double = 0
            ' Absolute top and bottom elevations of this wall, filled through the ByRef arguments;
            ' this range is what each cross wall's own range is tested against in IsCross.
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, curWall, dTop, dBottom)
            Dim midObj As GraphicsBlock = BaseGraphy.GetWallMidlineObj(curWall)
            Dim ptBeg As New PointDouble
            Dim ptEnd As New PointDouble
            ' The midline's two endpoints are used three ways below: to exclude cross walls
            ' sharing an endpoint, in the IsVisible tests and in the IsOnObjPath tests against the
            ' cross wall's outline.
            midObj.GetBegEndPoint(ptBeg, ptEnd)
            Dim wallObj As GraphicsBlock = BaseGraphy.GetWallGraphy(curWall)
            ' wallHeight is the reference for choosing between len and area: a crossing whose
            ' height differs from it by less than 10 is counted as length only.
            Dim wallHeight As Double = GetWallHeight(PubModule.m_doc, curWall)
            Dim sideParts() As GraphicsBlock = Nothing
            ' Without poles the side is tested whole, as a one-element array, so the loops below
            ' need no separate case.
            If poleObjs Is Nothing Then
                ReDim sideParts(0)
                sideParts(0) = sideObj
            Else
                ' Every overlap piece of the side with each pole is collected into overPoles; for
                ' example, two poles yielding 1 and 2 pieces leave overPoles with 3 entries.
                Dim overPoles() As GraphicsBlock = Nothing
                Dim tmpObjs() As GraphicsBlock = Nothing
                For Each pole As GraphicsBlock In poleObjs
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideObj, pole, tmpObjs)
                    If tmpObjs IsNot Nothing Then
                        For Each poleOver As GraphicsBlock In tmpObjs
                            ' The first piece creates a one-slot array and each later piece
                            ' extends it by one with ReDim Preserve, so index Length - 1 always
                            ' receives the new piece.
                            If overPoles Is Nothing Then
                                ReDim overPoles(0)
                            Else
                                ReDim Preserve overPoles(overPoles.Length)
                            End If
                            overPoles(overPoles.Length - 1) = poleOver
                        Next
                    End If
                Next
                ' GetNotOverPart fills sideParts with the portions of sideObj outside the
                ' collected pole pieces; overPoles is still Nothing here when no pole overlapped
                ' the side.
                BaseGraphy.GetNotOverPart(sideObj, overPoles, sideParts)
                ' If no part comes back, the whole side is used, the same as when there are no
                ' poles.
                If sideParts Is Nothing Then
                    ReDim sideParts(0)
                    sideParts(0) = sideObj
                End If
            End If
            ' Each side part is tested against every cross wall, so a cross wall meeting two parts
            ' contributes once for each part.
            For Each sidePart As GraphicsBlock In sideParts
                For Each crossWall As Element In colCrossTWall
                    Dim dCrossTop As Double = 0
                    Dim dCrossBottom As Double = 0
                    ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, crossWall, dCrossTop, dCrossBottom)
                    Dim crossHeight As Double = 0
                    ' IsCross takes both elevation ranges and, when it returns True, fills
                    ' crossHeight. crossHeight is the multiplier for area and the value compared
                    ' with wallHeight. A cross wall failing this test contributes nothing.
                    If BaseGraphy.IsCross(dTop, dBottom, dCrossTop, dCrossBottom, crossHeight) Then
                        Dim crossMid As GraphicsBlock = BaseGraphy.GetWallMidlineObj(crossWall)
                        If crossMid IsNot Nothing Then
                            Dim crossBeg As New PointDouble
                            Dim crossEnd As New PointDouble
                            crossMid.GetBegEndPoint(crossBeg, crossEnd)
                            Dim crossObj As GraphicsBlock = BaseGraphy.GetWallGraphy(crossWall)
                            ' A cross wall is skipped when it has no outline, or when IsSamePoint
                            ' matches either end of its midline with either end of this wall's
                            ' midline.
                            If crossObj IsNot Nothing AndAlso Not IsSamePoint(ptBeg, crossBeg) AndAlso Not IsSamePoint(ptBeg, crossEnd) AndAlso Not IsSamePoint(ptEnd, crossBeg) AndAlso Not IsSamePoint(ptEnd, crossEnd) Then
                                ' overObjs stays Nothing unless a branch fills it; the shared
                                ' counting block after the branches sees only those branches that
                                ' fill it without ending in Continue For.
                                Dim overObjs() As GraphicsBlock = Nothing
                                ' Non-parallel case, per IsParallelObj. The branches depend on
                                ' whether an end of this wall's midline passes IsVisible for the
                                ' cross outline, and whether it lies on that outline's path.
                                If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(sidePart, crossMid) Then
                                    If GraphicsMathLib.LayerObjectClass.IsVisible(crossObj, ptBeg) OrElse GraphicsMathLib.LayerObjectClass.IsVisible(crossObj, ptEnd) Then
                                        ' Neither end of this wall's midline is on the cross
                                        ' outline's path, so the full overlap of the side part
                                        ' with the cross outline is taken and counted by the
                                        ' shared block.
                                        If Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, ptBeg) AndAlso Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, ptEnd) Then
                                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                        ElseIf GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, ptBeg) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, ptEnd) Then
                                            ' An end lies on the cross outline's path. When
                                            ' IsLineOverAreaGraphy holds for this wall's midline
                                            ' and the cross outline, IsBigger decides the
                                            ' handling; if it returns True, the full overlap goes
                                            ' to the shared block.
                                            If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(midObj, crossObj) Then
                                                If IsBigger(curWall, crossWall, False) Then
                                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                                Else
                                                    ' When IsBigger is False, only overlap pieces not on
                                                    ' the cross outline's path are counted, and they are
                                                    ' counted here, each by its own length or by length
                                                    ' times crossHeight.
                                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                                    If overObjs IsNot Nothing Then
                                                        For Each overObj As GraphicsBlock In overObjs
                                                            If Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, overObj) Then
                                                                ' With wallHeight 3000 and crossHeight 2995 the
                                                                ' difference is 5, under 10, so a 400-long piece
                                                                ' adds 400 to len. With crossHeight 1200 the same
                                                                ' piece adds 400 × 1200 = 480000 to area instead.
                                                                If Abs(crossHeight - wallHeight) < 10 Then
                                                                    len += overObj.CalcLen()
                                                                Else
                                                                    area += overObj.CalcLen() * crossHeight
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                    ' Continue For moves on to the next cross wall,
                                                    ' which skips the shared block so these pieces are
                                                    ' not counted a second time. On this path the cross
                                                    ' wall's id does not reach col3DCheckId.
                                                    Continue For
                                                End If
                                            Else
                                                ' IsLineOverAreaGraphy is False here, so the full
                                                ' overlap is left for the shared block.
                                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                            End If
                                        Else
                                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                            If overObjs IsNot Nothing Then
                                                For Each overObj As GraphicsBlock In overObjs
                                                    If Not GraphicsMathLib.OverlayClass.IsOverGraphy1(wallObj, crossObj) OrElse Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, overObj) Then
                                                        If Abs(crossHeight - wallHeight) < 10 Then
                                                            len += overObj.CalcLen()
                                                        Else
                                                            area += overObj.CalcLen() * crossHeight
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            Continue For
                                        End If
                                    Else
                                        ' Neither end passes IsVisible. The same on-path,
                                        ' IsLineOverAreaGraphy and IsBigger rules as in the
                                        ' visible case decide how the overlap is counted.
                                        If GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, ptBeg) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, ptEnd) Then
                                            If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(midObj, crossObj) Then
                                                If IsBigger(curWall, crossWall, False) Then
                                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                                Else
                                                    ' IsBigger is False, so only overlap pieces off the
                                                    ' cross outline's path are counted, here, and the
                                                    ' shared block is skipped.
                                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                                    If overObjs IsNot Nothing Then
                                                        For Each overObj As GraphicsBlock In overObjs
                                                            If Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, overObj) Then
                                                                If Abs(crossHeight - wallHeight) < 10 Then
                                                                    len += overObj.CalcLen()
                                                                Else
                                                                    area += overObj.CalcLen() * crossHeight
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                    Continue For
                                                End If
                                            Else
                                                ' The midline does not pass IsLineOverAreaGraphy, so
                                                ' the full overlap goes to the shared block.
                                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                            End If
                                        Else
                                            ' Neither end is on the cross outline's path, so
                                            ' pieces are counted here. A piece is excluded only
                                            ' when the two wall outlines pass IsOverGraphy1 and
                                            ' the piece also lies on the cross outline's path.
                                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                            If overObjs IsNot Nothing Then
                                                For Each overObj As GraphicsBlock In overObjs
                                                    If Not GraphicsMathLib.OverlayClass.IsOverGraphy1(wallObj, crossObj) OrElse Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, overObj) Then
                                                        If Abs(crossHeight - wallHeight) < 10 Then
                                                            len += overObj.CalcLen()
                                                        Else
                                                            area += overObj.CalcLen() * crossHeight
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            ' Skips the shared block because the pieces, if any,
                                            ' were already counted above.
                                            Continue For
                                        End If
                                    End If
                                Else
                                    ' Parallel case: when the two wall outlines pass
                                    ' IsOverGraphy1, the overlap pieces are counted in this loop
                                    ' rather than by the shared block.
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(wallObj, crossObj) Then
                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                        If overObjs IsNot Nothing Then
                                            For Each overObj As GraphicsBlock In overObjs
                                                ' A piece lying on the cross outline's path counts
                                                ' only when crossWall's Id is lower than curEle's
                                                ' Id; pieces off the path always count.
                                                If GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, overObj) Then
                                                    If crossWall.Id < curEle.Id Then
                                                        If Abs(crossHeight - wallHeight) < 10 Then
                                                            len += overObj.CalcLen()
                                                        Else
                                                            area += overObj.CalcLen() * crossHeight
                                                        End If
                                                    End If
                                                ElseIf Abs(crossHeight - wallHeight) < 10 Then
                                                    len += overObj.CalcLen()
                                                Else
                                                    area += overObj.CalcLen() * crossHeight
                                                End If
                                            Next
                                            ' Continue For is reached only when overlap pieces
                                            ' exist; with none, control falls through and the
                                            ' shared block finds overObjs Nothing.
                                            Continue For
                                        End If
                                    Else
                                        ' Parallel outlines that fail IsOverGraphy1 leave the full
                                        ' overlap to the shared block.
                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                    End If
                                End If
                                ' Shared counting for branches that only filled overObjs. All
                                ' pieces go to len or all go to area, by the same 10 tolerance,
                                ' and then the cross wall's id is recorded once.
                                If overObjs IsNot Nothing Then
                                    If Abs(crossHeight - wallHeight) < 10 Then
                                        For Each overObj As GraphicsBlock In overObjs
                                            len += overObj.CalcLen()
                                        Next
                                        ' Collection.Add throws on a duplicate key, so the key is
                                        ' checked first. The integer id is stored as the item,
                                        ' with its string form as the key.
                                        If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString()) Then
                                            col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString())
                                        End If
                                    Else
                                        For Each overObj As GraphicsBlock In overObjs
                                            area += overObj.CalcLen() * crossHeight
                                        Next
                                        If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString()) Then
                                            col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString())
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Performs the same measurement as the other overload. isUltra and ultraCondition raise this
    ''' wall's bottom before the crossing test. Cross wall ids are also recorded in every branch
    ''' that counts pieces itself, not only in the shared block.
    ''' </summary>
    Private Sub GetTQTempleteCrossArea2017(curWall As Element, poleObjs() As GraphicsBlock, colCrossTWall As Collection, sideObj As GraphicsBlock, isUltra As Boolean, ultraCondition As Double, ByRef len As Double, ByRef area As Double, ByRef col3DCheckId As Collection)
        If colCrossTWall IsNot Nothing AndAlso colCrossTWall.Count <> 0 Then
            Dim dTop As Double = 0
            Dim dBottom As Double = 0
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, curWall, dTop, dBottom)
            ' With isUltra, only the part of the wall above dBottom + ultraCondition is used. For
            ' example, dBottom 0, dTop 5000 and ultraCondition 3600 leave the range 3600 to 5000.
            If isUltra Then
                ' With an ultraCondition of 5000 or more in that example, dTop <= dBottom +
                ' ultraCondition holds. The method then returns with len, area and col3DCheckId
                ' untouched.
                If dTop <= dBottom + ultraCondition Then
                    Exit Sub
                End If
                ' Only dBottom changes; wallHeight below still comes from GetWallHeight, so the 10
                ' tolerance compares crossHeight with the unraised wall height.
                dBottom += ultraCondition
            End If
            Dim midObj As GraphicsBlock = BaseGraphy.GetWallMidlineObj(curWall)
            Dim ptBeg As New PointDouble
            Dim ptEnd As New PointDouble
            midObj.GetBegEndPoint(ptBeg, ptEnd)
            Dim wallObj As GraphicsBlock = BaseGraphy.GetWallGraphy(curWall)
            Dim wallHeight As Double = GetWallHeight(PubModule.m_doc, curWall)
            Dim sideParts() As GraphicsBlock = Nothing
            ' Pole subtraction is the same as in the other overload; the raised bottom plays no
            ' part in it.
            If poleObjs Is Nothing Then
                ReDim sideParts(0)
                sideParts(0) = sideObj
            Else
                Dim overPoles() As GraphicsBlock = Nothing
                Dim tmpObjs() As GraphicsBlock = Nothing
                For Each pole As GraphicsBlock In poleObjs
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sideObj, pole, tmpObjs)
                    If tmpObjs IsNot Nothing Then
                        For Each poleOver As GraphicsBlock In tmpObjs
                            If overPoles Is Nothing Then
                                ReDim overPoles(0)
                            Else
                                ReDim Preserve overPoles(overPoles.Length)
                            End If
                            overPoles(overPoles.Length - 1) = poleOver
                        Next
                    End If
                Next
                BaseGraphy.GetNotOverPart(sideObj, overPoles, sideParts)
                If sideParts Is Nothing Then
                    ReDim sideParts(0)
                    sideParts(0) = sideObj
                End If
            End If
            For Each sidePart As GraphicsBlock In sideParts
                For Each crossWall As Element In colCrossTWall
                    Dim dCrossTop As Double = 0
                    Dim dCrossBottom As Double = 0
                    ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, crossWall, dCrossTop, dCrossBottom)
                    Dim crossHeight As Double = 0
                    ' IsCross is given the raised dBottom when isUltra is set. That is the only
                    ' place the ultraCondition offset reaches the geometry tests and crossHeight.
                    If BaseGraphy.IsCross(dTop, dBottom, dCrossTop, dCrossBottom, crossHeight) Then
                        Dim crossMid As GraphicsBlock = BaseGraphy.GetWallMidlineObj(crossWall)
                        If crossMid IsNot Nothing Then
                            Dim crossBeg As New PointDouble
                            Dim crossEnd As New PointDouble
                            crossMid.GetBegEndPoint(crossBeg, crossEnd)
                            Dim crossObj As GraphicsBlock = BaseGraphy.GetWallGraphy(crossWall)
                            ' The same exclusions apply as in the other overload: no outline, or
                            ' an endpoint shared with this wall's midline.
                            If crossObj IsNot Nothing AndAlso Not IsSamePoint(ptBeg, crossBeg) AndAlso Not IsSamePoint(ptBeg, crossEnd) AndAlso Not IsSamePoint(ptEnd, crossBeg) AndAlso Not IsSamePoint(ptEnd, crossEnd) Then
                                Dim overObjs() As GraphicsBlock = Nothing
                                ' The non-parallel branching matches the other overload:
                                ' IsVisible, then on-path, then IsLineOverAreaGraphy, then
                                ' IsBigger.
                                If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(sidePart, crossMid) Then
                                    If GraphicsMathLib.LayerObjectClass.IsVisible(crossObj, ptBeg) OrElse GraphicsMathLib.LayerObjectClass.IsVisible(crossObj, ptEnd) Then
                                        If Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, ptBeg) AndAlso Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, ptEnd) Then
                                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                        ElseIf GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, ptBeg) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, ptEnd) Then
                                            If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(midObj, crossObj) Then
                                                If IsBigger(curWall, crossWall, False) Then
                                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                                Else
                                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                                    If overObjs IsNot Nothing Then
                                                        For Each overObj As GraphicsBlock In overObjs
                                                            If Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, overObj) Then
                                                                If Abs(crossHeight - wallHeight) < 10 Then
                                                                    len += overObj.CalcLen()
                                                                Else
                                                                    area += overObj.CalcLen() * crossHeight
                                                                End If
                                                                ' The id is recorded as each counted piece is added.
                                                                ' Cross walls handled on the Continue For paths
                                                                ' therefore still appear in col3DCheckId, unlike in
                                                                ' the other overload.
                                                                If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString()) Then
                                                                    col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString())
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                    ' Moves to the next cross wall so the shared block
                                                    ' does not count these pieces again.
                                                    Continue For
                                                End If
                                            Else
                                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                            End If
                                        Else
                                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                            If overObjs IsNot Nothing Then
                                                For Each overObj As GraphicsBlock In overObjs
                                                    ' A piece is excluded only when the outlines pass
                                                    ' IsOverGraphy1 and the piece lies on the cross
                                                    ' outline's path; otherwise it counts and its wall
                                                    ' id is recorded.
                                                    If Not GraphicsMathLib.OverlayClass.IsOverGraphy1(wallObj, crossObj) OrElse Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, overObj) Then
                                                        If Abs(crossHeight - wallHeight) < 10 Then
                                                            len += overObj.CalcLen()
                                                        Else
                                                            area += overObj.CalcLen() * crossHeight
                                                        End If
                                                        If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString()) Then
                                                            col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString())
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            Continue For
                                        End If
                                    Else
                                        ' Neither end passes IsVisible, so the on-path tests
                                        ' decide the handling, as in the visible branch.
                                        If GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, ptBeg) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, ptEnd) Then
                                            If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(midObj, crossObj) Then
                                                If IsBigger(curWall, crossWall, False) Then
                                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                                Else
                                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                                    If overObjs IsNot Nothing Then
                                                        For Each overObj As GraphicsBlock In overObjs
                                                            ' Only pieces off the cross outline's path are
                                                            ' counted here when IsBigger is False.
                                                            If Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, overObj) Then
                                                                If Abs(crossHeight - wallHeight) < 10 Then
                                                                    len += overObj.CalcLen()
                                                                Else
                                                                    area += overObj.CalcLen() * crossHeight
                                                                End If
                                                                If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString()) Then
                                                                    col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString())
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                    Continue For
                                                End If
                                            Else
                                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                            End If
                                        Else
                                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                            If overObjs IsNot Nothing Then
                                                For Each overObj As GraphicsBlock In overObjs
                                                    ' The same exclusion rule as in the visible branch
                                                    ' applies, with the id recorded for each counted
                                                    ' piece.
                                                    If Not GraphicsMathLib.OverlayClass.IsOverGraphy1(wallObj, crossObj) OrElse Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, overObj) Then
                                                        If Abs(crossHeight - wallHeight) < 10 Then
                                                            len += overObj.CalcLen()
                                                        Else
                                                            area += overObj.CalcLen() * crossHeight
                                                        End If
                                                        If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString()) Then
                                                            col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString())
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            Continue For
                                        End If
                                    End If
                                Else
                                    ' Parallel outlines passing IsOverGraphy1 are counted in this
                                    ' loop, piece by piece, rather than by the shared block.
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(wallObj, crossObj) Then
                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                        If overObjs IsNot Nothing Then
                                            For Each overObj As GraphicsBlock In overObjs
                                                If GraphicsMathLib.OverlayClass.IsOnObjPath(crossObj, overObj) Then
                                                    ' An on-path piece counts, and records the id, only
                                                    ' when crossWall's Id is lower than curEle's Id. An
                                                    ' on-path piece failing this test adds nothing.
                                                    If crossWall.Id < curEle.Id Then
                                                        If Abs(crossHeight - wallHeight) < 10 Then
                                                            len += overObj.CalcLen()
                                                        Else
                                                            area += overObj.CalcLen() * crossHeight
                                                        End If
                                                        If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString()) Then
                                                            col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString())
                                                        End If
                                                    End If
                                                Else
                                                    ' Pieces off the cross outline's path always count,
                                                    ' with the usual choice between len and area.
                                                    If Abs(crossHeight - wallHeight) < 10 Then
                                                        len += overObj.CalcLen()
                                                    Else
                                                        area += overObj.CalcLen() * crossHeight
                                                    End If
                                                    If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString()) Then
                                                        col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString())
                                                    End If
                                                End If
                                            Next
                                            ' Reached only when pieces exist; otherwise the shared
                                            ' block below sees overObjs as Nothing and adds
                                            ' nothing.
                                            Continue For
                                        End If
                                    Else
                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, sidePart, crossObj, overObjs)
                                    End If
                                End If
                                ' Shared counting for branches that only filled overObjs,
                                ' identical to the other overload: all pieces go to len or all go
                                ' to area, and the id is recorded once.
                                If overObjs IsNot Nothing Then
                                    If Abs(crossHeight - wallHeight) < 10 Then
                                        For Each overObj As GraphicsBlock In overObjs
                                            len += overObj.CalcLen()
                                        Next
                                        ' The id is checked before Add because a duplicate key in
                                        ' the Collection would throw.
                                        If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString()) Then
                                            col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString())
                                        End If
                                    Else
                                        For Each overObj As GraphicsBlock In overObjs
                                            area += overObj.CalcLen() * crossHeight
                                        Next
                                        If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString()) Then
                                            col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString())
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        End If
    End Sub

End Class
