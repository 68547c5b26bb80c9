' Redraws one component in the CAD document from a caller-supplied array of at least 14 reference
' points. It first checks that the object addressed by wFno and wFid exists and that the component
' type has a map-info row, returning early otherwise. The type's graphic variant then picks which
' segments go into a segment list: an outline of 11 lines common to every variant, plus strokes on
' one side (chosen by flag) or on both sides. A single record built from the type, and from a
' status read from the layer parameters, is then used to rewrite three consecutive slots starting
' at fno: a line, a union of the segments and a text item.
Partial Public Class DoorClass
    Inherits BaseComponet

    ''' <summary>
    ''' Preconditions: ps must have indices 0 through 13, and for variants 47, 58 and 59 mapInfo
    ''' must reach the index each one reads. flag only matters for variants 58, 59, 61 and 62, where
    ''' 1 selects one side and any other value selects the opposite side.
    ''' </summary>
    Private Sub EditPC(ByVal ps() As CadLib.PointDouble, ByVal wFno As Integer, ByVal wFid As Integer, ByVal fno As Integer, ByVal fid As Integer, ByVal flag As Integer, ByVal type As Integer)
        Dim gra As CadLib.GraphicsBlock

        ' If no object is found at wFno/wFid, the method returns before touching slots fno through
        ' fno+2.
        gra = CadObj.GetObjValue(wFno, wFid)
        If gra Is Nothing Then
            Exit Sub
        End If

        Dim ps1(1) As CadLib.PointDouble
        gra.GetBegEndPoint(ps1(0), ps1(1))

        Dim ps3(1) As CadLib.PointDouble
        ps3(0) = ps1(0)
        ps3(1) = ps1(1)
        Func.ComponentMath.MinPointToX(ps3)
        Dim graType As Integer
        ' The variant code and the map-info row are both looked up through the same GetPubId(type)
        ' key, so they always describe the same component.
        graType = Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(type))

        Dim mapInfo() As Integer = Nothing
        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(type), mapInfo)
        ' A missing map-info row also stops the method before any edit, even for variants that
        ' never read mapInfo.
        If mapInfo Is Nothing Then Return
        ' jz holds derived points and pl holds the segments. ReDim Preserve on these Nothing
        ' arrays just allocates them, and each case sizes pl to exactly the number of segments it
        ' assigns, so EditUnion receives no unassigned entries.
        Dim jz() As CadLib.PointDouble = Nothing
        Dim pl() As CadLib.PolyLineBlock = Nothing
        Select Case graType
            ' Variant 47 adds four strokes on each side, with offsets taken from mapInfo(4) and
            ' mapInfo(5).
            Case 47
                Dim ang As Double
                ' Every offset point in this case is pushed along the direction of the ps(9)–ps(7)
                ' line, so both sides' strokes run parallel to it.
                ang = Func.ComponentMath.GetLineAngle(ps(9), ps(7))
                ReDim Preserve jz(9)
                jz(0) = Func.ComponentMath.GetExtendPt(ps(9), ang, mapInfo(4))
                ' The offsets are one third and two thirds of mapInfo(4)+mapInfo(5). Because "/"
                ' is floating-point division, 30 and 60 give 60 and 30 exactly, and 30 and 70 give
                ' 66.67 and 33.33 with no truncation.
                jz(1) = Func.ComponentMath.GetExtendPt(ps(11), ang, ((mapInfo(4) + mapInfo(5)) * 2) / 3)
                jz(2) = Func.ComponentMath.GetExtendPt(ps(7), ang, ((mapInfo(4) + mapInfo(5)) * 2) / 3)
                jz(3) = Func.ComponentMath.GetExtendPt(ps(11), ang, (mapInfo(4) + mapInfo(5)) / 3)
                jz(4) = Func.ComponentMath.GetExtendPt(ps(7), ang, (mapInfo(4) + mapInfo(5)) / 3)
                jz(5) = Func.ComponentMath.GetExtendPt(ps(8), ang, mapInfo(4))
                jz(6) = Func.ComponentMath.GetExtendPt(ps(10), ang, ((mapInfo(4) + mapInfo(5)) * 2) / 3)
                jz(7) = Func.ComponentMath.GetExtendPt(ps(6), ang, ((mapInfo(4) + mapInfo(5)) * 2) / 3)
                jz(8) = Func.ComponentMath.GetExtendPt(ps(10), ang, (mapInfo(4) + mapInfo(5)) / 3)
                jz(9) = Func.ComponentMath.GetExtendPt(ps(6), ang, (mapInfo(4) + mapInfo(5)) / 3)
                ReDim Preserve pl(18)
                ' pl(0) through pl(10) are the same 11 segments in every branch; only the entries
                ' after them differ between variants.
                pl(0) = LineObj(ps(0), ps(1))
                pl(1) = LineObj(ps(2), ps(3))
                pl(2) = LineObj(ps(6), ps(8))
                pl(3) = LineObj(ps(7), ps(9))
                pl(4) = LineObj(ps(8), ps(9))
                pl(5) = LineObj(ps(11), ps(13))
                pl(6) = LineObj(ps(12), ps(13))
                pl(7) = LineObj(ps(10), ps(12))
                pl(8) = LineObj(ps(1), ps(5))
                pl(9) = LineObj(ps(0), ps(4))
                pl(10) = LineObj(ps(10), ps(11))
                ' The first side's strokes go from ps(9) out to jz(0), across to jz(1), between
                ' jz(2) and jz(3), and from jz(4) back to ps(11).
                pl(11) = LineObj(jz(0), ps(9))
                pl(12) = LineObj(jz(0), jz(1))
                pl(13) = LineObj(jz(2), jz(3))
                pl(14) = LineObj(jz(4), ps(11))
                ' The mirrored strokes use the ps(8)/ps(10)/ps(6) points, with the same offsets.
                pl(15) = LineObj(jz(5), ps(8))
                pl(16) = LineObj(jz(5), jz(6))
                pl(17) = LineObj(jz(7), jz(8))
                pl(18) = LineObj(jz(9), ps(10))
            ' Variant 58 draws the stroke set on one side only, using mapInfo(2) for the outward
            ' offset and mapInfo(1)+mapInfo(2) for the thirds.
            Case 58
                Dim ang As Double = Func.ComponentMath.GetLineAngle(ps(9), ps(7))

                ReDim Preserve jz(4)
                ReDim Preserve pl(14)
                pl(0) = LineObj(ps(0), ps(1))
                pl(1) = LineObj(ps(2), ps(3))
                pl(2) = LineObj(ps(6), ps(8))
                pl(3) = LineObj(ps(7), ps(9))
                pl(4) = LineObj(ps(8), ps(9))
                pl(5) = LineObj(ps(11), ps(13))
                pl(6) = LineObj(ps(12), ps(13))
                pl(7) = LineObj(ps(10), ps(12))
                pl(8) = LineObj(ps(1), ps(5))
                pl(9) = LineObj(ps(0), ps(4))
                pl(10) = LineObj(ps(10), ps(11))
                ' With flag = 1 the strokes attach to ps(9), ps(11) and ps(7); any other flag
                ' value uses ps(8), ps(10) and ps(6).
                If flag = 1 Then
                    jz(0) = Func.ComponentMath.GetExtendPt(ps(9), ang, mapInfo(2))
                    jz(1) = Func.ComponentMath.GetExtendPt(ps(11), ang, ((mapInfo(2) + mapInfo(1)) * 2) / 3)
                    jz(2) = Func.ComponentMath.GetExtendPt(ps(7), ang, ((mapInfo(2) + mapInfo(1)) * 2) / 3)
                    jz(3) = Func.ComponentMath.GetExtendPt(ps(11), ang, (mapInfo(2) + mapInfo(1)) / 3)
                    jz(4) = Func.ComponentMath.GetExtendPt(ps(7), ang, (mapInfo(2) + mapInfo(1)) / 3)
                    pl(11) = LineObj(jz(0), ps(9))
                    pl(12) = LineObj(jz(0), jz(1))
                    pl(13) = LineObj(jz(2), jz(3))
                    pl(14) = LineObj(jz(4), ps(11))
                Else
                    jz(0) = Func.ComponentMath.GetExtendPt(ps(8), ang, mapInfo(2))
                    jz(1) = Func.ComponentMath.GetExtendPt(ps(10), ang, ((mapInfo(2) + mapInfo(1)) * 2) / 3)
                    jz(2) = Func.ComponentMath.GetExtendPt(ps(6), ang, ((mapInfo(2) + mapInfo(1)) * 2) / 3)
                    jz(3) = Func.ComponentMath.GetExtendPt(ps(10), ang, (mapInfo(2) + mapInfo(1)) / 3)
                    jz(4) = Func.ComponentMath.GetExtendPt(ps(6), ang, (mapInfo(2) + mapInfo(1)) / 3)
                    pl(11) = LineObj(jz(0), ps(8))
                    pl(12) = LineObj(jz(0), jz(1))
                    pl(13) = LineObj(jz(2), jz(3))
                    pl(14) = LineObj(jz(4), ps(10))
                End If
            ' Variant 59 builds the same geometry as 58 with the flag sense reversed: flag = 1
            ' here gives the ps(8)/ps(10)/ps(6) side.
            Case 59
                Dim ang As Double = Func.ComponentMath.GetLineAngle(ps(9), ps(7))
                ReDim Preserve jz(4)
                ReDim Preserve pl(14)
                pl(0) = LineObj(ps(0), ps(1))
                pl(1) = LineObj(ps(2), ps(3))
                pl(2) = LineObj(ps(6), ps(8))
                pl(3) = LineObj(ps(7), ps(9))
                pl(4) = LineObj(ps(8), ps(9))
                pl(5) = LineObj(ps(11), ps(13))
                pl(6) = LineObj(ps(12), ps(13))
                pl(7) = LineObj(ps(10), ps(12))
                pl(8) = LineObj(ps(1), ps(5))
                pl(9) = LineObj(ps(0), ps(4))
                pl(10) = LineObj(ps(10), ps(11))
                If flag = 1 Then
                    jz(0) = Func.ComponentMath.GetExtendPt(ps(8), ang, mapInfo(2))
                    jz(1) = Func.ComponentMath.GetExtendPt(ps(10), ang, ((mapInfo(2) + mapInfo(1)) * 2) / 3)
                    jz(2) = Func.ComponentMath.GetExtendPt(ps(6), ang, ((mapInfo(2) + mapInfo(1)) * 2) / 3)
                    jz(3) = Func.ComponentMath.GetExtendPt(ps(10), ang, (mapInfo(2) + mapInfo(1)) / 3)
                    jz(4) = Func.ComponentMath.GetExtendPt(ps(6), ang, (mapInfo(2) + mapInfo(1)) / 3)
                    pl(11) = LineObj(jz(0), ps(8))
                    pl(12) = LineObj(jz(0), jz(1))
                    pl(13) = LineObj(jz(2), jz(3))
                    pl(14) = LineObj(jz(4), ps(10))
                Else
                    jz(0) = Func.ComponentMath.GetExtendPt(ps(9), ang, mapInfo(2))
                    jz(1) = Func.ComponentMath.GetExtendPt(ps(11), ang, ((mapInfo(2) + mapInfo(1)) * 2) / 3)
                    jz(2) = Func.ComponentMath.GetExtendPt(ps(7), ang, ((mapInfo(2) + mapInfo(1)) * 2) / 3)
                    jz(3) = Func.ComponentMath.GetExtendPt(ps(11), ang, (mapInfo(2) + mapInfo(1)) / 3)
                    jz(4) = Func.ComponentMath.GetExtendPt(ps(7), ang, (mapInfo(2) + mapInfo(1)) / 3)
                    pl(11) = LineObj(jz(0), ps(9))
                    pl(12) = LineObj(jz(0), jz(1))
                    pl(13) = LineObj(jz(2), jz(3))
                    pl(14) = LineObj(jz(4), ps(11))
                End If
            ' Variants 61 through 63 use no angle or map-info offsets; their stroke points come
            ' from a line intersection and two midpoints.
            Case 61
                ReDim Preserve jz(3)
                ReDim Preserve pl(13)
                pl(0) = LineObj(ps(0), ps(1))
                pl(1) = LineObj(ps(2), ps(3))
                pl(2) = LineObj(ps(6), ps(8))
                pl(3) = LineObj(ps(7), ps(9))
                pl(4) = LineObj(ps(8), ps(9))
                pl(5) = LineObj(ps(11), ps(13))
                pl(6) = LineObj(ps(12), ps(13))
                pl(7) = LineObj(ps(10), ps(12))
                pl(8) = LineObj(ps(1), ps(5))
                pl(9) = LineObj(ps(0), ps(4))
                pl(10) = LineObj(ps(10), ps(11))
                If flag = 1 Then
                    ' jz(0) is where the ps(7)–ps(9) line meets the ps(12)–ps(13) line. jz(1) is
                    ' the midpoint of ps(11) and ps(13), so ps(11)=(0,0) and ps(13)=(100,40) give
                    ' (50,20). jz(2) is halfway between ps(7) and jz(0).
                    jz(0) = Func.ComponentMath.GetTowLineIntersecPt(ps(7), ps(9), ps(12), ps(13))
                    jz(1).X = (ps(11).X + ps(13).X) / 2
                    jz(1).Y = (ps(11).Y + ps(13).Y) / 2
                    jz(2).X = (ps(7).X + jz(0).X) / 2
                    jz(2).Y = (ps(7).Y + jz(0).Y) / 2
                    pl(11) = LineObj(jz(0), ps(9))
                    pl(12) = LineObj(jz(0), jz(1))
                    pl(13) = LineObj(jz(2), ps(11))
                Else
                    ' This mirror uses the ps(6)–ps(8) line and the ps(10)/ps(12) midpoint
                    ' instead.
                    jz(0) = Func.ComponentMath.GetTowLineIntersecPt(ps(6), ps(8), ps(12), ps(13))
                    jz(1).X = (ps(10).X + ps(12).X) / 2
                    jz(1).Y = (ps(10).Y + ps(12).Y) / 2
                    jz(2).X = (ps(6).X + jz(0).X) / 2
                    jz(2).Y = (ps(6).Y + jz(0).Y) / 2
                    pl(11) = LineObj(jz(0), ps(8))
                    pl(12) = LineObj(jz(0), jz(1))
                    pl(13) = LineObj(jz(2), ps(10))
                End If
            ' Variant 62 builds the same geometry as 61 with the flag sense reversed.
            Case 62
                ReDim Preserve jz(3)
                ReDim Preserve pl(13)
                pl(0) = LineObj(ps(0), ps(1))
                pl(1) = LineObj(ps(2), ps(3))
                pl(2) = LineObj(ps(6), ps(8))
                pl(3) = LineObj(ps(7), ps(9))
                pl(4) = LineObj(ps(8), ps(9))
                pl(5) = LineObj(ps(11), ps(13))
                pl(6) = LineObj(ps(12), ps(13))
                pl(7) = LineObj(ps(10), ps(12))
                pl(8) = LineObj(ps(1), ps(5))
                pl(9) = LineObj(ps(0), ps(4))
                pl(10) = LineObj(ps(10), ps(11))
                If flag = 1 Then
                    jz(0) = Func.ComponentMath.GetTowLineIntersecPt(ps(6), ps(8), ps(12), ps(13))
                    jz(1).X = (ps(10).X + ps(12).X) / 2
                    jz(1).Y = (ps(10).Y + ps(12).Y) / 2
                    jz(2).X = (ps(6).X + jz(0).X) / 2
                    jz(2).Y = (ps(6).Y + jz(0).Y) / 2
                    pl(11) = LineObj(jz(0), ps(8))
                    pl(12) = LineObj(jz(0), jz(1))
                    pl(13) = LineObj(jz(2), ps(10))
                Else
                    jz(0) = Func.ComponentMath.GetTowLineIntersecPt(ps(7), ps(9), ps(12), ps(13))
                    jz(1).X = (ps(11).X + ps(13).X) / 2
                    jz(1).Y = (ps(11).Y + ps(13).Y) / 2
                    jz(2).X = (ps(7).X + jz(0).X) / 2
                    jz(2).Y = (ps(7).Y + jz(0).Y) / 2
                    pl(11) = LineObj(jz(0), ps(9))
                    pl(12) = LineObj(jz(0), jz(1))
                    pl(13) = LineObj(jz(2), ps(11))
                End If
            ' Variant 63 draws both of variant 61's stroke sets. jz(0) to jz(2) serve the
            ' ps(6)/ps(8)/ps(10) side, and jz(3) to jz(5) serve the ps(7)/ps(9)/ps(11) side.
            Case 63
                ReDim Preserve jz(5)
                ReDim Preserve pl(16)
                jz(0) = Func.ComponentMath.GetTowLineIntersecPt(ps(6), ps(8), ps(12), ps(13))
                jz(1).X = (ps(10).X + ps(12).X) / 2
                jz(1).Y = (ps(10).Y + ps(12).Y) / 2
                jz(2).X = (ps(6).X + jz(0).X) / 2
                jz(2).Y = (ps(6).Y + jz(0).Y) / 2
                jz(3) = Func.ComponentMath.GetTowLineIntersecPt(ps(7), ps(9), ps(12), ps(13))
                jz(4).X = (ps(11).X + ps(13).X) / 2
                jz(4).Y = (ps(11).Y + ps(13).Y) / 2
                jz(5).X = (ps(7).X + jz(3).X) / 2
                jz(5).Y = (ps(7).Y + jz(3).Y) / 2
                pl(0) = LineObj(ps(0), ps(1))
                pl(1) = LineObj(ps(2), ps(3))
                pl(2) = LineObj(ps(6), ps(8))
                pl(3) = LineObj(ps(7), ps(9))
                pl(4) = LineObj(ps(8), ps(9))
                pl(5) = LineObj(ps(11), ps(13))
                pl(6) = LineObj(ps(12), ps(13))
                pl(7) = LineObj(ps(10), ps(12))
                pl(8) = LineObj(ps(1), ps(5))
                pl(9) = LineObj(ps(0), ps(4))
                pl(10) = LineObj(ps(10), ps(11))
                pl(11) = LineObj(jz(0), ps(8))
                pl(12) = LineObj(jz(0), jz(1))
                pl(13) = LineObj(jz(2), ps(10))
                pl(14) = LineObj(jz(3), ps(9))
                pl(15) = LineObj(jz(3), jz(4))
                pl(16) = LineObj(jz(5), ps(11))
            ' Any other variant code gets only the 11 outline segments, and jz stays Nothing.
            Case Else
                ReDim Preserve pl(10)
                pl(0) = LineObj(ps(0), ps(1))
                pl(1) = LineObj(ps(2), ps(3))
                pl(2) = LineObj(ps(6), ps(8))
                pl(3) = LineObj(ps(7), ps(9))
                pl(4) = LineObj(ps(8), ps(9))
                pl(5) = LineObj(ps(11), ps(13))
                pl(6) = LineObj(ps(12), ps(13))
                pl(7) = LineObj(ps(10), ps(12))
                pl(8) = LineObj(ps(1), ps(5))
                pl(9) = LineObj(ps(0), ps(4))
                pl(10) = LineObj(ps(10), ps(11))
        End Select

        ' The status comes from the layer parameters for fno/fid before any slot is rewritten, and
        ' the same value is carried into all three writes through the record.
        Dim s As Integer = Func.LayParamClass.EditLayParam(CadObj, fno, fid)
        ' One record with the same fid, type, caption and status is passed to the line, union and
        ' text edits, so the three slots stay tagged as one component.
        Dim record As New CadLib.GraphyRec
        record.fid = fid
        record.type = type
        record.caption = Func.DBOperationClass.GetNameByType(type)
        record.status = s
        ' The slots are fixed by offset: fno gets the line ps(2)–ps(3), fno+1 gets the union of
        ' pl, and fno+2 gets the text item.
        EditLine(fno, record, CadObj, ps(2), ps(3))
        EditUnion(fno + 1, record, CadObj, pl, Nothing)
        ' The text anchors are the midpoints of ps(6)–ps(8) and ps(7)–ps(9), rounded by CInt,
        ' which rounds halves to even. For example, X values 10 and 15 give 12.5, which becomes
        ' 12, while 11 and 16 give 13.5, which becomes 14.
        Me.EditFontpc(fno + 2, record, CadObj, New CadLib.PointDouble(CInt((ps(6).X + ps(8).X) / 2), CInt((ps(6).Y + ps(8).Y) / 2)), New CadLib.PointDouble(CInt((ps(7).X + ps(9).X) / 2), CInt((ps(7).Y + ps(9).Y) / 2)))
    End Sub

End Class
