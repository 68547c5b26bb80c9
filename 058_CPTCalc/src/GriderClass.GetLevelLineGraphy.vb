' Finds where a girder's plan line overlaps slabs and pole, wall or girder areas. Each overlapping
' segment becomes a LevelLineGraphy that holds the element and its top and bottom heights. Slab
' heights come from stored absolute heights or from the slab's bounding box converted to
' millimetres, and IsCross must accept them against the girder's own heights before a slab's
' segments are kept. Segments lying over slab holes go to a separate ByRef collection and are cut
' out of that slab's segments. Pole, wall and girder areas already carry their heights and element
' id, so they skip the height step.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI

Imports System.Collections.Generic
Imports ElevationLib
Imports CadLib
Imports CadLib.CadDraw
Imports CadLib.CadOper
Imports CadLib.ObjCad
Imports GraphicsMathLib.GraphicsMath
Imports GraphicsMathLib.OverlayClass
Imports Graphics2DLib
Imports CommonLib.CommClass
Imports Func.Pub
Imports Func.CType
Imports Func.CSys
Imports CptLib.CptPub
Imports CptLib
Imports ComponentLib.CompPub
Imports ComponentLib.Component
Imports CPTCalc.PubModule
Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' NoInlining keeps this method as its own call frame instead of letting the JIT merge it into
    ''' callers.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function GetLevelLineGraphy(ByVal girder As Element, _
                                        ByVal isSpecial As Boolean, _
                                        ByVal xs As Double, _
                                        ByVal lineGraphy As GraphicsBlock, _
                                        ByVal poleWallGirderAreaParam As Collection, _
                                        ByVal colCrossFloor As Collection, _
                                        ByRef colFloorHoleLevelGraphy As Collection, _
                                        ByVal isLL As Boolean) As Collection
        ' Collects every slab segment and every pole, wall or girder segment; it is returned empty
        ' when nothing overlaps.
        Dim tempolleve As New Collection
        ' Only ordinary girders return early on an empty slab list; special girders go on so the
        ' pole, wall and girder areas are still examined.
        If Not isSpecial Then  '特殊梁不考虑板
            If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
                ' On this early return the ByRef hole collection is not replaced, so it keeps
                ' whatever the caller passed in.
                Return tempolleve
            End If
        End If

        ' Reset here so hole segments from an earlier call never mix with this call's results.
        colFloorHoleLevelGraphy = New Collection

        ' Both girder heights are later truncated with CInt and compared with each slab's integer
        ' heights by IsCross.
        Dim girGLabs As Double = 0.0
        Dim girGLabhou As Double = 0.0
        '----------左右侧高程
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, _
        girder, girGLabhou, girGLabs)
        Dim tempgir As GraphicsBlock
        ' The girder's own area, used only as the first argument to IsOverGraphy1 against each
        ' slab or area.
        tempgir = ConstructGirderAreaObj(girder)

        If Not colCrossFloor Is Nothing _
           AndAlso colCrossFloor.Count > 0 Then
            For Each slab As Element In colCrossFloor
                ' Family-instance slabs keep a factor of 1 and go through the stored-height path;
                ' other slabs get their factor from BoardClass.GetBoardXS.
                Dim boardxs As Double = 1
                If TypeOf slab Is FamilyInstance Then
                Else
                    boardxs = BoardClass.GetBoardXS(slab.Document, m_app, slab, False)
                End If
                ' Factors are compared to 1 with a 0.0001 tolerance. When the girder factor xs
                ' differs from 1 but the slab factor equals 1, the slab is skipped.
                If (Math.Abs(xs - 1) > 0.0001) AndAlso (Math.Abs(boardxs - 1) < 0.0001) Then  '双跨板，非双跨梁，不处理
                    Continue For
                End If
                Dim boardtoph As Integer = 0, boardlevel As Integer = 0
                If Math.Abs(boardxs - 1) < 0.0001 Then   '双跨板
                    ' A slab factor of 1 reads the slab's stored absolute heights directly into
                    ' the two integers.
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, _
                    slab, boardtoph, boardlevel)
                Else
                Dim platethick As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, slab)
                ' Revit bounding boxes are in feet, so Z values are multiplied by 304.8 to get
                ' millimetres.
                Dim tempbox As BoundingBoxXYZ = slab.get_BoundingBox(m_doc.GetElement(slab.OwnerViewId))
                Dim ttoph As Double = tempbox.Max.Z * 304.8
                Dim tlevel As Double = tempbox.Min.Z * 304.8
                If platethick = 0 Then
                    boardtoph = CInt(ttoph)
                    boardlevel = CInt(tlevel)
                Else
                    ' With a known thickness, the top and bottom are centred on the box midpoint.
                    ' For example, with max 3000, min 2700 and thickness 120, the midpoint is
                    ' 2850, giving a top of 2910 and a bottom of 2790.
                    boardtoph = CInt((ttoph + tlevel + platethick) / 2)
                    boardlevel = CInt((ttoph + tlevel - platethick) / 2)
                End If
                End If

                Dim ttoph1 As Integer = boardtoph
                Dim tlevel1 As Integer = boardlevel
                Dim crossFlag As Integer = 0
                ' IsCross gets the girder heights and the slab heights; crossFlag is filled but
                ' not read afterwards.
                If IsCross(CInt(girGLabs), CInt(girGLabhou), ttoph1, tlevel1, crossFlag) Then
                    Dim girderarea As GraphicsBlock = GetBoardBottomAreaObj(slab)
                    If girderarea Is Nothing Then Continue For
                    Dim CrossLines() As GraphicsBlock = Nothing
                    ' CrossLines receives the parts of the girder line inside the slab's bottom
                    ' area; Nothing means there is no overlap and the slab is skipped.
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderarea, CrossLines)
                    If CrossLines Is Nothing Then Continue For '没有相交部分

                    ' Each hole outline of the slab is intersected with the girder line in the
                    ' same way.
                    Dim tempColl As Collection = GetHoleObj(m_doc, m_app, slab)
                    If Not tempColl Is Nothing AndAlso tempColl.Count > 0 Then
                        Dim tooverlist As New List(Of GraphicsBlock)
                        For Each tobj As GraphicsBlock In tempColl '所有的孔洞均处理
                            Dim tobjCrossLines() As GraphicsBlock = Nothing
                            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, tobj, tobjCrossLines)
                            If tobjCrossLines Is Nothing Then Continue For
                            ' Whichever way IsOverGraphy1 answers, each hole segment is recorded
                            ' with the slab's heights and element and also kept in tooverlist for
                            ' subtraction.
                            If IsOverGraphy1(tempgir, girderarea) Then
                                For Each item As GraphicsBlock In tobjCrossLines
                                    Dim tempre1 As LevelLineGraphy
                                    tempre1 = New LevelLineGraphy
                                    tempre1.lineGraphy = item
                                    tempre1.upheight = CInt(ttoph1)
                                    tempre1.downheight = CInt(tlevel1)
                                    tempre1.elem = slab
                                    colFloorHoleLevelGraphy.Add(tempre1)
                                    tooverlist.Add(item)
                                Next
                            Else
                                For Each item As GraphicsBlock In tobjCrossLines
                                    Dim tempre1 As LevelLineGraphy
                                    tempre1 = New LevelLineGraphy
                                    tempre1.lineGraphy = item
                                    tempre1.upheight = CInt(ttoph1)
                                    tempre1.downheight = CInt(tlevel1)
                                    tempre1.elem = slab
                                    colFloorHoleLevelGraphy.Add(tempre1)
                                    tooverlist.Add(item)
                                Next
                            End If
                        Next
                        ' Hole segments are removed from every slab segment. The remaining pieces
                        ' are appended one by one to newcor, which grows by one slot per piece.
                        If tooverlist.Count > 0 Then  '有相交部分
                            Dim tol() As GraphicsBlock = tooverlist.ToArray
                            Dim cor() As GraphicsBlock = Nothing
                            Dim newcor() As GraphicsBlock = Nothing
                            For Each iter As GraphicsBlock In CrossLines
                                GetNotOverPart(iter, tol, cor)  '获取相交线不重叠部分
                                If Not cor Is Nothing Then
                                    For Each i As GraphicsBlock In cor
                                        If newcor Is Nothing Then
                                            ReDim newcor(0)
                                        Else
                                            ReDim Preserve newcor(newcor.Length)
                                        End If
                                        newcor(newcor.Length - 1) = i
                                    Next
                                End If
                            Next
                            CrossLines = newcor
                            ' If holes cover the whole overlap, nothing is left and the slab adds
                            ' no segment.
                            If CrossLines Is Nothing Then Continue For '没有线
                        End If

                    End If
                    ' Whichever way IsOverGraphy1 answers, each remaining slab segment is added
                    ' with the slab's top and bottom heights.
                    If IsOverGraphy1(tempgir, girderarea) Then
                        For Each curGra As GraphicsBlock In CrossLines
                            Dim tempre2 As LevelLineGraphy
                            tempre2 = New LevelLineGraphy
                            tempre2.lineGraphy = curGra
                            tempre2.upheight = CInt(ttoph1)
                            tempre2.downheight = CInt(tlevel1)
                            tempre2.elem = slab
                            tempolleve.Add(tempre2)
                        Next
                    Else
                        For Each curGra As GraphicsBlock In CrossLines
                            Dim tempre2 As LevelLineGraphy
                            tempre2 = New LevelLineGraphy
                            tempre2.lineGraphy = curGra
                            tempre2.upheight = CInt(ttoph1)
                            tempre2.downheight = CInt(tlevel1)
                            tempre2.elem = slab
                            tempolleve.Add(tempre2)
                        Next
                    End If
                End If
            Next
        End If

        ' Pole, wall and girder areas are passed in as OverObjClass entries that already hold
        ' their outline, heights and element id.
        If Not poleWallGirderAreaParam Is Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            Dim CrossLines() As GraphicsBlock = Nothing
            For Each opwgbCol As OverObjClass In poleWallGirderAreaParam
                ' Entries without an outline, or with a null or zero id, are skipped because their
                ' element could not be resolved.
                If Not opwgbCol.obj Is Nothing AndAlso Not IsDBNull(opwgbCol.id) AndAlso opwgbCol.id <> 0 Then
                    ' CrossLines is declared outside the loop and reused for each entry.
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, opwgbCol.obj, CrossLines)
                    If CrossLines Is Nothing Then Continue For '没有相交部分
                    If IsOverGraphy1(tempgir, opwgbCol.obj) Then
                        For Each curGra As GraphicsBlock In CrossLines
                            Dim tempre1 As LevelLineGraphy
                            tempre1 = New LevelLineGraphy
                            tempre1.lineGraphy = curGra
                            tempre1.upheight = opwgbCol.upHeight
                            tempre1.downheight = opwgbCol.downHeight
                            ' The element is looked up in the current document from the stored
                            ' integer id, and the entry's own heights are copied unchanged.
                            tempre1.elem = m_doc.GetElement(New ElementId(opwgbCol.id))
                            tempolleve.Add(tempre1)
                        Next
                    Else
                        For Each curGra As GraphicsBlock In CrossLines
                            Dim tempre1 As LevelLineGraphy
                            tempre1 = New LevelLineGraphy
                            tempre1.lineGraphy = curGra
                            tempre1.upheight = opwgbCol.upHeight
                            tempre1.downheight = opwgbCol.downHeight
                            tempre1.elem = m_doc.GetElement(New ElementId(opwgbCol.id))
                            tempolleve.Add(tempre1)
                        Next
                    End If
                End If
            Next
        End If

        ' Slab segments come first in slab order, followed by area segments in parameter order.
        Return tempolleve
    End Function
End Class
