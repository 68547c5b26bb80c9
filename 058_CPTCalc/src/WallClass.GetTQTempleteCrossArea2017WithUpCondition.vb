' Measures how much of a wall's side meets other walls, adding full-height contact to a length and
' partial-height contact to an area. The wall's height band is first capped from above and, in
' ultra mode, raised from below. When poles are given, the side outline is reduced to the
' stretches that poles do not cover. Each remaining side piece is then tested against every
' crossing wall. The shared height from IsCross picks length or area, and the plan-view overlap
' segments, filtered by how the walls meet, supply the lengths. Each contributing wall's id is
' recorded once in col3DCheckId.
Option Strict Off
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection

Imports System.Collections.ObjectModel

Imports CPTCalc.PubModule

Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI
Imports NPOI.HPSF
Imports NPOI.POIFS.FileSystem

Imports GraphicsMathLib.PubModule
Imports CadLib.BaseModule
Imports CadLib


Imports CPTCalc.PointClass

Imports Autodesk.Revit.DB.Structure
Imports NPOI.XSSF.UserModel
Imports System.Runtime.CompilerServices
Imports GraphicsMathLib


Imports System

Partial Public Class WallClass
    Inherits CPTCalc.BaoWenDecorateBase

    ''' <summary>
    ''' Adds to len, area and col3DCheckId without resetting them, so callers can sum several sides
    ''' or walls. All three are left untouched when colCrossTWall is Nothing or empty.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub GetTQTempleteCrossArea2017(ByVal curWall As Element,
                                            ByVal poleObjs As GraphicsBlock(), ByVal colCrossTWall As Collection,
                                            ByVal sideObj As GraphicsBlock,
                                            ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByVal upCondition As Double,
                                            ByRef len As Double, ByRef area As Double,
                                            ByRef col3DCheckId As Collection)
        If colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0 Then Exit Sub

        Dim curUpHeight As Double = 0
        Dim curDownHeight As Double = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curWall, curUpHeight, curDownHeight)
        ' Caps the top of the band at upCondition above zcDownHeight. For example, zcDownHeight 0,
        ' upCondition 3600 and a wall top of 4000 give a top of 3600, while a top of 3000 stays as
        ' it is.
        If curUpHeight - zcDownHeight > upCondition Then
            curUpHeight = zcDownHeight + upCondition
        End If
        ' In ultra mode only the part more than ultraCondition above the wall base is measured.
        ' For example, base 0, top 3600 and ultraCondition 3300 leave the band 3300 to 3600. A top
        ' of 3300 or less skips the wall entirely.
        If isUltra Then
            If curUpHeight <= curDownHeight + ultraCondition Then
                Exit Sub
            Else
                curDownHeight = curDownHeight + ultraCondition
            End If
        End If

        ' The midline endpoints are used below to reject walls joined end to end and to test how
        ' this wall runs into a crossing wall's outline.
        Dim curWallMidlineObj As GraphicsBlock = GetWallMidlineObj(curWall)
        Dim curMidLineP1 As New PointDouble
        Dim curMidLineP2 As New PointDouble
        curWallMidlineObj.GetBegEndPoint(curMidLineP1, curMidLineP2)

        Dim curWallObj As GraphicsBlock = GetWallGraphy(curWall)
        ' The full wall height is the reference for telling full-height contact, which goes to
        ' len, from partial contact, which goes to area.
        Dim curWallHeight As Double = GetWallHeight(m_doc, curWall)

        Dim sideObjs() As GraphicsBlock = Nothing
        ' Without poles, the whole side outline is examined as one piece.
        If poleObjs Is Nothing Then
            ReDim sideObjs(0)
            sideObjs(0) = sideObj
        Else
            Dim overObj1s() As GraphicsBlock = Nothing
            Dim overObjs() As GraphicsBlock = Nothing
            ' Gathers every segment where the side outline overlaps any pole outline, growing the
            ' array by one slot per segment.
            For Each curOverObj As GraphicsBlock In poleObjs
                OverlayClass.GetOverObj1Graphy(CadObj, sideObj, curOverObj, overObjs)
                If overObjs IsNot Nothing Then
                    For Each curG As GraphicsBlock In overObjs
                        If overObj1s Is Nothing Then
                            ReDim overObj1s(0)
                        Else
                            ReDim Preserve overObj1s(overObj1s.Length)
                        End If
                        overObj1s(overObj1s.Length - 1) = curG
                    Next
                End If
            Next
            ' GetNotOverPart leaves the side stretches not covered by the gathered pole segments.
            ' If it yields nothing, the whole side is used, so a side is never dropped here.
            GetNotOverPart(sideObj, overObj1s, sideObjs)
            If sideObjs Is Nothing Then
                ReDim sideObjs(0)
                sideObjs(0) = sideObj
            End If
        End If

        For Each curSideObj As GraphicsBlock In sideObjs
            ' Each side piece is tested against every crossing wall, so one crossing wall can
            ' contribute once per piece.
            For Each crossWall As Autodesk.Revit.DB.Element In colCrossTWall
                Dim crossUpHeight As Double = 0
                Dim crossDownHeight As Double = 0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, crossWall, crossUpHeight, crossDownHeight)

                Dim heightArea As Double = 0
                ' IsCross decides whether the two height bands meet and returns the shared height
                ' in heightArea, which later multiplies segment lengths for area.
                If IsCross(curUpHeight, curDownHeight, crossUpHeight, crossDownHeight, heightArea) Then
                    Dim borderTWall As GraphicsBlock = GetWallMidlineObj(crossWall)
                    If borderTWall Is Nothing Then Continue For
                    Dim crossMidLineP1 As New PointDouble
                    Dim crossMidLineP2 As New PointDouble
                    borderTWall.GetBegEndPoint(crossMidLineP1, crossMidLineP2)

                    Dim borderTWallObj As GraphicsBlock = GetWallGraphy(crossWall)
                    If borderTWallObj Is Nothing Then Continue For

                    ' Walls whose midlines share an endpoint meet end to end and are left out of
                    ' this count.
                    If IsSamePoint(curMidLineP1, crossMidLineP1) OrElse IsSamePoint(curMidLineP1, crossMidLineP2) OrElse
                        IsSamePoint(curMidLineP2, crossMidLineP1) OrElse IsSamePoint(curMidLineP2, crossMidLineP2) Then
                        Continue For
                    End If

                    Dim overObjs() As GraphicsBlock = Nothing

                    ' Parallel case. When IsOverGraphy1 holds for the two wall outlines, segments
                    ' lying on the crossing wall's path count only if the crossing wall's Id is
                    ' lower than curEle's Id, and all other segments always count. Otherwise the
                    ' overlap goes to the common tally at the end.
                    If LayerObjectClass.IsParallelObj(curSideObj, borderTWall) Then
                        If OverlayClass.IsOverGraphy1(curWallObj, borderTWallObj) Then
                            OverlayClass.GetOverObj1Graphy(CadObj, curSideObj, borderTWallObj, overObjs)
                            If overObjs IsNot Nothing Then
                                For Each curG As GraphicsBlock In overObjs
                                    If OverlayClass.IsOnObjPath(borderTWallObj, curG) Then
                                        If crossWall.Id < curEle.Id Then
                                            ' A shared height within 10 of the wall height counts
                                            ' as full height and adds only the segment length. For
                                            ' example, wall height 3000 with shared height 2995
                                            ' adds the length. Shared height 1200 on a 500 segment
                                            ' adds 600000 to area.
                                            If Math.Abs(heightArea - curWallHeight) < 10 Then
                                                len += curG.CalcLen()
                                            Else
                                                area += curG.CalcLen() * heightArea
                                            End If
                                            ' VB Collection.Add throws on a duplicate key, so the
                                            ' id string is checked first. Each crossing wall is
                                            ' thus recorded once, however many segments it
                                            ' contributes.
                                            If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    Else
                                        If Math.Abs(heightArea - curWallHeight) < 10 Then
                                            len += curG.CalcLen()
                                        Else
                                            area += curG.CalcLen() * heightArea
                                        End If
                                        If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                Next
                            End If
                            ' Skips the common tally below, which would otherwise add these
                            ' segments a second time.
                            Continue For
                        Else
                            OverlayClass.GetOverObj1Graphy(CadObj, curSideObj, borderTWallObj, overObjs)
                        End If
                    Else
                        ' Non-parallel case. If IsVisible holds for either midline endpoint but
                        ' neither endpoint lies on the crossing wall's path, the whole overlap is
                        ' taken in the common tally.
                        If (LayerObjectClass.IsVisible(borderTWallObj, curMidLineP1) OrElse LayerObjectClass.IsVisible(borderTWallObj, curMidLineP2)) AndAlso
                            Not OverlayClass.IsOnObjPath(borderTWallObj, curMidLineP1) AndAlso Not OverlayClass.IsOnObjPath(borderTWallObj, curMidLineP2) Then
                            OverlayClass.GetOverObj1Graphy(CadObj, curSideObj, borderTWallObj, overObjs)
                        ElseIf OverlayClass.IsOnObjPath(borderTWallObj, curMidLineP1) OrElse OverlayClass.IsOnObjPath(borderTWallObj, curMidLineP2) Then
                            If OverlayClass.IsLineOverAreaGraphy(curWallMidlineObj, borderTWallObj) Then
                                If IsBigger(curWall, crossWall, False) Then
                                    '其他，直接增加计算
                                    OverlayClass.GetOverObj1Graphy(CadObj, curSideObj, borderTWallObj, overObjs)
                                Else
                                    '非规则图形，需要使用图形求交的方式，排除可能会重复的图形
                                    OverlayClass.GetOverObj1Graphy(CadObj, curSideObj, borderTWallObj, overObjs)
                                    ' Segments lying on the crossing wall's path are dropped, and
                                    ' only the rest are counted.
                                    If Not overObjs Is Nothing Then
                                        For Each curG As GraphicsBlock In overObjs
                                            If Not OverlayClass.IsOnObjPath(borderTWallObj, curG) Then
                                                If Math.Abs(heightArea - curWallHeight) < 10 Then
                                                    len += curG.CalcLen()
                                                Else
                                                    area += curG.CalcLen() * heightArea
                                                End If
                                                If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                                    col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                                End If
                                            End If
                                        Next
                                    End If

                                    Continue For
                                End If
                            Else
                                OverlayClass.GetOverObj1Graphy(CadObj, curSideObj, borderTWallObj, overObjs)
                            End If
                        Else
                            ' Neither endpoint qualifies. When IsOverGraphy1 holds for the wall
                            ' outlines, segments on the crossing wall's path are dropped;
                            ' otherwise every overlap segment counts.
                            OverlayClass.GetOverObj1Graphy(CadObj, curSideObj, borderTWallObj, overObjs)
                            If Not overObjs Is Nothing Then
                                For Each curG As GraphicsBlock In overObjs
                                    If OverlayClass.IsOverGraphy1(curWallObj, borderTWallObj) Then
                                        If Not OverlayClass.IsOnObjPath(borderTWallObj, curG) Then
                                            If Math.Abs(heightArea - curWallHeight) < 10 Then
                                                len += curG.CalcLen()
                                            Else
                                                area += curG.CalcLen() * heightArea
                                            End If
                                            If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    Else
                                        If Math.Abs(heightArea - curWallHeight) < 10 Then
                                            len += curG.CalcLen()
                                        Else
                                            area += curG.CalcLen() * heightArea
                                        End If
                                        If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                Next
                            End If

                            ' These segments are already added, so the common tally is skipped.
                            Continue For
                        End If
                    End If

                    ' Common tally for the branches that only filled overObjs. Every segment is
                    ' added under the same full-height-or-area rule, and the wall id is recorded
                    ' once.
                    If overObjs IsNot Nothing Then
                        If Math.Abs(heightArea - curWallHeight) < 10 Then
                            For Each curG As GraphicsBlock In overObjs
                                len += curG.CalcLen()
                            Next
                            If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                            End If
                        Else
                            For Each curG As GraphicsBlock In overObjs
                                area += curG.CalcLen() * heightArea
                            Next
                            If Not col3DCheckId.Contains(crossWall.Id.IntegerValue.ToString) Then
                                col3DCheckId.Add(crossWall.Id.IntegerValue, crossWall.Id.IntegerValue.ToString)
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub
End Class
