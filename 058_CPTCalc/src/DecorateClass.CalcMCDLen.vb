' Measures how the openings in the class collection colMCD cut through one wall line. Each cut is
' sorted by how the opening's vertical span meets a band of height qjHeight, which starts at the
' mid-height of the board element curEle. A cut spanning the whole band adds its plan length to
' the return value. A partial cut adds length times clipped height to windownArea and a term to
' formula. Hole-family elements take plan segments and heights from ConstructMLCLocation, while
' the other matched families use one location line with GetMCDWH and GetMCDRealUDHeight. The code
' reads the class state m_doc, m_app, curEle, colMCD and colWall.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Math
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Object
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Returns the summed crossing length of full-band cuts. windownArea is reset and accumulated,
    ''' while formula and col3DCheckId are only appended to, so their starting contents belong to
    ''' the caller. qjHeight is ByVal, so recomputing it from qjElem never reaches the caller.
    ''' Without qjElem, b stays 0 and the search offset is half the host thickness plus
    ''' DedMcmPRECISION.
    ''' </summary>
    Private Function CalcMCDLen(ByVal jqWall As Autodesk.Revit.DB.Element, ByVal WallObj As CadLib.GraphicsBlock, ByVal qjHeight As Integer, ByVal DedMcmPRECISION As Double, ByRef windownArea As Double, ByRef formula As String,ByRef col3DCheckId As Collection,Optional ByVal qjElem As Autodesk.Revit.DB.Element=Nothing) As Double
        ' A missing wall line returns 0 before windownArea is reset, so the caller's windownArea
        ' then keeps its previous value.
        If WallObj Is Nothing Then Return 0
        CalcMCDLen = 0: windownArea = 0
        Dim wallDownHeight As Integer = 0, wallUpHeight As Integer = 0
        ' Absolute bottom and top of jqWall; every opening's vertical span is later tested against
        ' this range through IsCross.
        Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc,jqWall, wallDownHeight, wallUpHeight)
        Dim boardDownHeight As Integer = 0, boardUpHeight As Integer = 0
        ' Board bottom and top of the class field curEle. Their average, (boardDownHeight +
        ' boardUpHeight) / 2, is the reference level from which all opening distances below are
        ' measured.
        Call ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc,curEle, boardDownHeight, boardUpHeight)
        Dim b As Double = 0
        ' With a reference element, the band height becomes the distance from the board mid-level
        ' to that element's bottom. For example, a board at 0..200 gives mid 100, and a bottom at
        ' 2900 then gives qjHeight 2800; the Integer assignment rounds. The element's thickness b
        ' also widens the search offset.
        If Not qjElem Is nothing Then
            Dim heightD As Double = 0
            Dim heightU As Double = 0
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc,qjElem, heightD, heightU)
            qjHeight = heightD - (boardDownHeight + boardUpHeight) / 2
            b = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc,qjElem)
        End If
        ' colMCD is read by a one-based index, as a VB Collection expects.
        For j As Integer = 1 To colMCD.Count
            Dim tmpEle As Autodesk.Revit.DB.Element = CType(colMCD(j), Autodesk.Revit.DB.Element)
            Dim eleType As String = RevitLib.RevitDBOClass.GetProperValue(tmpEle,m_doc, BTString.familyName)
            ' Only elements whose family name equals one of these six constants are measured;
            ' everything else in colMCD is ignored.
            If eleType = BTString.doorBox OrElse eleType = BTString.doubleDoor OrElse eleType = BTString.doorCase OrElse eleType = BTString.normalDoor OrElse eleType = BTString.doorCover OrElse eleType = BTString.hole Then
                Dim cross As Boolean = False
                ' For holes, the host wall is taken from either a FamilyInstance or an Opening;
                ' any other element type leaves tmpWall Nothing.
                If eleType = BTString.hole Then
                    Dim tmpWall As Autodesk.Revit.DB.Wall = Nothing
                    If TypeOf tmpEle Is Autodesk.Revit.DB.FamilyInstance Then
                        tmpWall = CType(CType(tmpEle, Autodesk.Revit.DB.FamilyInstance).Host, Autodesk.Revit.DB.Wall)
                    ElseIf TypeOf tmpEle Is Autodesk.Revit.DB.Opening Then
                        tmpWall = CType(CType(tmpEle, Autodesk.Revit.DB.Opening).Host, Autodesk.Revit.DB.Wall)
                    End If
                    Dim tmpWallMid As CadLib.GraphicsBlock = GetWallMidlineObj(tmpWall)
                    Dim plyWidth As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc,tmpWall)
                    ' The area is built from the host midline with offset (plyWidth + b) / 2 +
                    ' DedMcmPRECISION. For example, host 200, b 100 and precision 5 give 155.
                    Dim wallArea As CadLib.GraphicsBlock = GetAreaObj(tmpWallMid, (plyWidth + b) / 2 + DedMcmPRECISION)
                    ' The hole counts only when the measured wall line lies over that area, so
                    ' holes whose host wall is away from WallObj are skipped.
                    If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(WallObj, wallArea) Then
                        ' A hole can yield several location segments, each with its own upheight
                        ' and downheight, and each segment is measured on its own.
                        Dim col As Collection = ConstructMLCLocation(m_doc, tmpEle)
                        For Each tmplocation As LevelLineGraphy In col
                            ' Each segment is moved relative to jqWall before intersection, and
                            ' GetCrossPartObj keeps the part shared with WallObj. A Nothing or
                            ' zero-length result means the segment adds nothing to this wall line.
                            Dim MovedMCDLoc As CadLib.GraphicsBlock = MoveMCDEdgeToMid1(m_doc,m_app, jqWall, tmplocation.lineGraphy)
                            Dim croLine As CadLib.GraphicsBlock = Nothing
                            croLine = GetCrossPartObj(MovedMCDLoc, WallObj)
                            If Not croLine Is Nothing AndAlso croLine.CalcLen > 0 Then
                                Dim croLen As Double = croLine.CalcLen
                                Dim upHeight As Double = tmplocation.upheight
                                Dim downHeight As Double = tmplocation.downheight
                                Dim height As Double = upHeight - downHeight
                                cross = False
                                ' IsCross compares the segment's vertical range, converted to
                                ' Integer, against the wall's range. Rejected segments are skipped
                                ' by Continue For, which advances the segment loop, not the
                                ' element loop.
                                If IsCross(wallDownHeight, wallUpHeight, CInt(tmplocation.upheight), CInt(tmplocation.downheight),cross) Then
                                Else
                                    Continue For
                                End If
                                ' Distances are measured from the board mid-level, and the Integer
                                ' assignment rounds them. A negative downHighDistance means the
                                ' opening starts below the mid-level.
                                Dim downHighDistance As Integer = downHeight - (boardDownHeight + boardUpHeight) / 2
                                Dim upHighDistance As Integer = upHeight - (boardDownHeight + boardUpHeight) / 2
                                ' Only openings overlapping the band are counted: the top must be
                                ' above the mid-level, and the bottom must be below mid-level +
                                ' qjHeight.
                                If tmplocation.upheight > (boardDownHeight + boardUpHeight) / 2 AndAlso tmplocation.downheight < qjHeight + (boardDownHeight + boardUpHeight) / 2 Then
                                    ' Three cases follow, by whether the opening bottom is exactly
                                    ' at the band bottom, above it, or below it.
                                    If downHighDistance = 0 Then
                                        ' An opening starting at the band bottom and taller than
                                        ' qjHeight covers the full band, so only its plan length
                                        ' is summed into the return value.
                                        If downHighDistance + height > qjHeight Then
                                            CalcMCDLen += croLine.CalcLen
                                            ' Collection.Add throws on a duplicate key, so the Id
                                            ' is checked first; this keeps one entry per element
                                            ' even when several of its segments are counted.
                                            If Not col3DCheckId.Contains(tmpEle.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(tmpEle.Id.IntegerValue,tmpEle.Id.IntegerValue.ToString)
                                            End If
                                        Else
                                            ' Worked case: a cut 900 long, starting at the band
                                            ' bottom, with height 2100 and qjHeight 2800, adds 900
                                            ' * 2100 = 1,890,000. formula gains both factors
                                            ' divided by 1000, joined by "*" and followed by " +
                                            ' ", so the string always ends with a separator.
                                            windownArea += croLine.CalcLen * (downHighDistance + height)
                                            formula = formula + CTDbl(croLine.CalcLen / 1000) + "*" + CTDbl((downHighDistance + height) / 1000) + " + "
                                            If Not col3DCheckId.Contains(tmpEle.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(tmpEle.Id.IntegerValue,tmpEle.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    ElseIf downHighDistance > 0 Then
                                        ' An opening starting inside the band and rising past its
                                        ' top is clipped there. For example, bottom distance 900,
                                        ' height 2100 and qjHeight 2800 give a clipped height of
                                        ' 2800 - 900 = 1900.
                                        If downHighDistance + height > qjHeight Then
                                            windownArea += croLine.CalcLen * (qjHeight - downHighDistance)
                                            formula = formula + CTDbl(croLine.CalcLen / 1000) + "*" + CTDbl((qjHeight - downHighDistance) / 1000) + " + "
                                            If Not col3DCheckId.Contains(tmpEle.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(tmpEle.Id.IntegerValue,tmpEle.Id.IntegerValue.ToString)
                                            End If
                                        Else
                                            ' An opening lying fully inside the band contributes
                                            ' its own height.
                                            windownArea += croLine.CalcLen * height
                                            formula = formula + CTDbl(croLine.CalcLen / 1000) + "*" + CTDbl(height / 1000) + " + "
                                            If Not col3DCheckId.Contains(tmpEle.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(tmpEle.Id.IntegerValue,tmpEle.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    Else
                                        ' For an opening starting below the band, a top distance
                                        ' beyond qjHeight means it spans the band, so its length
                                        ' is summed. Otherwise only the part above the band
                                        ' bottom, upHighDistance, is used as height.
                                        If upHighDistance > qjHeight Then
                                            CalcMCDLen += croLine.CalcLen
                                            If Not col3DCheckId.Contains(tmpEle.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(tmpEle.Id.IntegerValue,tmpEle.Id.IntegerValue.ToString)
                                            End If
                                        Else
                                            ' For example, a bottom 50 below the mid-level with
                                            ' top distance 1500 gives area croLen * 1500; the part
                                            ' below the band is dropped.
                                            windownArea += croLine.CalcLen * upHighDistance
                                            formula = formula + CTDbl(croLine.CalcLen / 1000) + "*" + CTDbl(upHighDistance / 1000) + " + "
                                            If Not col3DCheckId.Contains(tmpEle.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(tmpEle.Id.IntegerValue,tmpEle.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Else
                    ' The other matched families have one location line per element, with the host
                    ' resolved according to the element's runtime type.
                    Dim tmpLine As CadLib.GraphicsBlock = Nothing
                    Dim HostWall As Autodesk.Revit.DB.Element = Nothing
                    If TypeOf tmpEle Is Autodesk.Revit.DB.FamilyInstance Then
                        tmpLine = ConstructDoorWindowLocation(m_doc, tmpEle)
                        HostWall = CType(tmpEle, Autodesk.Revit.DB.FamilyInstance).Host
                    ElseIf TypeOf tmpEle Is Autodesk.Revit.DB.Opening Then
                        tmpLine = ConstructHoleLocation(m_doc, tmpEle)
                        HostWall = CType(tmpEle, Autodesk.Revit.DB.Opening).Host
                    ElseIf TypeOf tmpEle Is Autodesk.Revit.DB.Wall Then
                        ' A wall element has no Host property here, so its host is found by
                        ' scanning colWall. The host is the wall whose inserts, from FindInserts
                        ' with all four flags true (which include embedded walls), contain this
                        ' element's Id.
                        tmpLine = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc,m_app, tmpEle)
                        For Each tmpWall As Autodesk.Revit.DB.Wall In colWall
                            For Each wallid As Autodesk.Revit.DB.ElementId In tmpWall.FindInserts(True, True, True, True)
                                If tmpEle.Id.IntegerValue = wallid.IntegerValue Then
                                    HostWall = tmpWall
                                    ' GoTo Jump leaves the insert loop once a host is found, and
                                    ' the check at Jump then leaves the wall loop, so the first
                                    ' matching wall in colWall wins.
                                    GoTo Jump
                                End If
                            Next
Jump:                           If Not HostWall Is Nothing Then Exit For
                        Next
                    End If
                    ' Elements without a resolved host contribute nothing.
                    If HostWall Is Nothing = False Then
                        Dim HostWallMid As CadLib.GraphicsBlock = GetWallMidlineObj(HostWall)
                        Dim plyWidth As Integer = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc,HostWall)
                        Dim wallArea As CadLib.GraphicsBlock = GetAreaObj(HostWallMid, (plyWidth + b) / 2 + DedMcmPRECISION)
                        ' Unlike the hole branch, this branch also requires the host midline to be
                        ' parallel to WallObj, in addition to lying over the offset area.
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(HostWallMid, WallObj) AndAlso GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(WallObj, wallArea) Then
                            If Not tmpLine Is Nothing Then
                                Dim MovedMCDLoc As CadLib.GraphicsBlock = MoveMCDEdgeToMid1(m_doc,m_app, jqWall, tmpLine)
                                Dim croLine As CadLib.GraphicsBlock = Nothing
                                croLine = GetCrossPartObj(MovedMCDLoc, WallObj)
                                If Not croLine Is Nothing AndAlso croLine.CalcLen > 0 Then
                                    Dim upHeight As Double = 0, downHeight As Double = 0, WinHeight As Double = 0
                                    Dim croLen As Double = croLine.CalcLen
                                    ' Opening height comes from GetMCDWH, whose width argument is
                                    ' the literal 0, so only WinHeight is kept. Bottom and top
                                    ' come from GetMCDRealUDHeight, and WinHeight, not upHeight -
                                    ' downHeight, is the height used below.
                                    Call ElevationLib.MemoryProperDataClass.GetMCDWH(m_doc,tmpEle, 0, WinHeight)
                                    Dim downHighDistance As Integer = 0, upHighDistance As Integer = 0
                                    Call ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc,tmpEle, upHeight, downHeight)
                                    cross = False
                                    ' The same band rules as for hole segments apply, with
                                    ' WinHeight in place of the segment height; an element
                                    ' rejected by IsCross contributes nothing.
                                    If IsCross(wallDownHeight, wallUpHeight, CInt(upHeight), CInt(downHeight),cross) Then
                                        downHighDistance = downHeight - (boardDownHeight + boardUpHeight) / 2
                                        upHighDistance = upHeight - (boardDownHeight + boardUpHeight) / 2
                                        If upHeight > (boardDownHeight + boardUpHeight) / 2 AndAlso downHeight < qjHeight + (boardDownHeight + boardUpHeight) / 2 Then
                                            ' An opening starting at the band bottom is counted as
                                            ' length if WinHeight exceeds qjHeight, otherwise as
                                            ' an area of croLen * WinHeight.
                                            If downHighDistance = 0 Then
                                                If downHighDistance + WinHeight > qjHeight Then
                                                    CalcMCDLen += croLine.CalcLen
                                                    If Not col3DCheckId.Contains(tmpEle.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(tmpEle.Id.IntegerValue,tmpEle.Id.IntegerValue.ToString)
                                                    End If
                                                Else
                                                    windownArea += croLine.CalcLen * (downHighDistance + WinHeight)
                                                    formula = formula + CTDbl(croLine.CalcLen / 1000) + "*" + CTDbl((downHighDistance + WinHeight) / 1000) + " + "
                                                    If Not col3DCheckId.Contains(tmpEle.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(tmpEle.Id.IntegerValue,tmpEle.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            ElseIf downHighDistance > 0 Then
                                                ' For example, bottom distance 1000, WinHeight 1500
                                                ' and qjHeight 2000 exceed the band, so the clipped
                                                ' height is 2000 - 1000 = 1000.
                                                If downHighDistance + WinHeight > qjHeight Then
                                                    windownArea += croLine.CalcLen * (qjHeight - downHighDistance)
                                                    formula = formula + CTDbl(croLine.CalcLen / 1000) + "*" + CTDbl((qjHeight - downHighDistance) / 1000) + " + "
                                                    If Not col3DCheckId.Contains(tmpEle.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(tmpEle.Id.IntegerValue,tmpEle.Id.IntegerValue.ToString)
                                                    End If
                                                Else
                                                    windownArea += croLine.CalcLen * WinHeight
                                                    formula = formula + CTDbl(croLine.CalcLen / 1000) + "*" + CTDbl(WinHeight / 1000) + " + "
                                                    If Not col3DCheckId.Contains(tmpEle.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(tmpEle.Id.IntegerValue,tmpEle.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                ' An opening starting below the band whose top
                                                ' distance exceeds qjHeight spans the band and is
                                                ' counted as length.
                                                If upHighDistance > qjHeight Then
                                                    CalcMCDLen += croLine.CalcLen
                                                    If Not col3DCheckId.Contains(tmpEle.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(tmpEle.Id.IntegerValue,tmpEle.Id.IntegerValue.ToString)
                                                    End If
                                                Else
                                                    windownArea += croLine.CalcLen * upHighDistance
                                                    formula = formula + CTDbl(croLine.CalcLen / 1000) + "*" + CTDbl(upHighDistance / 1000) + " + "
                                                    If Not col3DCheckId.Contains(tmpEle.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(tmpEle.Id.IntegerValue,tmpEle.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Function
End Class
