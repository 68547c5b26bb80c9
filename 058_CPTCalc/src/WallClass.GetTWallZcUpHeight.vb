' Chooses a height for the top of a wall from the calculation mode stored for ZCBoard, using
' girders and floor boards already collected as crossing the wall. Modes "T往跃层"/"T往上层", "模式2" and
' "模式3" first filter the girders and take the bottom of the one with the largest highHeight, the
' average bottom, or the bottom of the one with the smallest highHeight. Only when no girder
' qualifies do they look at the boards, ranked by thickness in the same way. "模式5" reads a
' parameter from the level above the wall's level, and "模式6" takes the highest board top. Most
' branches fall back to the wall's own Me.upheight when nothing qualifies, and m_doc, m_app,
' Me.upheight and Me.downHeight must be set before the call.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    
    ''' <summary>
    ''' The return type is Integer, so each Double result is converted to a whole number on return;
    ''' listLevels is only read by "模式5".
    ''' </summary>
    Private Function GetTWallZcUpHeight(ByVal elem As Element, ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection, listLevels As List(Of Element)) As Integer

        ' method.mode picks the branch below; a mode matching no Case returns 0.
        Dim method As CalcMethod = GetMethodValue(ZCBoard)
        ' wallLine and ply feed the parallel and IsAnGirder tests, while WallGra is the wall's
        ' plan shape that girder and board areas must overlap.
        Dim wallLine As CadLib.GraphicsBlock = BaseGraphy.GetWallMidlineObj(elem)
        Dim ply As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, elem)
        Dim WallGra As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(elem)

        Select Case method.mode

            Case "T往跃层", "T往上层"
                ' With both collections null or empty there is no candidate at all, so the wall's
                ' own top is returned unchanged.
                If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
                    Return Me.upheight
                End If

                ' The -2147483648 sentinels let the first qualifying girder replace them, since
                ' its highHeight will exceed the starting value.
                Dim length As Double = -2147483648
                Dim nLenIndex As Integer = 0
                Dim girderMaxTime As Double = -2147483648
                If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then
                    For Each elemGirder As Element In colCrossGirder
                        ' Girders whose class name equals "基础连梁" are left out of every
                        ' girder-based mode.
                        If MemoryProperDataClass.GetComponentClassName(elemGirder, elemGirder.Document, "梁") <> "基础连梁" Then
                            Dim height As Double = 0
                            Dim highHeight As Double = 0
                            Dim girder As CadLib.GraphicsBlock = GriderClass.GetGirderLine(elemGirder)
                            ' GetGriderHeight fills highHeight and height by reference: height is
                            ' used by the IsAnGirder test and highHeight ranks the girders.
                            MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, highHeight, height, m_app)

                            ' Girders not parallel to the wall midline are skipped, as are those
                            ' for which IsAnGirder returns True given the wall line, wall
                            ' thickness and girder height.
                            If Not LayerObjectClass.IsParallelObj(girder, wallLine) Then Continue For
                            If BaseGraphy.IsAnGirder(wallLine, ply, girder, height) Then Continue For

                            Dim upHeight = 0.0
                            Dim downHeight = 0.0


                            ' This helper takes downHeight before upHeight, unlike the board
                            ' helper further down; swapping them would invert the range passed to
                            ' IsCross.
                            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elemGirder, downHeight, upHeight)

                            ' The wall's bottom/top pair and the girder's pair go to IsCross;
                            ' girders failing it are skipped.
                            If Not BaseGraphy.IsCross(Me.upheight, Me.downHeight, upHeight, downHeight) Then Continue For

                            Dim GirderGra As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elemGirder)

                            If GirderGra Is Nothing Then Continue For
                            ' Only girders whose constructed area overlaps the wall's plan shape
                            ' count.
                            If Not OverlayClass.IsOverGraphy1(WallGra, GirderGra) Then Continue For
                            ' Strict comparison keeps the earlier girder on ties. Example: girders
                            ' with highHeight 500 (bottom 2800) then 600 (bottom 2700) give length
                            ' 2700.
                            If highHeight > girderMaxTime Then
                                length = downHeight
                                girderMaxTime = highHeight
                            End If
                            ' Every girder passing the filters is counted, not just the winner, so
                            ' any qualifying girder means the boards are never examined.
                            nLenIndex += 1
                        End If
                    Next
                End If
                If nLenIndex > 0 Then
                    Return length
                End If
                '----板与洞口 start----
                girderMaxTime = -2147483648
                ' time tracks the thickest board so far; length still holds its sentinel because
                ' no girder qualified.
                Dim time As Double = -2147483648
                Dim bPlyRoomWallArea As CadLib.GraphicsBlock = Nothing
                Dim roomIndex As Integer = 0

                If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0 Then
                    For Each elemBoard As Element In colCrossFloor
                        Dim upHeight = 0.0
                        Dim downHeight = 0.0

                        ' The board helper fills upHeight before downHeight.
                        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elemBoard, upHeight, downHeight)

                        If Not BaseGraphy.IsCross(Me.upheight, Me.downHeight, upHeight, downHeight) Then Continue For
                        bPlyRoomWallArea = BaseGraphy.GetBoardBottomAreaObj(elemBoard)
                        If bPlyRoomWallArea Is Nothing Then Continue For
                        If Not OverlayClass.IsOverGraphy1(WallGra, bPlyRoomWallArea) Then Continue For

                        Dim XS As Double = BoardClass.GetBoardXS(m_doc, m_app, elemBoard, False)
                        Dim boardPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elemBoard)
                        Dim height As Double = 0
                        ' When XS is 1 within 1e-5 the board's bottom is used directly; otherwise
                        ' the mid height minus half of boardPly/XS. Example: bottom 2900, top
                        ' 3100, ply 120, XS 2 gives 3000 - 30 = 2970.
                        If Math.Abs(XS - 1) < 0.00001 Then
                            height = downHeight
                        Else
                            height = (downHeight + upHeight) / 2 - boardPly / XS / 2
                        End If


                        ' The thickest qualifying board supplies the result; ties keep the earlier
                        ' board.
                        If boardPly > time Then
                            length = height
                            time = boardPly
                        End If
                        roomIndex += 1

                    Next
                End If
                If roomIndex > 0 Then
                    Return length
                End If
                ' Reached only when no board passed the filters, so the wall's own top is
                ' returned.
                If roomIndex = 0 Then
                    Return Me.upheight
                End If
                '----板与洞口 end----

            Case "模式2"
                If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
                    Return Me.upheight
                End If

                ' "模式2" averages instead of picking one candidate. Example: two qualifying girders
                ' with bottoms 2700 and 2900 return 2800.
                Dim sumHeight As Double = 0
                Dim nLenIndex As Integer = 0
                If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then
                    For Each elemGirder As Element In colCrossGirder
                        If MemoryProperDataClass.GetComponentClassName(elemGirder, elemGirder.Document, "梁") <> "基础连梁" Then
                            Dim height As Double = 0
                            Dim girder As CadLib.GraphicsBlock = GriderClass.GetGirderLine(elemGirder)
                            ' A literal 0 is passed for the first height argument, so only height
                            ' is read back here.
                            MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, 0, height, m_app)

                            If Not LayerObjectClass.IsParallelObj(girder, wallLine) Then Continue For
                            If BaseGraphy.IsAnGirder(wallLine, ply, girder, height) Then Continue For

                            Dim upHeight = 0.0
                            Dim downHeight = 0.0

                            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elemGirder, downHeight, upHeight)

                            If Not BaseGraphy.IsCross(Me.upheight, Me.downHeight, upHeight, downHeight) Then Continue For

                            Dim GirderGra As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elemGirder)

                            If GirderGra Is Nothing Then Continue For
                            If Not OverlayClass.IsOverGraphy1(WallGra, GirderGra) Then Continue For
                            nLenIndex += 1
                            ' Each qualifying girder adds its bottom; the count divides the sum
                            ' below.
                            sumHeight += downHeight
                        End If
                    Next
                End If
                If nLenIndex > 0 Then
                    Return sumHeight / nLenIndex
                End If

                Dim bPlyRoomWallArea As CadLib.GraphicsBlock = Nothing
                ' Boards are averaged the same way, using the same XS-based height as the first
                ' mode.
                Dim sumBoardHeight As Double = 0
                Dim roomIndex As Integer = 0

                If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0 Then
                    For Each elemBoard As Element In colCrossFloor
                        Dim upHeight = 0.0
                        Dim downHeight = 0.0

                        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elemBoard, upHeight, downHeight)

                        If Not BaseGraphy.IsCross(Me.upheight, Me.downHeight, upHeight, downHeight) Then Continue For
                        bPlyRoomWallArea = BaseGraphy.GetBoardBottomAreaObj(elemBoard)
                        If bPlyRoomWallArea Is Nothing Then Continue For
                        If Not OverlayClass.IsOverGraphy1(WallGra, bPlyRoomWallArea) Then Continue For

                        Dim XS As Double = BoardClass.GetBoardXS(m_doc, m_app, elemBoard, False)
                        Dim boardPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elemBoard)
                        Dim height As Double = 0
                        If Math.Abs(XS - 1) < 0.00001 Then
                            height = downHeight
                        Else
                            height = (downHeight + upHeight) / 2 - boardPly / XS / 2
                        End If

                        roomIndex += 1
                        ' Every qualifying board contributes, whatever its thickness.
                        sumBoardHeight += height
                    Next
                End If
                If roomIndex > 0 Then
                    Return sumBoardHeight / roomIndex
                End If
                If roomIndex = 0 Then
                    Return Me.upheight
                End If

            Case "模式3"
                If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
                    Return Me.upheight
                End If

                ' The 2147483647 sentinels let the first qualifying girder fall below them.
                Dim length As Double = 2147483647
                Dim girderMinTime As Double = 2147483647
                Dim nLenIndex As Integer = 0
                If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then
                    For Each elemGirder As Element In colCrossGirder
                        If MemoryProperDataClass.GetComponentClassName(elemGirder, elemGirder.Document, "梁") <> "基础连梁" Then
                            Dim height As Double = 0
                            Dim highHeight As Double = 0
                            Dim girder As CadLib.GraphicsBlock = GriderClass.GetGirderLine(elemGirder)
                            MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, highHeight, height, m_app)

                            If Not LayerObjectClass.IsParallelObj(girder, wallLine) Then Continue For
                            If BaseGraphy.IsAnGirder(wallLine, ply, girder, height) Then Continue For

                            Dim upHeight = 0.0
                            Dim downHeight = 0.0

                            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elemGirder, downHeight, upHeight)

                            If Not BaseGraphy.IsCross(Me.upheight, Me.downHeight, upHeight, downHeight) Then Continue For

                            Dim GirderGra As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elemGirder)

                            If GirderGra Is Nothing Then Continue For
                            If Not OverlayClass.IsOverGraphy1(WallGra, GirderGra) Then Continue For
                            ' The girder with the smallest highHeight wins; ties keep the earlier
                            ' one.
                            If highHeight < girderMinTime Then
                                length = downHeight
                                girderMinTime = highHeight
                            End If
                            nLenIndex += 1
                        End If
                    Next
                End If
                If nLenIndex > 0 Then
                    Return length
                End If

                girderMinTime = 2147483647
                ' boardLength starts at Double.MaxValue and is replaced by the first board whose
                ' ply is below girderMinTime.
                Dim boardLength As Double = Double.MaxValue
                Dim roomIndex As Integer = 0

                If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0 Then
                    Dim bPlyRoomWallArea As CadLib.GraphicsBlock = Nothing
                    For Each elemBoard As Element In colCrossFloor
                        Dim upHeight = 0.0
                        Dim downHeight = 0.0

                        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elemBoard, upHeight, downHeight)

                        If Not BaseGraphy.IsCross(Me.upheight, Me.downHeight, upHeight, downHeight) Then Continue For
                        bPlyRoomWallArea = BaseGraphy.GetBoardBottomAreaObj(elemBoard)
                        If bPlyRoomWallArea Is Nothing Then Continue For
                        If Not OverlayClass.IsOverGraphy1(WallGra, bPlyRoomWallArea) Then Continue For

                        Dim XS As Double = BoardClass.GetBoardXS(m_doc, m_app, elemBoard, False)
                        Dim boardPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elemBoard)
                        Dim height As Double = 0
                        If Math.Abs(XS - 1) < 0.00001 Then
                            height = downHeight
                        Else
                            height = (downHeight + upHeight) / 2 - boardPly / XS / 2
                        End If

                        ' The thinnest qualifying board supplies the result here, the mirror of
                        ' the first mode.
                        If boardPly < girderMinTime Then
                            boardLength = height
                            girderMinTime = boardPly
                        End If
                        roomIndex += 1
                    Next
                End If
                If roomIndex > 0 Then
                    Return boardLength
                End If
                If roomIndex = 0 Then
                    Return Me.upheight
                End If

            Case "模式4"
                ' "模式4" ignores girders and boards and returns the wall's own top.
                Return Me.upheight

            Case "模式5"
                ' The wall's level comes from its LevelId.
                Dim curLevel As Element = m_doc.GetElement(elem.LevelId)
                Dim upperLevel As Element = Nothing
                ' GetLowerUpperLevel fills upperLevel by reference, searching listLevels.
                Elevation.GetLowerUpperLevel(m_doc, curLevel, listLevels, Nothing, upperLevel)
                ' The same Id back means no higher level was found, so the wall's own top is
                ' returned.
                If upperLevel.Id.IntegerValue = curLevel.Id.IntegerValue Then
                    Return Me.upheight
                End If
                ' The parameter is read in Revit's internal feet and multiplied by 304.8 to give
                ' millimetres.
                Return upperLevel.Parameter(CType(-1007102, BuiltInParameter)).AsDouble() * 304.8

            Case "模式6"
                ' "模式6" looks only at boards; girders are ignored.
                If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
                    Return Me.upheight
                End If

                Dim maxHeight As Double = Double.MinValue
                Dim bPlyRoomWallArea As CadLib.GraphicsBlock = Nothing
                Dim roomIndex As Integer = 0

                For Each elemBoard As Element In colCrossFloor
                    Dim upHeight As Double = 0
                    Dim downHeight As Double = 0

                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elemBoard, upHeight, downHeight)

                    If Not BaseGraphy.IsCross(Me.upheight, Me.downHeight, upHeight, downHeight) Then Continue For
                    bPlyRoomWallArea = BaseGraphy.GetBoardBottomAreaObj(elemBoard)
                    If bPlyRoomWallArea Is Nothing Then Continue For
                    If Not OverlayClass.IsOverGraphy1(WallGra, bPlyRoomWallArea) Then Continue For

                    Dim XS As Double = BoardClass.GetBoardXS(m_doc, m_app, elemBoard, False)
                    Dim boardPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elemBoard)
                    Dim height As Double = 0
                    ' Unlike the other modes this uses the board top: with XS near 1 the top
                    ' itself, otherwise mid height plus half of boardPly/XS. Example: bottom 2900,
                    ' top 3100, ply 120, XS 2 gives 3030.
                    If Math.Abs(XS - 1) < 0.00001 Then
                        height = upHeight
                    Else
                        height = (downHeight + upHeight) / 2 + boardPly / XS / 2
                    End If

                    ' maxHeight starts below any real height, so the first qualifying board
                    ' always replaces it.
                    If height > maxHeight Then
                        maxHeight = height
                    End If
                    ' roomIndex only records whether any board qualified.
                    roomIndex += 1
                Next
                If roomIndex = 0 Then
                    Return Me.upheight
                End If
                ' The highest board top among the qualifying boards is returned.
                Return maxHeight

            Case Else
                ' An unrecognised mode yields 0 rather than the wall's top.
                Return 0
        End Select

    End Function


End Class
