' Works out how much of a line-shaped element's length lies inside other structural members, so
' that length can be deducted by member kind. GetSubLen takes the element's vertical span from its
' bounding box in its owner view. It keeps each crossing pole, girder, wall and board whose height
' range IsCross accepts, and clips lineGraphy against that member's plan outline with
' OverlayClass.GetOverObj1Graphy. The clipped pieces are queued in groups of four and passed
' through GetOrderObjParamWithoutRepeat with three category lists. The ordered result is summed
' into the ByRef length totals, and each contributing element id is recorded once in col3DCheckId.
Imports CPTCalc
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports CADLib
Imports WeltaTec.ElevationCommon
Imports WeltaTec.PublicValue
Imports WeltaTec.PubModule
Imports ElevationLib
Imports Func
Imports Func.ExcelOpr
Imports GraphicsMathLib
Imports ProjectXmlAndImge
Imports System.Collections.ObjectModel
Imports LockClass

Namespace Global.WeltaTec
Partial Public Class LBQHJDClass
    Inherits BaseGraphy

#Region "计算用空集合"

    ''' <summary>
    ''' Adds to the five ByRef lengths and never resets them, so a caller wanting a fresh total must
    ''' zero them first. col3DCheckId must already be a Collection, since Contains and Add are
    ''' called on it. Nothing happens when all four crossing collections are Nothing or empty.
    ''' </summary>
    Private Sub GetSubLen(curEle As Element, host As Element, lineGraphy As GraphicsBlock, xs As Double, colCrossPole As Collection, colCrossGirder As Collection, colCrossWall As Collection, colCrossBoard As Collection, ByRef poleSubLen As Double, ByRef girderSubLen As Double, ByRef wallSubLen As Double, ByRef boardSubLen As Double, ByRef holeSubLen As Double, ByRef col3DCheckId As Collection)
        If (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) OrElse (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0) OrElse (Not colCrossWall Is Nothing AndAlso colCrossWall.Count <> 0) OrElse (Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count <> 0) Then
            ' These three name groups are used only as arguments to GetOrderObjParamWithoutRepeat.
            ' The per-kind sums further down compare class names directly and do not consult these
            ' collections.
            Dim colPier As New Collection   '墩柱
            colPier.Add(BasicCADCommand.ELESTRPIER, BasicCADCommand.ELESTRPIER)
            colPier.Add(BasicCADCommand.ELESTRPIERPILE, BasicCADCommand.ELESTRPIERPILE)
            Dim colPoleWall As New Collection    '杆墙
            colPoleWall.Add(BasicCADCommand.ELESTRPOLE, BasicCADCommand.ELESTRPOLE)
            colPoleWall.Add(BasicCADCommand.ELESTRWALL, BasicCADCommand.ELESTRWALL)
            Dim colgirderBoardHoleHoriSilkScreen As New Collection    '梁 孔洞 洞口 水平丝网 
            colgirderBoardHoleHoriSilkScreen.Add(BasicCADCommand.ELESTRGIRDER, BasicCADCommand.ELESTRGIRDER)
            colgirderBoardHoleHoriSilkScreen.Add(BasicCADCommand.ELESTRHOLE, BasicCADCommand.ELESTRHOLE)
            colgirderBoardHoleHoriSilkScreen.Add(BasicCADCommand.ELESTRHOROPENING, BasicCADCommand.ELESTRHOROPENING)
            colgirderBoardHoleHoriSilkScreen.Add(BasicCADCommand.ELESTRSILKSCREEN, BasicCADCommand.ELESTRSILKSCREEN)
            ' The box is taken in the element's owner view, and Revit's internal feet are
            ' multiplied by 304.8 to give millimetres; for example, a Max.Z of 2.0 ft becomes
            ' 609.6.
            Dim bb As BoundingBoxXYZ = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
            Dim rebarMaxZ As Double = bb.Max.Z * 304.8 '当前元素的起始点Z
            Dim rebarMinZ As Double = bb.Min.Z * 304.8    '当前元素的结束点Z
            ' A flat, 1-based list read in steps of four: a clipped GraphicsBlock, two Z bounds,
            ' then the source element id. Every Add block below must keep exactly this four-item
            ' shape, or the Step 4 loop at the end falls out of step.
            Dim lstStrId As New Collection
            If Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0 Then
                For Each ele As Element In colCrossPole
                    Dim bbMinZ1 As Integer = 0
                    Dim bbMinZ2 As Integer = 0
                    ' The following lines treat bbMinZ1 as the lower height and bbMinZ2 as the
                    ' upper height filled in by this helper.
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, ele, bbMinZ1, bbMinZ2)
                    Dim pilebbMaxZ As Integer = bbMinZ2  '桩的起始点Z
                    Dim pilebbMinZ As Integer = bbMinZ1   '桩的结束点Z
                    Dim pz As Double = 0
                    ' Only members whose vertical range overlaps the element's Z span go on to
                    ' plan clipping. IsCross fills pz, but the value is not used afterwards.
                    If IsCross(pilebbMinZ, pilebbMaxZ, rebarMaxZ, rebarMinZ, pz) Then
                        Dim polySub As GraphicsBlock = Nothing
                        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, ele, polySub)
                        If Not polySub Is Nothing Then
                            Dim childGraphy As GraphicsBlock() = Nothing
                            ' Each returned piece is one stretch of lineGraphy lying inside the
                            ' member outline. If childGraphy comes back Nothing, the member
                            ' contributes nothing.
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, polySub, childGraphy)
                            If Not childGraphy Is Nothing Then
                                For Each subpoly As GraphicsBlock In childGraphy
                                    lstStrId.Add(subpoly)
                                    lstStrId.Add(bbMinZ1)
                                    lstStrId.Add(pilebbMaxZ)
                                    lstStrId.Add(ele.Id.IntegerValue)
                                Next
                            End If
                        End If
                    End If
                Next
            End If
            If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
                For Each ele As Element In colCrossGirder
                    ' The host girder is skipped, so length inside the host is never queued from
                    ' this loop.
                    If ele.Id.IntegerValue <> host.Id.IntegerValue Then
                        Dim girderMaxZ As Integer = 0
                        Dim girderMinZ As Integer = 0
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, girderMaxZ, girderMinZ)
                        Dim pz As Double = 0
                        If IsCross(girderMinZ, girderMaxZ, rebarMaxZ, rebarMinZ, pz) Then
                            Dim polySub As GraphicsBlock = ConstructGirderAreaObj(ele)
                            If Not polySub Is Nothing Then
                                Dim childGraphy As GraphicsBlock() = Nothing
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, polySub, childGraphy)
                                If Not childGraphy Is Nothing Then
                                    For Each subpoly In childGraphy
                                        lstStrId.Add(subpoly)
                                        lstStrId.Add(girderMinZ)
                                        lstStrId.Add(girderMaxZ)
                                        lstStrId.Add(ele.Id.IntegerValue)
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            If Not colCrossWall Is Nothing AndAlso colCrossWall.Count <> 0 Then
                For Each ele As Element In colCrossWall
                    Dim bbMinZ1 As Integer = 0
                    Dim bbMinZ2 As Integer = 0
                    ' Wall heights are read through the wall's own document rather than m_doc.
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(ele.Document, ele, bbMinZ1, bbMinZ2)
                    Dim wallbbMaxZ As Integer = bbMinZ2  '墙的起始点Z
                    Dim wallbbMinZ As Integer = bbMinZ1   '墙的结束点Z
                    Dim pz As Double = 0
                    If IsCross(bbMinZ1, bbMinZ2, rebarMaxZ, rebarMinZ, pz) Then
                        Dim polySub As GraphicsBlock = BaseGraphy.GetWallGraphy(ele)
                        If Not polySub Is Nothing Then
                            Dim childGraphy As GraphicsBlock() = Nothing
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, polySub, childGraphy)
                            If Not childGraphy Is Nothing Then
                                For Each subpoly In childGraphy
                                    lstStrId.Add(subpoly)
                                    lstStrId.Add(wallbbMinZ)
                                    lstStrId.Add(wallbbMaxZ)
                                    lstStrId.Add(ele.Id.IntegerValue)
                                Next
                            End If
                        End If
                    End If
                Next
            End If
            If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count <> 0 Then
                For Each ele As Element In colCrossBoard
                    Dim strid As Integer = ele.Id.IntegerValue
                    ' The host board is treated apart from other boards: only its openings from
                    ' GetHoleObj are clipped, and their pieces carry the host id, which routes
                    ' them to holeSubLen at the end.
                    If CDbl(strid.ToString()) = host.Id.IntegerValue Then
                        Dim colHole As Collection = GetHoleObj(m_doc, m_app, ele)
                        For Each g As GraphicsBlock In colHole
                            Dim subGraphys As GraphicsBlock() = Nothing
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, g, subGraphys)
                            If Not subGraphys Is Nothing Then
                                For Each subpoly As GraphicsBlock In subGraphys
                                    lstStrId.Add(subpoly)
                                    ' No height test is made for openings in the host, so the
                                    ' element's own span is stored as the Z pair.
                                    lstStrId.Add(rebarMaxZ)
                                    lstStrId.Add(rebarMinZ)
                                    lstStrId.Add(ele.Id.IntegerValue)
                                Next
                            End If
                        Next
                    Else
                        ' i stays 1 for family instances. For other boards, BoardClass.GetBoardXS
                        ' supplies the coefficient, and a value of 1 selects the absolute-height
                        ' path below.
                        Dim i As Double = 1   '地板厚度顶部或者底部
                        If TypeOf ele Is FamilyInstance Then
                        Else
                            i = BoardClass.GetBoardXS(ele.Document, m_app, ele, False)
                        End If
                        ' Both values use a 0.0001 tolerance. A board whose coefficient is 1 is
                        ' skipped only when xs differs from 1; every other combination goes on to
                        ' the height test.
                        If Not (Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(i - 1.0) < 0.0001) Then
                            Dim boardMaxZ As Integer = 0
                            Dim boardMinZ As Integer = 0
                            If Math.Abs(i - 1.0) < 0.0001 Then
                                MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ele, boardMaxZ, boardMinZ)
                            Else
                                ' When the coefficient is not 1, the board's Z band is rebuilt
                                ' around the midpoint of its box using the type thickness. A
                                ' thickness of zero falls back to the whole box.
                                Dim bdply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, ele)
                                Dim boardBox As BoundingBoxXYZ = ele.BoundingBox(m_doc.GetElement(ele.OwnerViewId))
                                Dim bbMaxZ As Double = boardBox.Max.Z * 304.8 '当前元素的起始点Z
                                Dim bbMinZ As Double = boardBox.Min.Z * 304.8    '当前元素的结束点Z
                                If bdply = 0 Then
                                    boardMaxZ = bbMaxZ
                                    boardMinZ = bbMinZ
                                Else
                                    ' For example, a box from 100 to 300 mm with a thickness of
                                    ' 120 gives boardMaxZ (400+120)/2 = 260 and boardMinZ
                                    ' (400-120)/2 = 140, a 120 mm band centred on 200. CInt rounds
                                    ' exact halves to the nearest even integer.
                                    boardMaxZ = CInt((bbMaxZ + bbMinZ + bdply) / 2)
                                    boardMinZ = CInt((bbMaxZ + bbMinZ - bdply) / 2)
                                End If
                            End If

                            Dim pz As Double = 0
                            If IsCross(boardMaxZ, boardMinZ, rebarMaxZ, rebarMinZ, pz) Then
                                '根据地板顶部和底部获取顶部或者底部的相交的最大最小z
                                Dim po As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(ele)
                                If Not po Is Nothing Then
                                    Dim subGraphys As GraphicsBlock() = Nothing
                                    ' Boards are clipped by the outline from
                                    ' BaseGraphy.GetBoardBottomAreaObj, not by a full component
                                    ' area as poles use.
                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, po, subGraphys)
                                    If Not subGraphys Is Nothing Then
                                        For Each subpoly As GraphicsBlock In subGraphys
                                            lstStrId.Add(subpoly)
                                            lstStrId.Add(boardMaxZ)
                                            lstStrId.Add(boardMinZ)
                                            lstStrId.Add(ele.Id.IntegerValue)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            If lstStrId.Count <> 0 Then
                Dim orderList As Collection = Nothing
                ' orderList comes back in the same four-item layout. The loop reads the piece at i
                ' and the element id at i+3; the two Z values at i+1 and i+2 are not used here.
                GetOrderObjParamWithoutRepeat(lineGraphy, colPier, colPoleWall, colgirderBoardHoleHoriSilkScreen, lstStrId, orderList)
                If Not orderList Is Nothing AndAlso orderList.Count > 0 Then
                    For i As Int32 = 1 To orderList.Count Step 4
                        ' An entry whose id is 0 adds to no total and is not recorded in
                        ' col3DCheckId.
                        If orderList(i + 3) = 0 Then
                            Continue For
                        End If
                        ' Pieces carrying the host id are summed as hole length and skip both the
                        ' class-name lookup and col3DCheckId.
                        If CDbl(orderList(i + 3).ToString()) = host.Id.IntegerValue Then
                            holeSubLen = holeSubLen + CType(orderList(i), GraphicsBlock).CalcLen()
                            Continue For
                        End If
                        ' The bucket for each piece is chosen from the element's model class name,
                        ' not from the input collection it arrived through. A name matching none
                        ' of the branches adds no length but is still recorded below.
                        Dim pName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(orderList(i + 3)))), m_doc, EngineerProperty.MODELNAME)
                        If pName = BasicCADCommand.ELESTRPIER OrElse pName = BasicCADCommand.ELESTRPIERPILE _
                            OrElse pName = BasicCADCommand.ELESTRPOLE Then
                            poleSubLen = poleSubLen + CType(orderList(i), GraphicsBlock).CalcLen()
                        ElseIf pName = BasicCADCommand.ELESTRGIRDER OrElse pName = BasicCADCommand.ELESTRHOROPENING OrElse pName = BasicCADCommand.ELESTRSILKSCREEN OrElse pName = BasicCADCommand.ELESTRHOLE Then
                            girderSubLen = girderSubLen + CType(orderList(i), GraphicsBlock).CalcLen()
                        ElseIf pName = BasicCADCommand.ELESTRPOLE OrElse pName = BasicCADCommand.ELESTRWALL Then
                            wallSubLen = wallSubLen + CType(orderList(i), GraphicsBlock).CalcLen()
                        ElseIf pName = BasicCADCommand.ELESTRBOARD Then
                            boardSubLen = boardSubLen + CType(orderList(i), GraphicsBlock).CalcLen()
                        End If
                        ' Ids are keyed by their string form, so an element crossed in several
                        ' pieces is added only once.
                        If Not col3DCheckId.Contains(orderList(i + 3).ToString()) Then
                            col3DCheckId.Add(orderList(i + 3), orderList(i + 3).ToString())
                        End If
                    Next
                End If
            End If
        End If
    End Sub
#End Region

End Class
End Namespace
