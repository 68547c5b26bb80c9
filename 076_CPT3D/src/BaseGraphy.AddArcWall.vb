' Builds the 3D solids and faces for a curved wall where it passes one arc element stored in the
' CAD object table, identified by dfno and dfid. The method first checks that the wall arc and the
' element share a centre and radius and that the element lies on the wall arc. It then draws the
' plain wall from startang up to the element. Next it draws wall pieces around the element
' according to its graphic type, sized from the per-type integers in arc_Info. Finally it moves
' the ByRef startang past the element, so a caller can continue the wall from there. Heights are
' the second coordinate of every vertex, and plan X and Y go to the first and third.
Imports CadLib
Imports Func

Partial Public Class BaseGraphy

    ''' <summary>
    ''' startang is read as the wall's current start and, on the paths that reach the end of the
    ''' Select, is overwritten with the element's far angle. Every early Exit Sub leaves startang
    ''' with whatever value it holds at that point. wply is used as the wall thickness, dheight as
    ''' the wall's base above floorHeight and wheight as its height. floorHeight and floorNum are
    ''' class members shared with the rest of BaseGraphy.
    ''' </summary>
    Private Sub AddArcWall(ByVal originpt As PointDouble, ByVal radius As Double, ByRef startang As Double, ByRef endang As Double, _
                              ByVal dfno As Integer, ByVal dfid As Integer, ByVal wply As Integer, ByVal dheight As Integer, ByVal wheight As Integer, ByVal moveWidth As Integer)
        ' Rec is filled by GetRecByfid further down, and only on the same-centre path; its type
        ' drives both layerType and the arc_Info lookup.
        Dim Rec As New GraphyRec
        Dim GraphyBlock As CadLib.GraphicsBlock
        GraphyBlock = PubModule.CadObj.GetObjValue(dfno, dfid)
        ' Polyline blocks are left to other code. Only an arc block gets past this point, because
        ' the next line treats the same object as an ArcBlock.
        If TypeOf (GraphyBlock) Is PolyLineBlock Then Exit Sub
        Dim drawBlock As ArcBlock = PubModule.CadObj.GetObjValue(dfno, dfid)

        ' The element's centre and radius are recovered from its bounding rectangle DblMbr rather
        ' than read from the block, so they carry whatever rounding that rectangle has.
        Dim oorg As PointDouble = ComponentMath.GetOriginPtByMbr(drawBlock.DblMbr)
        Dim orad As Double = ComponentMath.GetRadiusByMbr(drawBlock.DblMbr)

        ' The block's angles are mirrored as 360 minus the angle, and start and end are swapped,
        ' before the overlap test. The same convention is used for drw_endang and drw_startang
        ' below.
        If Not ComponentMath.IsArcAtArc(originpt, radius, startang, endang, oorg, orad, 360 - drawBlock.EndAng, 360 - drawBlock.StartAng) Then Exit Sub
        Dim layerType As Int32

        ' The element is handled only when its centre matches the wall's and the radii differ by
        ' less than 0.5. Otherwise nothing is drawn and startang is left as passed in.
        If (ComponentMath.IsSamePoint(originpt, oorg) And Math.Abs(radius - orad) < 0.5) Then
            Dim drw_startang, drw_endang, arHeight, arWidth, arc_bottom As Double

            ' Mirroring reverses the sweep, so the block's EndAng becomes the lower bound. For
            ' example, a block with StartAng 30 and EndAng 60 gives drw_endang 300 and
            ' drw_startang 330. Both values go through Getang before they are compared.
            drw_endang = 360 - drawBlock.EndAng
            Getang(drw_endang)
            drw_startang = 360 - drawBlock.StartAng
            Getang(drw_startang)
            ' With a zero-length wall sweep there is nothing to draw, and the method leaves before
            ' any record lookup.
            If startang = endang Then Exit Sub
            ' getCrossAngle gets all four angles before the wrap-around below, so the order of
            ' these calls matters.
            getCrossAngle(startang, endang, drw_endang, drw_startang)
            ' The next two lines make startang <= drw_endang <= drw_startang by adding whole
            ' turns. For example, with startang 350, drw_endang 10 and drw_startang 40, drw_endang
            ' becomes 370 and drw_startang becomes 400.
            If drw_endang < startang Then drw_endang += 360
            If drw_startang < drw_endang Then drw_startang += 360
            PubModule.CadObj.GetRecByfid(dfno, dfid, Rec)
            layerType = CInt(Func.MemoryProperDataClass.GetGraphyType(Rec.type))

            ' These four type values end the method here, before anything is drawn, so their
            ' entries in the Case list below are never reached.
            If layerType = 64 Or layerType = 65 Or layerType = 66 Or layerType = 67 Then Exit Sub


            ' arc_bottom comes back from GetWallInfo and is used below as the element's bottom
            ' height above floorHeight. The per-type offsets from arc_Info are added to it.
            GetWallInfo(dfno, dfid, floorNum, arHeight, arWidth, arc_bottom, Nothing, Nothing)

            Dim arc_Info() As Integer
            Dim arHeight2 As Integer
            Dim h As Double
            arc_Info = Nothing
            ' arc_Info holds the per-type size integers; which index means what depends on
            ' layerType, as the Select below shows.
            Func.MemoryProperDataClass.GetMapInfoSize(Func.MemoryProperDataClass.GetPubId(Rec.type), arc_Info)
            ' This is the plain wall from the current start up to the element, at full height
            ' wheight, starting at floorHeight + dheight. For example, with startang 280 and
            ' drw_endang 300, it is a 20-degree solid. It is skipped when the element starts
            ' exactly at startang.
            If startang <> drw_endang Then PubModule.Cad3D.AddArcSolidOnY(originpt.X, originpt.Y, radius, wply, wheight, startang, drw_endang, floorHeight + dheight)
            ' Each branch fills the wall between drw_endang and drw_startang around the element. A
            ' type not listed draws only the solid above, and startang is still advanced at the
            ' end.
            Select Case layerType

                Case 23, 25, 28, 46, 47, 58, 59, 60, 61, 62, 63, 64, 65, 66, 67
                    Select Case layerType
                        Case 23, 25, 28
                            ' The element's height, arHeight2, is taken from a different arc_Info
                            ' slot per type. Some types also raise arc_bottom by another slot.
                            arHeight2 = arc_Info(1)
                        Case 46, 47, 58, 59, 61, 62
                            arHeight2 = arc_Info(6)
                            arc_bottom += arc_Info(10)
                        Case 60
                            arHeight2 = arc_Info(5)
                            arc_bottom += arc_Info(9)
                        Case 63
                            arHeight2 = arc_Info(7)
                            arc_bottom += arc_Info(11)
                    End Select

                    ' h is the wall height left below the element. When the element sits at or
                    ' below the wall base, no lower solid is made.
                    h = arc_bottom - dheight
                    If h > 0 Then
                        PubModule.Cad3D.AddArcSolidOnY(originpt.X, originpt.Y, radius, wply, h, drw_endang, drw_startang, floorHeight + dheight)
                    End If
                    ' The upper solid runs from the element's top to the wall top. For example,
                    ' with dheight 0, wheight 3000, arc_bottom 900 and arHeight2 1500, the lower
                    ' solid is 900 high and the upper one is 600 high at floorHeight + 2400. When
                    ' the element reaches exactly to the wall top, h is 0.
                    If arc_bottom + arHeight2 <= dheight + wheight Then
                        h = dheight + wheight - arc_bottom - arHeight2
                        PubModule.Cad3D.AddArcSolidOnY(originpt.X, originpt.Y, radius, wply, h, drw_endang, drw_startang, floorHeight + arc_bottom + arHeight2)
                    End If

                ' These types get a semicircular top above a straight-sided lower part. The curve
                ' and the wall above it are built face by face with AddPolygon instead of as an
                ' arc solid.
                Case 24, 27
                    h = arc_bottom - dheight
                    If h > 0 Then
                        PubModule.Cad3D.AddArcSolidOnY(originpt.X, originpt.Y, radius, wply, h, drw_endang, drw_startang, floorHeight + dheight)
                    End If
                    arHeight2 = arc_Info(1)
                    ' The curved top is built only when its springing height, arc_bottom +
                    ' arc_Info(1), lies below the wall top.
                    If arc_bottom + arHeight2 < dheight + wheight Then
                        If TypeOf drawBlock Is ArcBlock Then
                            Dim oldArByLine As ArcBlock = drawBlock
                            Dim arP2(), PL(1), PR(1) As PointDouble
                            ' arP2 receives two points from the element's arc between drw_endang
                            ' and drw_startang. The curve is laid along the line through them.
                            ComponentMath.GetArcTowPs(oorg, orad, drw_endang, drw_startang, arP2)
                            Dim PL2(1), PR2(1) As PointDouble
                            '½»²æµã
                            PL(0) = arP2(0)
                            PL(1) = arP2(1)
                            ' PL is the line through the two points, shifted sideways by half the
                            ' wall thickness; PR below is shifted the other way. Together they
                            ' give the two faces of the wall.
                            ComponentMath.MoveByCross(PL(0), PL(1), wply / 2)
                            PL2(0) = PL(0)
                            PL2(1) = PL(1)
                            '½»²æµã
                            PR(0) = arP2(0)
                            PR(1) = arP2(1)
                            ComponentMath.MoveByCross(PR(0), PR(1), -wply / 2)
                            PR2(0) = PR(0)
                            PR2(1) = PR(1)
                            Dim ppData1, ppData2 As Double()
                            Dim nLineAngle As Double
                            Dim nDivisor As Int32
                            Dim pExtendPt As PointDouble
                            Dim oheight As Double
                            ' nDivisor, taken from arc_Info(0), is both the distance covered along
                            ' the line and the diameter of the semicircle.
                            nDivisor = arc_Info(0)
                            ' The array has upper bound 62, so it holds 63 values: 21 points
                            ' stored as X, height, Y triples. Point i starts at index i * 3.
                            ReDim ppData1(20 * 3 + 2)
                            ppData1(0) = PL(0).X
                            ' Springing height of the arch: arc_Info(1) above the element's
                            ' bottom, plus floorHeight.
                            ppData1(1) = arc_bottom + arc_Info(1) + floorHeight
                            ppData1(2) = PL(0).Y
                            For i = 1 To 19
                                nLineAngle = ComponentMath.GetLineAngle(PL(1), PL(0))
                                ' Point i lies i/20 of nDivisor along the line from PL(0).
                                pExtendPt = ComponentMath.GetExtendPt(PL(0), nLineAngle, i / 20 * nDivisor)
                                ' This is the height of a semicircle of diameter nDivisor above
                                ' its chord. For example, with nDivisor 1000 and i = 5, the offset
                                ' from the middle is 250 and the height is sqrt(250000 - 62500),
                                ' about 433. It peaks at 500 when i = 10.
                                oheight = Math.Sqrt(nDivisor / 2 * nDivisor / 2 - Math.Abs((i / 20 - 0.5) * nDivisor) * Math.Abs((i / 20 - 0.5) * nDivisor))
                                ppData1(i * 3) = pExtendPt.X
                                ppData1(i * 3 + 1) = oheight + arc_bottom + arc_Info(1) + floorHeight
                                ppData1(i * 3 + 2) = pExtendPt.Y
                            Next

                            ' The last point is placed at PL(1) itself, at springing height,
                            ' rather than by the distance formula.
                            ppData1(20 * 3) = PL(1).X
                            ppData1(20 * 3 + 1) = arc_bottom + arc_Info(1) + floorHeight
                            ppData1(20 * 3 + 2) = PL(1).Y

                            ' ppData2 repeats the same 21-point curve along the PR face.
                            ReDim ppData2(20 * 3 + 2)
                            ppData2(0) = PR(0).X
                            ppData2(1) = arc_bottom + arc_Info(1) + floorHeight
                            ppData2(2) = PR(0).Y
                            For i = 1 To 19
                                nLineAngle = ComponentMath.GetLineAngle(PR(1), PR(0))
                                pExtendPt = ComponentMath.GetExtendPt(PR(0), nLineAngle, i / 20 * nDivisor)
                                oheight = Math.Sqrt(nDivisor / 2 * nDivisor / 2 - Math.Abs((i / 20 - 0.5) * nDivisor) * Math.Abs((i / 20 - 0.5) * nDivisor))
                                ppData2(i * 3) = pExtendPt.X
                                ppData2(i * 3 + 1) = oheight + arc_bottom + arc_Info(1) + floorHeight
                                ppData2(i * 3 + 2) = pExtendPt.Y
                            Next

                            ppData2(20 * 3) = PR(1).X
                            ppData2(20 * 3 + 1) = arc_bottom + arc_Info(1) + floorHeight
                            ppData2(20 * 3 + 2) = PR(1).Y
                            Dim f4(11) As Double
                            ' Each of the 20 segments gets four quads, which together form a band
                            ' 10 units thick lying over the curve. The quads are its upper
                            ' surface, its underside and a side face on each wall face.
                            For i = 0 To 19
                                ReDim f4(11)

                                ' This is the upper surface of the band, lifted by 10 above the
                                ' curve points.
                                f4(0) = ppData1(i * 3)
                                f4(1) = ppData1(i * 3 + 1) + 10
                                f4(2) = ppData1(i * 3 + 2)

                                f4(3) = ppData1((i + 1) * 3)
                                f4(4) = ppData1((i + 1) * 3 + 1) + 10
                                f4(5) = ppData1((i + 1) * 3 + 2)

                                f4(6) = ppData2((i + 1) * 3)
                                f4(7) = ppData2((i + 1) * 3 + 1) + 10
                                f4(8) = ppData2((i + 1) * 3 + 2)

                                f4(9) = ppData2(i * 3)
                                f4(10) = ppData2(i * 3 + 1) + 10
                                f4(11) = ppData2(i * 3 + 2)

                                PubModule.Cad3D.AddPolygon(f4, -1, False)

                                ' The underside uses the same corners at curve height, listed in
                                ' reverse order from the upper surface.
                                f4(0) = ppData2(i * 3)
                                f4(1) = ppData2(i * 3 + 1)
                                f4(2) = ppData2(i * 3 + 2)

                                f4(3) = ppData2((i + 1) * 3)
                                f4(4) = ppData2((i + 1) * 3 + 1)
                                f4(5) = ppData2((i + 1) * 3 + 2)

                                f4(6) = ppData1((i + 1) * 3)
                                f4(7) = ppData1((i + 1) * 3 + 1)
                                f4(8) = ppData1((i + 1) * 3 + 2)

                                f4(9) = ppData1(i * 3)
                                f4(10) = ppData1(i * 3 + 1)
                                f4(11) = ppData1(i * 3 + 2)

                                PubModule.Cad3D.AddPolygon(f4, -1, False)

                                ' This is the side of the band on the PL face, from the curve up
                                ' to the curve plus 10.
                                f4(0) = ppData1(i * 3)
                                f4(1) = ppData1(i * 3 + 1)
                                f4(2) = ppData1(i * 3 + 2)

                                f4(3) = ppData1((i + 1) * 3)
                                f4(4) = ppData1((i + 1) * 3 + 1)
                                f4(5) = ppData1((i + 1) * 3 + 2)

                                f4(6) = ppData1((i + 1) * 3)
                                f4(7) = ppData1((i + 1) * 3 + 1) + 10
                                f4(8) = ppData1((i + 1) * 3 + 2)

                                f4(9) = ppData1(i * 3)
                                f4(10) = ppData1(i * 3 + 1) + 10
                                f4(11) = ppData1(i * 3 + 2)

                                PubModule.Cad3D.AddPolygon(f4, -1, False)


                                ' This is the matching side of the band on the PR face.
                                f4(0) = ppData2(i * 3)
                                f4(1) = ppData2(i * 3 + 1) + 10
                                f4(2) = ppData2(i * 3 + 2)

                                f4(3) = ppData2((i + 1) * 3)
                                f4(4) = ppData2((i + 1) * 3 + 1) + 10
                                f4(5) = ppData2((i + 1) * 3 + 2)

                                f4(6) = ppData2((i + 1) * 3)
                                f4(7) = ppData2((i + 1) * 3 + 1)
                                f4(8) = ppData2((i + 1) * 3 + 2)

                                f4(9) = ppData2(i * 3)
                                f4(10) = ppData2(i * 3 + 1)
                                f4(11) = ppData2(i * 3 + 2)

                                PubModule.Cad3D.AddPolygon(f4, -1, False)
                            Next

                            ' This test compares against wheight alone, without dheight. Leaving
                            ' here also skips the startang update below, so the caller's startang
                            ' is not moved past the element.
                            If (arc_bottom + arc_Info(1)) > wheight Then Exit Sub
                            For i = 0 To 19
                                ReDim f4(11)
                                ' A segment whose two ends are both above the wall top gets no
                                ' fill. A segment with at least one end at or below the wall top
                                ' is filled all the way up to wheight + floorHeight.
                                If ppData1(i * 3 + 1) > wheight + floorHeight And ppData1((i + 1) * 3 + 1) > wheight + floorHeight Then
                                Else
                                    ' This is the horizontal face at wall-top level spanning the
                                    ' wall thickness over this segment.
                                    f4(0) = ppData1(i * 3)
                                    f4(1) = wheight + floorHeight
                                    f4(2) = ppData1(i * 3 + 2)

                                    f4(3) = ppData1((i + 1) * 3)
                                    f4(4) = wheight + floorHeight
                                    f4(5) = ppData1((i + 1) * 3 + 2)

                                    f4(6) = ppData2((i + 1) * 3)
                                    f4(7) = wheight + floorHeight
                                    f4(8) = ppData2((i + 1) * 3 + 2)


                                    f4(9) = ppData2(i * 3)
                                    f4(10) = wheight + floorHeight
                                    f4(11) = ppData2(i * 3 + 2)

                                    PubModule.Cad3D.AddPolygon(f4, -1, False)


                                    ' This is the PL face, from the curve up to the wall top.
                                    f4(0) = ppData1(i * 3)
                                    f4(1) = ppData1(i * 3 + 1)
                                    f4(2) = ppData1(i * 3 + 2)

                                    f4(3) = ppData1((i + 1) * 3)
                                    f4(4) = ppData1((i + 1) * 3 + 1)
                                    f4(5) = ppData1((i + 1) * 3 + 2)

                                    f4(6) = ppData1((i + 1) * 3)
                                    f4(7) = wheight + floorHeight
                                    f4(8) = ppData1((i + 1) * 3 + 2)

                                    f4(9) = ppData1(i * 3)
                                    f4(10) = wheight + floorHeight
                                    f4(11) = ppData1(i * 3 + 2)

                                    PubModule.Cad3D.AddPolygon(f4, -1, False)

                                    ' This is the PR face, from the curve up to the wall top.
                                    f4(0) = ppData2(i * 3)
                                    f4(1) = wheight + floorHeight
                                    f4(2) = ppData2(i * 3 + 2)

                                    f4(3) = ppData2((i + 1) * 3)
                                    f4(4) = wheight + floorHeight
                                    f4(5) = ppData2((i + 1) * 3 + 2)

                                    f4(6) = ppData2((i + 1) * 3)
                                    f4(7) = ppData2((i + 1) * 3 + 1)
                                    f4(8) = ppData2((i + 1) * 3 + 2)

                                    f4(9) = ppData2(i * 3)
                                    f4(10) = ppData2(i * 3 + 1)
                                    f4(11) = ppData2(i * 3 + 2)

                                    PubModule.Cad3D.AddPolygon(f4, -1, False)
                                End If
                            Next

                            ' This end cap closes the wall thickness at the first point, from
                            ' springing height up to the wall top.
                            f4(0) = ppData1(0)
                            f4(1) = ppData1(1)
                            f4(2) = ppData1(2)

                            f4(3) = ppData1(0)
                            f4(4) = wheight + floorHeight
                            f4(5) = ppData1(2)

                            f4(6) = ppData2(0)
                            f4(7) = wheight + floorHeight
                            f4(8) = ppData2(2)

                            f4(9) = ppData2(0)
                            f4(10) = ppData2(1)
                            f4(11) = ppData2(2)

                            PubModule.Cad3D.AddPolygon(f4, -1, False)

                            ' Length - 3 to Length - 1 address point 20, so this cap closes the
                            ' far end of the curve.
                            f4(0) = ppData2(ppData2.Length - 3)
                            f4(1) = ppData2(ppData2.Length - 2)
                            f4(2) = ppData2(ppData2.Length - 1)

                            f4(3) = ppData2(ppData2.Length - 3)
                            f4(4) = wheight + floorHeight
                            f4(5) = ppData2(ppData2.Length - 1)

                            f4(6) = ppData1(ppData1.Length - 3)
                            f4(7) = wheight + floorHeight
                            f4(8) = ppData1(ppData1.Length - 1)

                            f4(9) = ppData1(ppData1.Length - 3)
                            f4(10) = ppData1(ppData1.Length - 2)
                            f4(11) = ppData1(ppData1.Length - 1)

                            PubModule.Cad3D.AddPolygon(f4, -1, False)
                        End If
                    End If
                    ' The caller's next wall piece starts after the element.
                    startang = drw_startang
                ' These types get a full circle of diameter arc_Info(0). Its upper half is capped
                ' by wall up to the wall top and its lower half by wall down to floorHeight.
                Case 26, 29

                    If TypeOf drawBlock Is ArcBlock Then
                        Dim oldArByLine As ArcBlock = drawBlock
                        Dim arP2(), PL(1), PR(1) As PointDouble
                        ComponentMath.GetArcTowPs(oorg, orad, drw_endang, drw_startang, arP2)

                        ' dheight is a ByVal parameter, so this changes only the local copy. From
                        ' here on in this branch it is the circle's diameter, not the wall base.
                        dheight = arc_Info(0)
                        Dim PL2(1), PR2(1) As PointDouble
                        '½»²æµã
                        PL(0) = arP2(0)
                        PL(1) = arP2(1)
                        ComponentMath.MoveByCross(PL(0), PL(1), wply / 2)
                        PL2(0) = PL(0)
                        PL2(1) = PL(1)
                        '½»²æµã
                        PR(0) = arP2(0)
                        PR(1) = arP2(1)
                        ComponentMath.MoveByCross(PR(0), PR(1), -wply / 2)
                        PR2(0) = PR(0)
                        PR2(1) = PR(1)
                        Dim ppData1, ppData2 As Double()
                        Dim nLineAngle As Double
                        Dim nDivisor As Int32
                        Dim pExtendPt As PointDouble
                        Dim oheight As Double
                        nDivisor = arc_Info(0)
                        ReDim ppData1(20 * 3 + 2)
                        ppData1(0) = PL(0).X
                        ' The circle's centre height is arc_bottom + dheight / 2 above
                        ' floorHeight. Point 0 sits on it, at the start of the PL line.
                        ppData1(1) = arc_bottom + dheight / 2 + floorHeight
                        ppData1(2) = PL(0).Y
                        For i = 1 To 10
                            nLineAngle = ComponentMath.GetLineAngle(PL(1), PL(0))
                            pExtendPt = ComponentMath.GetExtendPt(PL(0), nLineAngle, i / 10 * nDivisor)
                            ' Steps are tenths here, so points 1 to 10 cover the whole diameter.
                            ' For example, with nDivisor 1000 and i = 1, the offset is 400 and
                            ' oheight is 300.
                            oheight = Math.Sqrt(nDivisor / 2 * nDivisor / 2 - Math.Abs((i / 10 - 0.5) * nDivisor) * Math.Abs((i / 10 - 0.5) * nDivisor))
                            ppData1(i * 3) = pExtendPt.X
                            ppData1(i * 3 + 1) = oheight + arc_bottom + dheight / 2 + floorHeight
                            ppData1(i * 3 + 2) = pExtendPt.Y
                            ' The lower-half point for step i is written from the end of the array
                            ' as point 21 - i, at centre minus oheight. For example, i = 1 fills
                            ' point 20 and i = 10 fills point 11. Points 10 and 11 therefore
                            ' coincide at the far end, at centre height.
                            ppData1(ppData1.Length - 1 - (i - 1) * 3) = pExtendPt.Y
                            ppData1(ppData1.Length - 1 - (i - 1) * 3 - 1) = arc_bottom + dheight / 2 - oheight + floorHeight
                            ppData1(ppData1.Length - 1 - (i - 1) * 3 - 2) = pExtendPt.X
                        Next

                        ReDim ppData2(20 * 3 + 2)
                        ppData2(0) = PR(0).X
                        ppData2(1) = arc_bottom + dheight / 2 + floorHeight
                        ppData2(2) = PR(0).Y
                        For i = 1 To 10
                            nLineAngle = ComponentMath.GetLineAngle(PR(1), PR(0))
                            pExtendPt = ComponentMath.GetExtendPt(PR(0), nLineAngle, i / 10 * nDivisor)
                            oheight = Math.Sqrt(nDivisor / 2 * nDivisor / 2 - Math.Abs((i / 10 - 0.5) * nDivisor) * Math.Abs((i / 10 - 0.5) * nDivisor))
                            ppData2(i * 3) = pExtendPt.X
                            ppData2(i * 3 + 1) = oheight + arc_bottom + dheight / 2 + floorHeight
                            ppData2(i * 3 + 2) = pExtendPt.Y
                            ' ppData2 is indexed with ppData1.Length. Both arrays hold 63 values,
                            ' so the lower-half points land at the same slots as on the PL side.
                            ppData2(ppData1.Length - 1 - (i - 1) * 3) = pExtendPt.Y
                            ppData2(ppData1.Length - 1 - (i - 1) * 3 - 1) = arc_bottom + dheight / 2 - oheight + floorHeight
                            ppData2(ppData1.Length - 1 - (i - 1) * 3 - 2) = pExtendPt.X
                        Next
                        Dim f4(11) As Double
                        ' This loop builds the same four-quad band as the semicircle case, for the
                        ' upper half from point 0 to point 10.
                        For i = 0 To 10
                            ReDim f4(11)

                            f4(0) = ppData1(i * 3)
                            f4(1) = ppData1(i * 3 + 1) + 10
                            f4(2) = ppData1(i * 3 + 2)

                            f4(3) = ppData1((i + 1) * 3)
                            f4(4) = ppData1((i + 1) * 3 + 1) + 10
                            f4(5) = ppData1((i + 1) * 3 + 2)

                            f4(6) = ppData2((i + 1) * 3)
                            f4(7) = ppData2((i + 1) * 3 + 1) + 10
                            f4(8) = ppData2((i + 1) * 3 + 2)

                            f4(9) = ppData2(i * 3)
                            f4(10) = ppData2(i * 3 + 1) + 10
                            f4(11) = ppData2(i * 3 + 2)

                            PubModule.Cad3D.AddPolygon(f4, -1, False)

                            f4(0) = ppData2(i * 3)
                            f4(1) = ppData2(i * 3 + 1)
                            f4(2) = ppData2(i * 3 + 2)

                            f4(3) = ppData2((i + 1) * 3)
                            f4(4) = ppData2((i + 1) * 3 + 1)
                            f4(5) = ppData2((i + 1) * 3 + 2)

                            f4(6) = ppData1((i + 1) * 3)
                            f4(7) = ppData1((i + 1) * 3 + 1)
                            f4(8) = ppData1((i + 1) * 3 + 2)

                            f4(9) = ppData1(i * 3)
                            f4(10) = ppData1(i * 3 + 1)
                            f4(11) = ppData1(i * 3 + 2)

                            PubModule.Cad3D.AddPolygon(f4, -1, False)

                            f4(0) = ppData1(i * 3)
                            f4(1) = ppData1(i * 3 + 1)
                            f4(2) = ppData1(i * 3 + 2)

                            f4(3) = ppData1((i + 1) * 3)
                            f4(4) = ppData1((i + 1) * 3 + 1)
                            f4(5) = ppData1((i + 1) * 3 + 2)

                            f4(6) = ppData1((i + 1) * 3)
                            f4(7) = ppData1((i + 1) * 3 + 1) + 10
                            f4(8) = ppData1((i + 1) * 3 + 2)

                            f4(9) = ppData1(i * 3)
                            f4(10) = ppData1(i * 3 + 1) + 10
                            f4(11) = ppData1(i * 3 + 2)

                            PubModule.Cad3D.AddPolygon(f4, -1, False)


                            f4(0) = ppData2(i * 3)
                            f4(1) = ppData2(i * 3 + 1) + 10
                            f4(2) = ppData2(i * 3 + 2)

                            f4(3) = ppData2((i + 1) * 3)
                            f4(4) = ppData2((i + 1) * 3 + 1) + 10
                            f4(5) = ppData2((i + 1) * 3 + 2)

                            f4(6) = ppData2((i + 1) * 3)
                            f4(7) = ppData2((i + 1) * 3 + 1)
                            f4(8) = ppData2((i + 1) * 3 + 2)

                            f4(9) = ppData2(i * 3)
                            f4(10) = ppData2(i * 3 + 1)
                            f4(11) = ppData2(i * 3 + 2)

                            PubModule.Cad3D.AddPolygon(f4, -1, False)
                        Next
                        ' The lower half runs from point 10 to point 20. The segment from 10 to 11
                        ' joins two equal points. Mod 21 makes the last segment join point 20 back
                        ' to point 0, closing the circle.
                        For i As Int32 = 10 To 20
                            ReDim f4(11)
                            f4(0) = ppData2(i * 3)
                            f4(1) = ppData2(i * 3 + 1) + 10
                            f4(2) = ppData2(i * 3 + 2)

                            f4(3) = ppData2((i + 1) Mod 21 * 3)
                            f4(4) = ppData2((i + 1) Mod 21 * 3 + 1) + 10
                            f4(5) = ppData2((i + 1) Mod 21 * 3 + 2)

                            f4(6) = ppData1((i + 1) Mod 21 * 3)
                            f4(7) = ppData1((i + 1) Mod 21 * 3 + 1) + 10
                            f4(8) = ppData1((i + 1) Mod 21 * 3 + 2)

                            f4(9) = ppData1(i * 3)
                            f4(10) = ppData1(i * 3 + 1) + 10
                            f4(11) = ppData1(i * 3 + 2)

                            PubModule.Cad3D.AddPolygon(f4, -1, False)


                            f4(0) = ppData1(i * 3)
                            f4(1) = ppData1(i * 3 + 1)
                            f4(2) = ppData1(i * 3 + 2)

                            f4(3) = ppData1((i + 1) Mod 21 * 3)
                            f4(4) = ppData1((i + 1) Mod 21 * 3 + 1)
                            f4(5) = ppData1((i + 1) Mod 21 * 3 + 2)

                            f4(6) = ppData2((i + 1) Mod 21 * 3)
                            f4(7) = ppData2((i + 1) Mod 21 * 3 + 1)
                            f4(8) = ppData2((i + 1) Mod 21 * 3 + 2)

                            f4(9) = ppData2(i * 3)
                            f4(10) = ppData2(i * 3 + 1)
                            f4(11) = ppData2(i * 3 + 2)

                            PubModule.Cad3D.AddPolygon(f4, -1, False)


                            f4(0) = ppData1(i * 3)
                            f4(1) = ppData1(i * 3 + 1) + 10
                            f4(2) = ppData1(i * 3 + 2)

                            f4(3) = ppData1((i + 1) Mod 21 * 3)
                            f4(4) = ppData1((i + 1) Mod 21 * 3 + 1) + 10
                            f4(5) = ppData1((i + 1) Mod 21 * 3 + 2)

                            f4(6) = ppData1((i + 1) Mod 21 * 3)
                            f4(7) = ppData1((i + 1) Mod 21 * 3 + 1)
                            f4(8) = ppData1((i + 1) Mod 21 * 3 + 2)

                            f4(9) = ppData1(i * 3)
                            f4(10) = ppData1(i * 3 + 1)
                            f4(11) = ppData1(i * 3 + 2)

                            PubModule.Cad3D.AddPolygon(f4, -1, False)


                            f4(0) = ppData2(i * 3)
                            f4(1) = ppData2(i * 3 + 1)
                            f4(2) = ppData2(i * 3 + 2)

                            f4(3) = ppData2((i + 1) Mod 21 * 3)
                            f4(4) = ppData2((i + 1) Mod 21 * 3 + 1)
                            f4(5) = ppData2((i + 1) Mod 21 * 3 + 2)

                            f4(6) = ppData2((i + 1) Mod 21 * 3)
                            f4(7) = ppData2((i + 1) Mod 21 * 3 + 1) + 10
                            f4(8) = ppData2((i + 1) Mod 21 * 3 + 2)

                            f4(9) = ppData2(i * 3)
                            f4(10) = ppData2(i * 3 + 1) + 10
                            f4(11) = ppData2(i * 3 + 2)

                            PubModule.Cad3D.AddPolygon(f4, -1, False)

                        Next

                        ' The upper half is filled up to wheight + floorHeight in the same way as
                        ' the semicircle case. This branch has no early exit for a circle that
                        ' rises past the wall top.
                        For i = 0 To 10
                            ReDim f4(11)
                            If ppData1(i * 3 + 1) > wheight + floorHeight And ppData1((i + 1) * 3 + 1) > wheight + floorHeight Then
                            Else
                                f4(0) = ppData1(i * 3)
                                f4(1) = wheight + floorHeight
                                f4(2) = ppData1(i * 3 + 2)

                                f4(3) = ppData1((i + 1) * 3)
                                f4(4) = wheight + floorHeight
                                f4(5) = ppData1((i + 1) * 3 + 2)

                                f4(6) = ppData2((i + 1) * 3)
                                f4(7) = wheight + floorHeight
                                f4(8) = ppData2((i + 1) * 3 + 2)


                                f4(9) = ppData2(i * 3)
                                f4(10) = wheight + floorHeight
                                f4(11) = ppData2(i * 3 + 2)

                                PubModule.Cad3D.AddPolygon(f4, -1, False)

                                f4(0) = ppData1(i * 3)
                                f4(1) = ppData1(i * 3 + 1)
                                f4(2) = ppData1(i * 3 + 2)

                                f4(3) = ppData1((i + 1) * 3)
                                f4(4) = ppData1((i + 1) * 3 + 1)
                                f4(5) = ppData1((i + 1) * 3 + 2)

                                f4(6) = ppData1((i + 1) * 3)
                                f4(7) = wheight + floorHeight
                                f4(8) = ppData1((i + 1) * 3 + 2)

                                f4(9) = ppData1(i * 3)
                                f4(10) = wheight + floorHeight
                                f4(11) = ppData1(i * 3 + 2)

                                PubModule.Cad3D.AddPolygon(f4, -1, False)

                                f4(0) = ppData2(i * 3)
                                f4(1) = wheight + floorHeight
                                f4(2) = ppData2(i * 3 + 2)

                                f4(3) = ppData2((i + 1) * 3)
                                f4(4) = wheight + floorHeight
                                f4(5) = ppData2((i + 1) * 3 + 2)

                                f4(6) = ppData2((i + 1) * 3)
                                f4(7) = ppData2((i + 1) * 3 + 1)
                                f4(8) = ppData2((i + 1) * 3 + 2)

                                f4(9) = ppData2(i * 3)
                                f4(10) = ppData2(i * 3 + 1)
                                f4(11) = ppData2(i * 3 + 2)

                                PubModule.Cad3D.AddPolygon(f4, -1, False)
                            End If
                        Next

                        ' This end cap closes the wall thickness at point 0, from centre height up
                        ' to the wall top.
                        f4(0) = ppData1(0)
                        f4(1) = ppData1(1)
                        f4(2) = ppData1(2)

                        f4(3) = ppData1(0)
                        f4(4) = wheight + floorHeight
                        f4(5) = ppData1(2)

                        f4(6) = ppData2(0)
                        f4(7) = wheight + floorHeight
                        f4(8) = ppData2(2)

                        f4(9) = ppData2(0)
                        f4(10) = ppData2(1)
                        f4(11) = ppData2(2)

                        PubModule.Cad3D.AddPolygon(f4, -1, False)

                        ' Indices 30 to 32 are point 10, the far end of the diameter; this cap
                        ' closes that end above centre height.
                        f4(0) = ppData2(30)
                        f4(1) = ppData2(31)
                        f4(2) = ppData2(32)

                        f4(3) = ppData2(30)
                        f4(4) = wheight + floorHeight
                        f4(5) = ppData2(32)

                        f4(6) = ppData1(30)
                        f4(7) = wheight + floorHeight
                        f4(8) = ppData1(32)

                        f4(9) = ppData1(30)
                        f4(10) = ppData1(31)
                        f4(11) = ppData1(32)
                        PubModule.Cad3D.AddPolygon(f4, -1, False)

                        ' Below the ring, segments with both ends under floorHeight are skipped. The
                        ' rest are filled down to floorHeight on both wall faces.
                        For i = 10 To 20
                            ReDim f4(11)
                            ' Because of the Mod 21 wrap, the segment from point 20 back to point
                            ' 0 is also tested and filled here.
                            If ppData1(i * 3 + 1) < floorHeight And ppData1((i + 1) Mod 21 * 3 + 1) < floorHeight Then
                            Else
                                f4(0) = ppData1(i * 3)
                                f4(1) = 0 + floorHeight
                                f4(2) = ppData1(i * 3 + 2)

                                f4(3) = ppData1((i + 1) Mod 21 * 3)
                                f4(4) = 0 + floorHeight
                                f4(5) = ppData1((i + 1) Mod 21 * 3 + 2)

                                f4(6) = ppData2((i + 1) Mod 21 * 3)
                                f4(7) = 0 + floorHeight
                                f4(8) = ppData2((i + 1) Mod 21 * 3 + 2)

                                f4(9) = ppData2(i * 3)
                                f4(10) = 0 + floorHeight
                                f4(11) = ppData2(i * 3 + 2)

                                PubModule.Cad3D.AddPolygon(f4, -1, False)


                                f4(0) = ppData1(i * 3)
                                f4(1) = ppData1(i * 3 + 1)
                                f4(2) = ppData1(i * 3 + 2)

                                f4(3) = ppData1((i + 1) Mod 21 * 3)
                                f4(4) = ppData1((i + 1) Mod 21 * 3 + 1)
                                f4(5) = ppData1((i + 1) Mod 21 * 3 + 2)

                                f4(6) = ppData1((i + 1) Mod 21 * 3)
                                f4(7) = 0 + floorHeight
                                f4(8) = ppData1((i + 1) Mod 21 * 3 + 2)

                                f4(9) = ppData1(i * 3)
                                f4(10) = 0 + floorHeight
                                f4(11) = ppData1(i * 3 + 2)

                                PubModule.Cad3D.AddPolygon(f4, -1, False)

                                f4(0) = ppData2(i * 3)
                                f4(1) = 0 + floorHeight
                                f4(2) = ppData2(i * 3 + 2)

                                f4(3) = ppData2((i + 1) Mod 21 * 3)
                                f4(4) = 0 + floorHeight
                                f4(5) = ppData2((i + 1) Mod 21 * 3 + 2)

                                f4(6) = ppData2((i + 1) Mod 21 * 3)
                                f4(7) = ppData2((i + 1) Mod 21 * 3 + 1)
                                f4(8) = ppData2((i + 1) Mod 21 * 3 + 2)

                                f4(9) = ppData2(i * 3)
                                f4(10) = ppData2(i * 3 + 1)
                                f4(11) = ppData2(i * 3 + 2)

                                PubModule.Cad3D.AddPolygon(f4, -1, False)
                            End If
                        Next

                        ' This cap closes point 0 from centre height down to floorHeight, below
                        ' the circle.
                        f4(0) = ppData2(0)
                        f4(1) = ppData2(1)
                        f4(2) = ppData2(2)

                        f4(3) = ppData2(0)
                        f4(4) = 0 + floorHeight
                        f4(5) = ppData2(2)

                        f4(6) = ppData1(0)
                        f4(7) = 0 + floorHeight
                        f4(8) = ppData1(2)

                        f4(9) = ppData1(0)
                        f4(10) = ppData1(1)
                        f4(11) = ppData1(2)

                        PubModule.Cad3D.AddPolygon(f4, -1, False)

                        ' This cap closes point 10 from centre height down to floorHeight.
                        f4(0) = ppData1(30)
                        f4(1) = ppData1(31)
                        f4(2) = ppData1(32)

                        f4(3) = ppData1(30)
                        f4(4) = 0 + floorHeight
                        f4(5) = ppData1(32)

                        f4(6) = ppData2(30)
                        f4(7) = 0 + floorHeight
                        f4(8) = ppData2(32)

                        f4(9) = ppData2(30)
                        f4(10) = ppData2(31)
                        f4(11) = ppData2(32)
                        PubModule.Cad3D.AddPolygon(f4, -1, False)

                    End If
                    startang = drw_startang
                ' This type gets up to three horizontal solids: one below arc_bottom, a band
                ' arc_Info(2) high starting arc_Info(1) above arc_bottom, and one above
                ' arc_Info(1) + arc_Info(2) + arc_Info(3). The wall is left open in the two gaps
                ' between them.
                Case 84
                    h = arc_bottom - dheight
                    If h > 0 Then
                        PubModule.Cad3D.AddArcSolidOnY(originpt.X, originpt.Y, radius, wply, h, drw_endang, drw_startang, floorHeight + dheight)
                    End If
                    ' When the band would pass the wall top, it is cut to end at dheight +
                    ' wheight.
                    If arc_Info(1) + arc_bottom < dheight + wheight Then
                        If arc_Info(2) + arc_Info(1) + arc_bottom < dheight + wheight Then
                            h = arc_Info(2)
                        Else
                            h = dheight + wheight - arc_bottom - arc_Info(1)
                        End If
                        PubModule.Cad3D.AddArcSolidOnY(originpt.X, originpt.Y, radius, wply, h, drw_endang, drw_startang, floorHeight + arc_bottom + arc_Info(1))
                    End If

                    ' For example, take dheight 0, wheight 3000, arc_bottom 900, and arc_Info 1 to
                    ' 3 of 600, 100 and 600. The solids are then 900 high at the floor, 100 high
                    ' at 1500, and 800 high starting at 2200.
                    If arc_bottom + arc_Info(1) + arc_Info(2) + arc_Info(3) < dheight + wheight Then
                        h = dheight + wheight - arc_Info(1) - arc_Info(2) - arc_Info(3) - arc_bottom
                        PubModule.Cad3D.AddArcSolidOnY(originpt.X, originpt.Y, radius, wply, h, drw_endang, drw_startang, floorHeight + arc_bottom + arc_Info(1) + arc_Info(2) + arc_Info(3))
                    End If

            End Select
            ' This runs after every branch that does not exit early, so the caller's startang ends
            ' at the element's far angle.
            startang = drw_startang
        End If
    End Sub


End Class
