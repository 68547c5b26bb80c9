' Works out how much of the current board's volume is taken up by crossing girders, walls or
' poles, LJY, JSJ and DG elements, and returns each total through ByRef arguments. Each crossing
' element is first checked against the board's vertical range from its bounding box. Its plan
' graphic is then clipped against CurGraphy into pieces, each wrapped as an OverObjClass with an
' id and up/down heights. Wall areas are indexed in a QuadTreeClass so the girder pass can test
' which girders meet walls. All pieces, plus the caller's JSJ, DG and pole pieces, go through
' GetOverObjWithoutRepeatNew, and the pieces it returns are summed as plan area times vertical
' overlap, capped at the board's Ply.
Imports System.Math
Imports Autodesk.Revit.DB.ElementId
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports GraphicsMathLib
Imports CptLib
Imports ElevationLib
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms
Imports CommonLib
Partial Public Class BoardClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Needs curEle, CurGraphy, Ply, m_doc, m_app and colGirder on the instance to describe the
    ''' board being measured. colJSJParam, colDGParam and objPoleParam hold ready OverObjClass
    ''' pieces, while the other input collections hold Revit elements. col3DCheckId must already
    ''' exist, because ids are added to it without a Nothing check.
    ''' </summary>
    Public Sub CalcGirderAndTWallVol(colCrossGirder As Collection, colCrossTWall As Collection, colCrossLJY As Collection, colJSJParam As Collection,
                                     colDGParam As Collection, isDedGirder As Boolean, objPoleParam As Collection, xs As Double, colEndCrossGirder As Collection,
                                     ByRef GirderVol As Double, ByRef TWallVol As Double, ByRef LJYVol As Double, ByRef JSJVol As Double, ByRef DGVol As Double,
                                     ByRef GirderAndTWallObjParam As Collection, ByRef col3DCheckId As Collection)
        Dim upHeight As Double
        Dim downHeight As Double
        ' Outputs are reset first, so each call reports only this board's totals even when the
        ' caller reuses its variables.
        GirderVol = 0
        TWallVol = 0
        LJYVol = 0
        JSJVol = 0
        DGVol = 0
        ' When every input collection is empty or Nothing, the method returns with zero totals and
        ' leaves GirderAndTWallObjParam as passed, which may be Nothing.
        If ((colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) And (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0)) AndAlso (colCrossLJY Is Nothing OrElse colCrossLJY.Count = 0) AndAlso (colJSJParam Is Nothing OrElse colJSJParam.Count = 0) AndAlso (colDGParam Is Nothing OrElse colDGParam.Count = 0) Then Exit Sub
        ' Created only when needed; pieces are appended, so a passed-in collection keeps its
        ' earlier entries.
        If GirderAndTWallObjParam Is Nothing Then GirderAndTWallObjParam = New Collection
        Dim collist1 As New Collection
        ' The three name groups go to GetOverObjWithoutRepeatNew. The collist3 names are the
        ' classes later summed into GirderVol, and the collist2 names are those summed into
        ' TWallVol. The collist1 names appear in none of the Case lists below.
        collist1.Add(I_Amplification, I_Amplification, Nothing, Nothing)
        collist1.Add(D_Amplification, D_Amplification, Nothing, Nothing)
        collist1.Add(D1_Amplification, D1_Amplification, Nothing, Nothing)
        collist1.Add(D11_Amplification, D11_Amplification, Nothing, Nothing)
        collist1.Add(KB_Amplification, KB_Amplification, Nothing, Nothing)
        collist1.Add(YA_Amplification, YA_Amplification, Nothing, Nothing)
        collist1.Add(Diaphragm, Diaphragm, Nothing, Nothing)
        collist1.Add(BeamPlate, BeamPlate, Nothing, Nothing)
        collist1.Add(DBeamPlate, DBeamPlate, Nothing, Nothing)
        collist1.Add(DiaphragmPouch, DiaphragmPouch, Nothing, Nothing)
        collist1.Add(Slat, Slat, Nothing, Nothing)
        Dim collist2 As New Collection
        collist2.Add(Ribbon, Ribbon, Nothing, Nothing)
        collist2.Add(LRibbon, LRibbon, Nothing, Nothing)
        Dim collist3 As New Collection
        collist3.Add(Z_Amplification, Z_Amplification, Nothing, Nothing)
        collist3.Add(Z_BeamPlate, Z_BeamPlate, Nothing, Nothing)
        collist3.Add(Z_DiaphragmPouch, Z_DiaphragmPouch, Nothing, Nothing)
        collist3.Add(LZ_BeamPlate, LZ_BeamPlate, Nothing, Nothing)
        collist3.Add(LZ_DiaphragmPouch, LZ_DiaphragmPouch, Nothing, Nothing)
        ' The board's bounding box in its owner view gives its vertical extent. Revit internal
        ' feet become millimetres through 304.8, e.g. a Max.Z of 1.0 gives 304.8, which CInt
        ' rounds to 305.
        Dim box As BoundingBoxXYZ = curEle.get_BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
        upHeight = box.Max.Z * 304.8
        downHeight = box.Min.Z * 304.8
        ' curobj stands for the board itself and is handed to GetOverObjWithoutRepeatNew together
        ' with the crossing pieces.
        Dim curobj As New OverObjClass
        curobj.obj = Me.CurGraphy
        curobj.id = curEle.Id.IntegerValue
        curobj.upHeight = CInt(upHeight)
        curobj.downHeight = CInt(downHeight)
        ' collist gathers every piece from every element kind. Pieces from colCrossTWall, JSJ and
        ' DG, and girders when isDedGirder is set, are also copied to GirderAndTWallObjParam; LJY
        ' pieces never are.
        Dim collist As New Collection
        ' The counter is the key shared by the dictionary and the quadtree, so an id returned by a
        ' quadtree query indexes wallLineAndArea_dic directly.
        Dim WallLineAndPlyCount As Integer = 0
        Dim wallLineArea_dbl As New QuadTreeClass
        Dim wallLineAndArea_dic As New Dictionary(Of Integer, WallLineAndArea)
        If colCrossTWall IsNot Nothing AndAlso colCrossTWall.Count <> 0 Then
            For Each elem As Element In colCrossTWall
                ' colCrossTWall may also hold non-wall elements; those take the Else branch and
                ' use pole heights and component area graphics.
                If TypeOf elem Is Wall Then
                    Dim Area_Up1 As Integer = 0
                    Dim Area_Down1 As Integer = 0
                    Call MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, Area_Up1, Area_Down1)
                    Dim Area_Up As Integer = CInt(Area_Up1)
                    Dim Area_Down As Integer = CInt(Area_Down1)
                    ' The last argument 0 only tests the vertical overlap. At the summation step
                    ' the same argument is a variable whose value after the call serves as the
                    ' overlap thickness.
                    If IsCross(CInt(upHeight), CInt(downHeight), Area_Up, Area_Down, 0) Then
                        Dim pEleGraphic As GraphicsBlock = Me.GetWallGraphy(elem)
                        Dim pLineObj As GraphicsBlock = Me.GetWallMidlineObj(elem)
                        Dim wallPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, elem)
                        ' The midline is extended against the other crossing walls before the area
                        ' is rebuilt from it using CInt(wallPly / 2); for example, a thickness of
                        ' 200 passes 100.
                        pLineObj = GetExtendWallLocation(pLineObj, elem, colCrossTWall)
                        pEleGraphic = Me.GetAreaObj(pLineObj, CInt(wallPly / 2))
                        ' Only walls whose area overlaps the board are indexed, so the girder test
                        ' below sees only walls on this board.
                        If (pEleGraphic IsNot Nothing) AndAlso OverlayClass.IsOverGraphy1(CurGraphy, pEleGraphic) Then
                            Dim lineAndArea As New WallLineAndArea
                            lineAndArea.AreaObj = pEleGraphic
                            lineAndArea.lineObj = pLineObj
                            lineAndArea.ply = wallPly
                            ' Line, thickness and area are kept together because IsAnGirder needs
                            ' the line and thickness, while the quadtree query needs the area.
                            wallLineAndArea_dic.Add(WallLineAndPlyCount, lineAndArea)
                            wallLineArea_dbl.InsertObj(WallLineAndPlyCount, pEleGraphic)
                            WallLineAndPlyCount += 1
                            Dim objlist() As GraphicsBlock = Nothing
                            ' GetOverGraphy returns the parts of the wall area inside the board
                            ' outline. Each part becomes its own piece carrying the wall id and
                            ' the wall's own height range.
                            Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, pEleGraphic, objlist)
                            If objlist IsNot Nothing AndAlso objlist.Length <> 0 Then
                                For Each obj In objlist
                                    Dim wall0 As New OverObjClass
                                    wall0.obj = obj
                                    wall0.id = elem.Id.IntegerValue
                                    wall0.upHeight = Area_Up
                                    wall0.downHeight = Area_Down
                                    collist.Add(wall0)
                                    GirderAndTWallObjParam.Add(wall0)
                                Next
                            End If
                        End If
                    End If
                Else
                    Dim Area_Up1 As Integer = 0
                    Dim Area_Down1 As Integer = 0
                    Call MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elem, Area_Up1, Area_Down1)
                    Dim Area_Up As Integer = CInt(Area_Up1)
                    Dim Area_Down As Integer = CInt(Area_Down1)
                    If IsCross(CInt(upHeight), CInt(downHeight), Area_Up, Area_Down, 0) Then
                        Dim pEleGraphic As GraphicsBlock = Nothing
                        ' The component area graphic is tried first, with the plan outline from
                        ' GetUpGraphy as the fallback; an element with neither is skipped.
                        Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elem, pEleGraphic)
                        If pEleGraphic Is Nothing Then pEleGraphic = Me.GetUpGraphy(m_doc, m_app, elem)
                        If pEleGraphic Is Nothing = False Then
                            Dim objlist() As GraphicsBlock = Nothing
                            Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, pEleGraphic, objlist)
                            If (objlist IsNot Nothing) AndAlso (objlist.Length <> 0) Then
                                For Each obj In objlist
                                    Dim wall0 As New OverObjClass
                                    wall0.obj = obj
                                    wall0.id = elem.Id.IntegerValue
                                    wall0.upHeight = Area_Up
                                    wall0.downHeight = Area_Down
                                    collist.Add(wall0)
                                    GirderAndTWallObjParam.Add(wall0)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
            For Each elem As Element In colCrossGirder
                Dim Area_Up1 As Integer = 0
                Dim Area_Down1 As Integer = 0
                ' Unlike the wall and pole helpers, this call takes the lower height before the
                ' upper one.
                Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, Area_Down1, Area_Up1)
                Dim Area_Up As Integer = CInt(Area_Up1)
                Dim Area_Down As Integer = CInt(Area_Down1)
                If IsCross(CInt(upHeight), CInt(downHeight), Area_Up, Area_Down, 0) Then
                    ' The board, xs and the girder go to IsSlantedBoardSubstractGirder, and a
                    ' False result drops the girder before any geometry is built.
                    If IsSlantedBoardSubstractGirder(curEle, xs, elem) = False Then Continue For
                    Dim objGirder As GraphicsBlock = Nothing
                    Dim ComponentLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
                    ' The girder area is built from its component line with the instance
                    ' collection colGirder; when the result is Nothing, the girder is skipped.
                    objGirder = ConstructExtensionGirderAreaObj(elem, ComponentLine, colGirder, Nothing)
                    If objGirder IsNot Nothing Then
                        Dim flagIsAnGirder As Boolean = False 'False不是梁 True是梁
                        If wallLineAndArea_dic.Count <> 0 Then
                            Dim GirderHeight As Double = 0
                            Dim lineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
                            Call MemoryProperDataClass.GetGriderHeight(m_doc, elem, 0, GirderHeight, m_app)
                            ' The quadtree narrows the walls to those whose bounds meet the girder
                            ' bounds. A wall must also overlap the girder area and pass IsAnGirder
                            ' with the wall line, the wall thickness, the girder line and the
                            ' girder height; one match is enough.
                            For Each wallId In wallLineArea_dbl.GetIdListByMBR(objGirder.DblMbr)
                                Dim wallobj As WallLineAndArea = wallLineAndArea_dic(CInt(wallId))
                                If OverlayClass.IsOverGraphy1(wallobj.AreaObj, objGirder) AndAlso IsAnGirder(wallobj.lineObj, CInt(wallobj.ply), lineObj, CInt(GirderHeight)) Then
                                    flagIsAnGirder = True
                                    Exit For
                                End If
                            Next
                        End If
                        If OverlayClass.IsOverGraphy1(CurGraphy, objGirder) = True Then
                            ' A girder flagged against a wall goes into collist with id 0, which
                            ' the summation reads as beam volume without a class lookup. The real
                            ' id is kept only in the copy added to GirderAndTWallObjParam when
                            ' isDedGirder is set.
                            If flagIsAnGirder = True Then
                                Dim objlisttmp() As GraphicsBlock = Nothing
                                Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, objGirder, objlisttmp)
                                If objlisttmp IsNot Nothing AndAlso objlisttmp.Length <> 0 Then
                                    For Each obj In objlisttmp
                                        Dim Ldm As New OverObjClass
                                        Ldm.obj = obj
                                        Ldm.id = 0
                                        Ldm.upHeight = Area_Up
                                        Ldm.downHeight = Area_Down
                                        collist.Add(Ldm)
                                        If isDedGirder = True Then
                                            Dim LdmPlace As New OverObjClass
                                            LdmPlace.obj = obj
                                            LdmPlace.id = elem.Id.IntegerValue
                                            LdmPlace.upHeight = Area_Up
                                            LdmPlace.downHeight = Area_Down
                                            GirderAndTWallObjParam.Add(LdmPlace)
                                        End If
                                    Next
                                End If
                            Else
                                ' Otherwise the pieces keep the element id, so their volume is
                                ' classified later by component class name.
                                Dim objlisttmp() As GraphicsBlock = Nothing
                                Call OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, objGirder, objlisttmp)
                                If objlisttmp IsNot Nothing AndAlso objlisttmp.Length <> 0 Then
                                    For Each obj In objlisttmp
                                        Dim Ldm As New OverObjClass
                                        Ldm.obj = obj
                                        Ldm.id = elem.Id.IntegerValue
                                        Ldm.upHeight = Area_Up
                                        Ldm.downHeight = Area_Down
                                        collist.Add(Ldm)
                                        If isDedGirder = True Then GirderAndTWallObjParam.Add(Ldm)
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' JSJ and DG pieces arrive already built and are passed unchanged to both collections.
        If colJSJParam IsNot Nothing AndAlso colJSJParam.Count <> 0 Then
            For Each jsjObj As OverObjClass In colJSJParam
                collist.Add(jsjObj)
                GirderAndTWallObjParam.Add(jsjObj)
            Next
        End If
        If colDGParam IsNot Nothing AndAlso colDGParam.Count <> 0 Then
            For Each dgObj As OverObjClass In colDGParam
                collist.Add(dgObj)
                GirderAndTWallObjParam.Add(dgObj)
            Next
        End If
        If colCrossLJY IsNot Nothing AndAlso colCrossLJY.Count <> 0 Then
            For Each elem As Element In colCrossLJY
                Dim maxHeight As Double
                Dim minHeight As Double
                LJYClass.GetLJYAbsoluteUDHeight(PubModule.m_doc, elem, maxHeight, minHeight)
                ' LJY heights are widened by 10 at each end, both for the crossing test and in the
                ' stored piece; for example, 3000 to 2800 becomes 3010 to 2790.
                If BaseGraphy.IsCross(CInt(upHeight), CInt(downHeight), CInt(maxHeight + 10), CInt(minHeight - 10), 0) Then
                    Dim MyGraphic As GraphicsBlock = Nothing
                    LJYClass.GetLJYAreaGraphy(PubModule.m_doc, elem, MyGraphic)
                    ' The whole LJY area is kept as one piece rather than being clipped to the
                    ' board.
                    If MyGraphic Is Nothing = False AndAlso OverlayClass.IsOverGraphy1(CurGraphy, MyGraphic) = True Then
                        Dim object1 As New OverObjClass With {
                            .obj = MyGraphic,
                            .id = elem.Id.IntegerValue,
                            .upHeight = CInt(maxHeight + 10),
                            .downHeight = CInt(minHeight - 10)
                        }
                        collist.Add(object1)
                    End If
                End If
            Next elem
        End If
        If collist.Count <> 0 Then '判断是否有相交物体
            '柱先
            If objPoleParam IsNot Nothing AndAlso objPoleParam.Count > 0 Then
                ' Pole pieces join only when something else crossed the board, so poles alone
                ' produce no volume.
                For Each pole0 As OverObjClass In objPoleParam
                    collist.Add(pole0)
                Next
            End If
            If collist IsNot Nothing AndAlso collist.Count > 0 Then
                Dim fushi As Collection = Nothing
                ' fushi receives the pieces returned after curobj and collist are resolved with
                ' the three name groups, and only these pieces are summed.
                GetOverObjWithoutRepeatNew(curobj, collist1, collist3, collist2, Nothing, Nothing, collist, fushi)

                If fushi Is Nothing = False AndAlso fushi.Count > 0 Then
                    For k As Integer = 1 To fushi.Count
                        Dim c As OverObjClass = CType(fushi.Item(k), OverObjClass)
                        Dim crossPly As Integer = 0
                        ' crossPly is filled by IsCross as the vertical overlap and then capped at
                        ' the board thickness; for example, 300 against a Ply of 200 gives 200.
                        If IsCross(CInt(upHeight), CInt(downHeight), c.upHeight, c.downHeight, crossPly) Then
                            If crossPly > Me.Ply Then
                                crossPly = CInt(Me.Ply)
                            End If
                            If IsDBNull(c.id) = True Then Continue For
                            If c.id = 0 Then '0表示梁
                                ' Each piece adds its plan area times crossPly; for example, an
                                ' area of 500000 with a crossPly of 200 adds 100000000.
                                GirderVol += c.obj.CalcArea * crossPly
                            Else
                                ' Classes outside these Case lists add to no total, but their id
                                ' is still recorded below.
                                Select Case MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(c.id)), m_doc, Extension_Attachment)
                                    Case LZ_BeamPlate, Z_Amplification, Z_BeamPlate, Z_DiaphragmPouch, LZ_DiaphragmPouch
                                        GirderVol += c.obj.CalcArea * crossPly
                                    Case Ribbon, LRibbon
                                        TWallVol += c.obj.CalcArea * crossPly
                                    Case LJY
                                        LJYVol += c.obj.CalcArea * crossPly
                                    Case JSJ
                                        JSJVol += c.obj.CalcArea * crossPly
                                    Case DGKan
                                        DGVol += c.obj.CalcArea * crossPly
                                End Select
                                ' Each non-zero id is recorded once under its string key, while
                                ' the id 0 beam pieces are never recorded.
                                If col3DCheckId.Contains(c.id.ToString) = False Then
                                    col3DCheckId.Add(c.id, c.id.ToString)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub
End Class
