' Draws a door outline from fourteen reference points around a centre Orig. The outline has
' concentric arcs swept between paired points, six straight edge lines, and extra zigzag or
' intersection-based lines chosen by the graphic type looked up for the component. All geometry is
' first built into local arrays, then written through EditUnion, EditArc and EditArcFontPC under
' record numbers fno+1, fno and fno+2. Every Exit Sub comes before EditLayParam, so a failed
' lookup or intersection leaves nothing written.
Imports System.Math
Imports CadLib
Imports Func
Imports Func.ComponentMath
Imports Func.DBOperationClass
Imports Func.LayParamClass
Imports CPTCalc

Partial Public Class DoorClass
    Inherits BaseComponet

#Region "生成门elecpc的线型"

    ''' <summary>
    ''' Ps is indexed up to 13, so it needs at least fourteen points; the pairs (0,1), (8,9),
    ''' (10,11) and (12,13) bound the arcs. fno is the base record number; the three drawing calls
    ''' use fno, fno+1 and fno+2, and fid and type go into the shared GraphyRec.
    ''' </summary>
    Private Sub EditArcPC(ByVal Ps() As PointDouble, ByVal Orig As PointDouble,
                          ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)


        Dim angle1, angle2, angle3, angle4 As Double
        angle1 = 0
        angle2 = 0
        angle3 = 0
        angle4 = 0
        ' Each sweep is the angle at Orig between a pair of points; each arc later starts at the
        ' first point's angle and ends one sweep later.
        Dim bigarc_Sweep0 As Double = GetTowLinesAngle(Ps(0), Ps(1), Orig)
        Dim bigarc_Sweep2 As Double = GetTowLinesAngle(Ps(8), Ps(9), Orig)
        Dim bigarc_Sweep4 As Double = GetTowLinesAngle(Ps(10), Ps(11), Orig)
        Dim bigarc_Sweep6 As Double = GetTowLinesAngle(Ps(12), Ps(13), Orig)
        angle1 = GetLineAngle(Ps(0), Orig)
        angle2 = GetLineAngle(Ps(8), Orig)
        angle3 = GetLineAngle(Ps(10), Orig)
        angle4 = GetLineAngle(Ps(12), Orig)

        ' Five arcs, indices 0 to 4. Arcs 0 and 1 share the angles of pair 0/1 but use the radii
        ' to Ps(0) and Ps(2), giving two concentric arcs over the same span.
        Dim arcbigdtlk(4) As ArcBlock
        Dim newraduis As Double = 0

        ''生成大弧线
        newraduis = CalcDistance(Orig, Ps(0))
        arcbigdtlk(0) = ArcObj(Orig, newraduis, angle1, angle1 + bigarc_Sweep0)

        newraduis = CalcDistance(Orig, Ps(2))
        arcbigdtlk(1) = ArcObj(Orig, newraduis, angle1, angle1 + bigarc_Sweep0)


        newraduis = CalcDistance(Orig, Ps(8))
        arcbigdtlk(2) = ArcObj(Orig, newraduis, angle2, angle2 + bigarc_Sweep2)

        newraduis = CalcDistance(Orig, Ps(10))
        arcbigdtlk(3) = ArcObj(Orig, newraduis, angle3, angle3 + bigarc_Sweep4)

        newraduis = CalcDistance(Orig, Ps(12))
        arcbigdtlk(4) = ArcObj(Orig, newraduis, angle4, angle4 + bigarc_Sweep6)
        ' gtype selects which extra lines the Select Case adds below; the same public id also
        ' fetches pt_type, whose entries serve as distances along edge lines.
        Dim gtype As Integer = GetGraphytype(GetPubId(type))
        Dim pt_type As Integer() = Nothing


        GetMapInfoById(GetPubId(type), pt_type)
        ' No map info means no door is drawn at all, because nothing has been written yet.
        If pt_type Is Nothing Then Exit Sub
        Dim pta() As PointDouble = Nothing
        Dim line_tk() As PolyLineBlock = Nothing
        ' Every branch first builds the same six lines: 0-4, 1-5, 6-8, 7-9, 10-12 and 11-13. The
        ' branches differ only in the extra lines they add from index 6 on.
        Select Case gtype
            Case 47
                ' ReDim Preserve on an array that is still Nothing simply creates it at the given
                ' size.
                ReDim Preserve pta(9)
                Dim a1 As Double = GetLineAngle(Ps(9), Ps(7))
                Dim a2 As Double = GetLineAngle(Ps(8), Ps(6))

                Dim b1 As Double = GetLineAngle(Ps(13), Ps(11))
                Dim b2 As Double = GetLineAngle(Ps(12), Ps(10))
                ' Points are pushed along the 9-7 and 13-11 directions by pt_type(4), and by two
                ' thirds and one third of pt_type(4)+pt_type(5). For example, 30 and 60 give
                ' offsets of 30, 60 and 30. Linking them alternately between the two edges forms a
                ' zigzag.
                pta(0) = GetExtendPt(Ps(9), a1, pt_type(4))
                pta(1) = GetExtendPt(Ps(11), b1, (pt_type(4) + pt_type(5)) * 2 / 3)
                pta(2) = GetExtendPt(Ps(7), a1, (pt_type(4) + pt_type(5)) * 2 / 3)

                pta(3) = GetExtendPt(Ps(11), b1, (pt_type(4) + pt_type(5)) / 3)
                pta(4) = GetExtendPt(Ps(7), a1, (pt_type(4) + pt_type(5)) / 3)

                ' The same construction is repeated on the other side, along the 8-6 and 12-10
                ' directions.
                pta(5) = GetExtendPt(Ps(8), a2, pt_type(4))
                pta(6) = GetExtendPt(Ps(10), b2, (pt_type(4) + pt_type(5)) * 2 / 3)
                pta(7) = GetExtendPt(Ps(6), a2, (pt_type(4) + pt_type(5)) * 2 / 3)

                pta(8) = GetExtendPt(Ps(10), b2, (pt_type(4) + pt_type(5)) / 3)
                pta(9) = GetExtendPt(Ps(6), a2, (pt_type(4) + pt_type(5)) / 3)

                ReDim Preserve line_tk(13)
                line_tk(0) = LineObj(Ps(0), Ps(4))
                line_tk(1) = LineObj(Ps(1), Ps(5))
                line_tk(2) = LineObj(Ps(6), Ps(8))
                line_tk(3) = LineObj(Ps(7), Ps(9))
                line_tk(4) = LineObj(Ps(10), Ps(12))
                line_tk(5) = LineObj(Ps(11), Ps(13))
                line_tk(6) = LineObj(pta(0), Ps(9))
                line_tk(7) = LineObj(pta(0), pta(1))
                line_tk(8) = LineObj(pta(2), pta(3))
                line_tk(9) = LineObj(pta(4), Ps(11))

                line_tk(10) = LineObj(pta(5), Ps(8))
                line_tk(11) = LineObj(pta(5), pta(6))
                line_tk(12) = LineObj(pta(7), pta(8))
                line_tk(13) = LineObj(pta(9), Ps(10))
            ' Draws the zigzag on the 7/9 and 11/13 side only, and takes its distances from
            ' pt_type(2) and pt_type(1) rather than entries 4 and 5.
            Case 58
                Dim k As Double = GetLineAngle(Ps(9), Ps(7))
                Dim k1 As Double = GetLineAngle(Ps(13), Ps(11))

                ReDim Preserve pta(4)
                ReDim Preserve line_tk(9)
                line_tk(0) = LineObj(Ps(0), Ps(4))
                line_tk(1) = LineObj(Ps(1), Ps(5))
                line_tk(2) = LineObj(Ps(6), Ps(8))
                line_tk(3) = LineObj(Ps(7), Ps(9))
                line_tk(4) = LineObj(Ps(10), Ps(12))
                line_tk(5) = LineObj(Ps(11), Ps(13))
                pta(0) = GetExtendPt(Ps(9), k, pt_type(2))

                pta(1) = GetExtendPt(Ps(11), k1, (pt_type(2) + pt_type(1)) * 2 / 3)
                pta(2) = GetExtendPt(Ps(7), k, (pt_type(2) + pt_type(1)) * 2 / 3)
                pta(3) = GetExtendPt(Ps(11), k1, (pt_type(2) + pt_type(1)) / 3)
                pta(4) = GetExtendPt(Ps(7), k, (pt_type(2) + pt_type(1)) / 3)
                line_tk(6) = LineObj(pta(0), Ps(9))
                line_tk(7) = LineObj(pta(0), pta(1))
                line_tk(8) = LineObj(pta(2), pta(3))
                line_tk(9) = LineObj(pta(4), Ps(11))

            ' Mirrors case 58 on the 6/8 and 10/12 side.
            Case 59
                Dim k As Double = GetLineAngle(Ps(8), Ps(6))
                Dim k1 As Double = GetLineAngle(Ps(12), Ps(10))

                ReDim Preserve pta(4)
                ReDim Preserve line_tk(9)
                line_tk(0) = LineObj(Ps(0), Ps(4))
                line_tk(1) = LineObj(Ps(1), Ps(5))
                line_tk(2) = LineObj(Ps(6), Ps(8))
                line_tk(3) = LineObj(Ps(7), Ps(9))
                line_tk(4) = LineObj(Ps(10), Ps(12))
                line_tk(5) = LineObj(Ps(11), Ps(13))
                pta(0) = GetExtendPt(Ps(8), k, pt_type(2))

                pta(1) = GetExtendPt(Ps(10), k1, (pt_type(2) + pt_type(1)) * 2 / 3)
                pta(2) = GetExtendPt(Ps(6), k, (pt_type(2) + pt_type(1)) * 2 / 3)
                pta(3) = GetExtendPt(Ps(10), k1, (pt_type(2) + pt_type(1)) / 3)
                pta(4) = GetExtendPt(Ps(6), k, (pt_type(2) + pt_type(1)) / 3)

                line_tk(6) = LineObj(pta(0), Ps(8))
                line_tk(7) = LineObj(pta(0), pta(1))
                line_tk(8) = LineObj(pta(2), pta(3))
                line_tk(9) = LineObj(pta(4), Ps(10))
            Case 61
                ReDim Preserve pta(3)
                ReDim Preserve line_tk(8)
                line_tk(0) = LineObj(Ps(0), Ps(4))
                line_tk(1) = LineObj(Ps(1), Ps(5))
                line_tk(2) = LineObj(Ps(6), Ps(8))
                line_tk(3) = LineObj(Ps(7), Ps(9))
                line_tk(4) = LineObj(Ps(10), Ps(12))
                line_tk(5) = LineObj(Ps(11), Ps(13))
                Dim R As Double = CalcDistance(Orig, Ps(12))
                Dim arrPt(1) As PointDouble
                ' The line through Ps(7) and Ps(9) is cut against a full circle of the Ps(12)
                ' radius about Orig. A line usually meets a circle twice, so arrPt holds two
                ' candidates.
                GetArcLineIntersectPt(Ps(7), Ps(9), Orig, R, 0, 360, arrPt)
                If arrPt Is Nothing Then Exit Sub
                ' Keeps whichever intersection lies closer to Ps(9), so the new line stays next to
                ' that end of the edge.
                If CalcDistance(Ps(9), arrPt(0)) > CalcDistance(Ps(9), arrPt(1)) Then
                    pta(0) = arrPt(1)
                Else
                    pta(0) = arrPt(0)
                End If
                ' pta(1) is the midpoint of the 11-13 edge and pta(2) the midpoint between Ps(7)
                ' and the chosen intersection. The extra lines run from the intersection to pta(1)
                ' and from pta(2) to Ps(11).
                pta(1).X = (Ps(11).X + Ps(13).X) / 2
                pta(1).Y = (Ps(11).Y + Ps(13).Y) / 2
                pta(2).X = (Ps(7).X + pta(0).X) / 2
                pta(2).Y = (Ps(7).Y + pta(0).Y) / 2
                line_tk(6) = LineObj(pta(0), Ps(9))
                line_tk(7) = LineObj(pta(0), pta(1))
                line_tk(8) = LineObj(pta(2), Ps(11))
            ' Mirrors case 61 on the 6/8 and 10/12 side, picking the intersection nearer Ps(8).
            Case 62
                ReDim Preserve pta(3)
                ReDim Preserve line_tk(8)
                line_tk(0) = LineObj(Ps(0), Ps(4))
                line_tk(1) = LineObj(Ps(1), Ps(5))
                line_tk(2) = LineObj(Ps(6), Ps(8))
                line_tk(3) = LineObj(Ps(7), Ps(9))
                line_tk(4) = LineObj(Ps(10), Ps(12))
                line_tk(5) = LineObj(Ps(11), Ps(13))
                Dim R As Double = CalcDistance(Orig, Ps(12))
                Dim arrPt(1) As PointDouble
                GetArcLineIntersectPt(Ps(6), Ps(8), Orig, R, 0, 360, arrPt)
                If arrPt Is Nothing Then Exit Sub
                If CalcDistance(Ps(8), arrPt(0)) > CalcDistance(Ps(8), arrPt(1)) Then
                    pta(0) = arrPt(1)
                Else
                    pta(0) = arrPt(0)
                End If
                pta(1).X = (Ps(10).X + Ps(12).X) / 2
                pta(1).Y = (Ps(10).Y + Ps(12).Y) / 2
                pta(2).X = (Ps(6).X + pta(0).X) / 2
                pta(2).Y = (Ps(6).Y + pta(0).Y) / 2
                line_tk(6) = LineObj(pta(0), Ps(8))
                line_tk(7) = LineObj(pta(0), pta(1))
                line_tk(8) = LineObj(pta(2), Ps(10))
            ' Combines cases 62 and 61. The first intersection fills pta(0)..pta(2) and the second
            ' fills pta(3)..pta(5), giving three extra lines per side.
            Case 63
                ReDim Preserve pta(5)
                ReDim Preserve line_tk(11)
                Dim R As Double = CalcDistance(Orig, Ps(12))
                Dim arrPt(1) As PointDouble
                GetArcLineIntersectPt(Ps(6), Ps(8), Orig, R, 0, 360, arrPt)
                If arrPt Is Nothing Then Exit Sub
                If CalcDistance(Ps(8), arrPt(0)) > CalcDistance(Ps(8), arrPt(1)) Then
                    pta(0) = arrPt(1)
                Else
                    pta(0) = arrPt(0)
                End If
                pta(1).X = (Ps(10).X + Ps(12).X) / 2
                pta(1).Y = (Ps(10).Y + Ps(12).Y) / 2
                pta(2).X = (Ps(6).X + pta(0).X) / 2
                pta(2).Y = (Ps(6).Y + pta(0).Y) / 2
                ' Reset before the second intersection, so the Nothing check below cannot be
                ' satisfied by the first call's points.
                arrPt = Nothing
                GetArcLineIntersectPt(Ps(7), Ps(9), Orig, R, 0, 360, arrPt)
                If arrPt Is Nothing Then Exit Sub
                If CalcDistance(Ps(9), arrPt(0)) > CalcDistance(Ps(9), arrPt(1)) Then
                    pta(3) = arrPt(1)
                Else
                    pta(3) = arrPt(0)
                End If
                pta(4).X = (Ps(11).X + Ps(13).X) / 2
                pta(4).Y = (Ps(11).Y + Ps(13).Y) / 2
                pta(5).X = (Ps(7).X + pta(3).X) / 2
                pta(5).Y = (Ps(7).Y + pta(3).Y) / 2
                line_tk(0) = LineObj(Ps(0), Ps(4))
                line_tk(1) = LineObj(Ps(1), Ps(5))
                line_tk(2) = LineObj(Ps(6), Ps(8))
                line_tk(3) = LineObj(Ps(7), Ps(9))
                line_tk(4) = LineObj(Ps(10), Ps(12))
                line_tk(5) = LineObj(Ps(11), Ps(13))

                line_tk(6) = LineObj(pta(0), Ps(8))
                line_tk(7) = LineObj(pta(0), pta(1))
                line_tk(8) = LineObj(pta(2), Ps(10))

                line_tk(9) = LineObj(pta(3), Ps(9))
                line_tk(10) = LineObj(pta(3), pta(4))
                line_tk(11) = LineObj(pta(5), Ps(11))
            ' Unlisted graphic types get only the six base lines, and pta stays Nothing.
            Case Else
                ReDim Preserve line_tk(5)
                line_tk(0) = LineObj(Ps(0), Ps(4))
                line_tk(1) = LineObj(Ps(1), Ps(5))
                line_tk(2) = LineObj(Ps(6), Ps(8))
                line_tk(3) = LineObj(Ps(7), Ps(9))
                line_tk(4) = LineObj(Ps(10), Ps(12))
                line_tk(5) = LineObj(Ps(11), Ps(13))
        End Select



        ' The status returned here is the link between the drawn records and the layer rows
        ' inserted below, since it is stored in Grec and passed to Insertlay_cpt_item.
        Dim tk_status1 As Integer = EditLayParam(CadObj, fno, fid)
        Dim Grec As New GraphyRec()
        Grec.fid = fid
        Grec.type = type
        Grec.caption = GetNameByType(type)
        Grec.status = tk_status1


        ' Writes every line in line_tk together with all five arcs as one union at fno+1.
        EditUnion(fno + 1, Grec, CadObj, line_tk, arcbigdtlk)

        ' The Ps(2)-radius arc over the pair 0/1 span is also written separately at fno. This is
        ' the same geometry as arcbigdtlk(1).
        newraduis = CalcDistance(Orig, Ps(2))
        EditArc(fno, Grec, CadObj, Orig, newraduis, angle1, angle1 + bigarc_Sweep0)


        ' Both next ids are fetched before either insert, so the item row can reference the
        ' property row and parameter id it is paired with.
        Dim Currlay_cpt_propertyId As Integer = GetLay_cpt_propertyNextId()
        Dim currlay_ParamId As Integer = GetLay_ParamNextId()
        Insertlay_cpt_item(tk_status1, Currlay_cpt_propertyId, 0, 0, currlay_ParamId)
        Insertlay_cpt_property(Currlay_cpt_propertyId, 1)

        Dim tpt As PointDouble = Orig
        ' The midpoint is rounded with CInt, which rounds halves to even. For example, Ps(6).X =
        ' 100 and Ps(8).X = 101 give 100.5, which becomes 100.
        Dim tpt2 As PointDouble = New PointDouble(CInt((Ps(6).X + Ps(8).X) / 2), CInt((Ps(6).Y + Ps(8).Y) / 2))
        newraduis = CalcDistance(tpt, tpt2)
        ' The font arc at fno+2 uses the radius to that midpoint and the start angle and sweep of
        ' pair 8/9.
        EditArcFontPC(fno + 2, Grec, CadObj, Orig, newraduis, angle2, angle2 + bigarc_Sweep2)


    End Sub

#End Region

End Class
