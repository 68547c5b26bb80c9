' Builds the fourteen reference points of a door component set on a wall line, in several layouts,
' and returns them through the ByRef ps array. Each method looks up the current type's dimension
' record with GetCurType, GetPubId and GetMapInfoById, and returns early with ps untouched if the
' type is -1 or no record comes back. Each then halves the wall width and signs the depth offsets
' by flag. It picks which side of pt the component spans by comparing MixPointToPoint with the
' first line endpoint. The points are laid out along the X axis around pt and finally rotated by
' the wall line's angle with pt as the pivot. The methods differ mainly in which record slots feed
' which offsets.
Imports CadLib
Imports CadLib.CadOperation
Imports CadLib.Element
Imports CadLib.ComponentElement

Partial Public Class SetMCDClass
    Inherits DoorClass
    ''' <summary>
    ''' Fills ps with fourteen points taken from record slots 0 to 5: R_Left from slot 0, H from 1,
    ''' R_Right from 2, Wall_H from 3, HL from 4 and HHL from 5. Points 0 to 5 form a two-column,
    ''' three-row grid spanning R_Left along the wall and the half wall width on each side of pt.
    ''' Points 6 to 13 hang off the grid's outer row. If the type is -1 or the record is missing,
    ''' the method returns before ReDim, so the caller's ps keeps whatever it held.
    ''' </summary>
    Private Sub GetPCpsByAngle(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal wallWidth As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)
        If GetCurType() = -1 Then
            Exit Sub
        End If
        Dim mapInfo() As Integer = Nothing
        Dim id As Integer
        ' The record is read at indices 0 through 5, so it must hold at least six values or the
        ' indexing below throws.
        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType), mapInfo)
        If mapInfo Is Nothing Then Exit Sub
        ' Integer division through "/" yields a Double that is rounded back to Integer, so halves
        ' round to even: 240 gives 120, 241 gives 120 and 243 gives 122.
        wallWidth /= 2
        Dim R_Left As Integer = mapInfo(0)
        Dim R_Right As Integer = mapInfo(2)
        Dim L_Length As Integer
        Dim R_Length As Integer
        Dim HL As Integer = mapInfo(4)
        Dim HHL As Integer = mapInfo(5)
        Dim H As Integer = mapInfo(1)
        Dim Wall_H As Integer = mapInfo(3)
        id = GetCurID()
        ' Both lengths use the same expression and are always equal. With R_Left 100 and R_Right
        ' 900 each is 400; with R_Right 901, 400.5 rounds to 400.
        L_Length = (R_Right - R_Left) / 2
        R_Length = (R_Right - R_Left) / 2
        HL = mapInfo(4)
        HHL = mapInfo(5)

        ' ReDim allocates a fresh 14-element array (indices 0 to 13), so none of the caller's
        ' previous contents survive past this point.
        ReDim ps(13)
        Dim p(1) As PointDouble
        p(0) = linept1
        p(1) = linept2
        ' MinPointToX reorders the two-element copy of the endpoints. The comparison below detects
        ' whether the order changed.
        Func.ComponentMath.MinPointToX(p)
        ' When the endpoints come back swapped, flag is negated. This keeps the side offsets tied
        ' to the caller's original endpoint order rather than to the reordered pair.
        If Not Func.ComponentMath.IsSamePoint(p(0), linept1) Then
            flag = 0 - flag
        End If
        ' Multiplying by flag turns the half width and the depth offsets into signed values. A
        ' negative flag mirrors rows 0/1 and 4/5 and the HL and HHL drops to the other side of the
        ' wall line.
        wallWidth = wallWidth * flag
        HL = HL * flag
        HHL = HHL * flag
        ' From here on, the reordered endpoints are used both for the side test and for the
        ' rotation angle.
        linept1 = p(0)
        linept2 = p(1)

        ' Only a flag of exactly 1 takes this branch; -1, or any other value, goes to the Else
        ' branch. The two branches differ only in whether H or Wall_H widens point 10 and point
        ' 11.
        If 1 = flag Then
            ' If MixPointToPoint returns the first endpoint, the grid extends from pt toward +X by
            ' R_Left. For example, pt (1000,0), R_Left 100 and half width 120 give ps(0)
            ' (1100,-120), ps(1) (1000,-120), ps(3) (1000,0) and ps(4) (1100,120).
            If Func.ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + R_Left
                ps(0).Y = pt.Y - wallWidth
                ps(1).X = pt.X
                ps(1).Y = pt.Y - wallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallWidth
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ' Points 6 and 7 lie on the outer row, L_Length beyond the far column and R_Length
                ' before pt's column. Continuing the example with lengths of 400, that gives
                ' (1500,120) and (600,120).
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ' Points 10 and 11 push points 6 and 7 further outward along the row, by H on one
                ' side and Wall_H on the other. Points 12 and 13 then drop by HHL, so with H 30,
                ' Wall_H 20 and HHL 80, ps(12) is (1530,200) and ps(13) is (580,200).
                ps(10).X = ps(6).X + H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - Wall_H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else
                ' Mirrored anchor: the grid now extends from pt toward -X by R_Left, so pt's
                ' column becomes ps(0), ps(2) and ps(4), and pt.X - R_Left becomes the other
                ' column.
                ps(0).X = pt.X
                ps(0).Y = pt.Y - wallWidth
                ps(1).X = pt.X - R_Left
                ps(1).Y = pt.Y - wallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - R_Left
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallWidth
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - Wall_H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        Else
            ' Same layout as the flag 1 case, except that further down point 10 uses Wall_H and
            ' point 11 uses H.
            If Func.ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + R_Left
                ps(0).Y = pt.Y - wallWidth
                ps(1).X = pt.X
                ps(1).Y = pt.Y - wallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallWidth
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ' H and Wall_H trade places here compared with the flag 1 branch, so the two outer
                ' widths swap ends when the side is reversed.
                ps(10).X = ps(6).X + Wall_H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else
                ps(0).X = pt.X
                ps(0).Y = pt.Y - wallWidth
                ps(1).X = pt.X - R_Left
                ps(1).Y = pt.Y - wallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - R_Left
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallWidth
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + Wall_H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        End If
        Dim angle As Double
        ' The angle is measured on the reordered endpoints, from the second to the first.
        ' RotatePoint is given every point with pt as the pivot, so the X-aligned layout follows
        ' the wall's direction.
        angle = Func.ComponentMath.GetLineAngle(linept2, linept1)
        For i As Integer = 0 To ps.Length - 1
            Func.ComponentMath.RotatePoint(ps(i), angle, pt)
        Next
    End Sub
    ''' <summary>
    ''' Uses the same fourteen-point layout and branching as GetPCpsByAngle, reading R_Left, H,
    ''' R_Right and Wall_H from slots 0 to 3. The only difference is that the depth offsets come
    ''' from slots 4 and 5 in a cumulative way.
    ''' </summary>
    Private Sub GetPCpsT(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal wallWidth As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)
        If GetCurType() = -1 Then
            Exit Sub
        End If
        Dim mapInfo() As Integer = Nothing
        Dim id As Integer
        ' The same lookup chain as the other methods. A missing record or a -1 type leaves ps as
        ' the caller passed it.
        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType), mapInfo)
        If mapInfo Is Nothing Then Exit Sub
        ' Half wall width rounded half to even through Integer assignment, e.g. 250 becomes 125.
        wallWidth /= 2
        Dim R_Left As Integer = mapInfo(0)
        Dim R_Right As Integer = mapInfo(2)
        Dim L_Length As Integer
        Dim R_Length As Integer
        Dim HL As Integer = mapInfo(4)
        Dim HHL As Integer = mapInfo(5)
        Dim H As Integer = mapInfo(1)
        Dim Wall_H As Integer = mapInfo(3)
        id = GetCurID()
        L_Length = (R_Right - R_Left) / 2
        R_Length = (R_Right - R_Left) / 2
        ' These lines overwrite the initial values from the declarations. HL becomes slot 5 and
        ' HHL becomes the sum of slots 4 and 5, so with slot 4 at 60 and slot 5 at 40, points 8
        ' and 9 drop 40 and points 12 and 13 drop 100.
        HL = mapInfo(5)
        HHL = mapInfo(4) + mapInfo(5)

        ReDim ps(13)
        Dim p(1) As PointDouble
        p(0) = linept1
        p(1) = linept2
        Func.ComponentMath.MinPointToX(p)
        ' Negates flag when the endpoint order changed, as in the other methods, so the signed
        ' offsets below keep the caller's intended side.
        If Not Func.ComponentMath.IsSamePoint(p(0), linept1) Then
            flag = 0 - flag
        End If
        wallWidth = wallWidth * flag
        HL = HL * flag
        HHL = HHL * flag
        linept1 = p(0)
        linept2 = p(1)

        ' A flag of 1 after normalisation uses H for point 10 and Wall_H for point 11; any other
        ' value swaps them.
        If 1 = flag Then
            ' The MixPointToPoint result decides whether the span R_Left runs from pt toward +X
            ' (first endpoint) or toward -X.
            If Func.ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + R_Left
                ps(0).Y = pt.Y - wallWidth
                ps(1).X = pt.X
                ps(1).Y = pt.Y - wallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallWidth
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - Wall_H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else
                ps(0).X = pt.X
                ps(0).Y = pt.Y - wallWidth
                ps(1).X = pt.X - R_Left
                ps(1).Y = pt.Y - wallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - R_Left
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallWidth
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - Wall_H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        Else
            ' Mirror-side branch: the grid is the same, but H and Wall_H exchange roles for points
            ' 10 and 11.
            If Func.ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + R_Left
                ps(0).Y = pt.Y - wallWidth
                ps(1).X = pt.X
                ps(1).Y = pt.Y - wallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallWidth
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + Wall_H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else
                ps(0).X = pt.X
                ps(0).Y = pt.Y - wallWidth
                ps(1).X = pt.X - R_Left
                ps(1).Y = pt.Y - wallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - R_Left
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallWidth
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + Wall_H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        End If
        Dim angle As Double
        ' The pivot is pt and the angle comes from the reordered endpoints, so the result does not
        ' depend on which endpoint the caller passed first.
        angle = Func.ComponentMath.GetLineAngle(linept2, linept1)
        For i As Integer = 0 To ps.Length - 1
            Func.ComponentMath.RotatePoint(ps(i), angle, pt)
        Next
    End Sub
    ''' <summary>
    ''' Same fourteen-point layout and branching as the other wall-width methods, but the record is
    ''' mapped differently. R_Left is slot 0, R_Right slot 4, Wall_H slot 3 and H slot 5, while the
    ''' depth offsets come from slots 1 and 2.
    ''' </summary>
    Private Sub GetRectLPCps(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal WallWidth As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)
        If GetCurType() = -1 Then
            Exit Sub
        End If
        Dim mapInfo() As Integer = Nothing
        Dim id As Integer
        ' The record is indexed up to slot 5, so it needs at least six entries.
        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType), mapInfo)
        If mapInfo Is Nothing Then Exit Sub
        WallWidth /= 2
        ' R_Right comes from slot 4 here instead of slot 2, so L_Length and R_Length are half of
        ' slot 4 minus slot 0.
        Dim R_Left As Integer = mapInfo(0)
        Dim R_Right As Integer = mapInfo(4)
        Dim L_Length As Integer
        Dim R_Length As Integer
        Dim HL As Integer = mapInfo(1)
        Dim HHL As Integer = mapInfo(2)
        Dim H As Integer = mapInfo(5)
        Dim Wall_H As Integer = mapInfo(3)
        id = GetCurID()
        L_Length = (R_Right - R_Left) / 2
        R_Length = (R_Right - R_Left) / 2
        ' HL is slot 1 and HHL is the running total of slots 1 and 2. For slots 1 = 50 and 2 = 30,
        ' points 8 and 9 drop 50 and points 12 and 13 drop 80.
        HL = mapInfo(1)
        HHL = mapInfo(1) + mapInfo(2)

        ReDim ps(13)
        Dim p(1) As PointDouble
        p(0) = linept1
        p(1) = linept2
        Func.ComponentMath.MinPointToX(p)
        ' Negates flag when MinPointToX changed the endpoint order, keeping the signed offsets on
        ' the side the caller asked for.
        If Not Func.ComponentMath.IsSamePoint(p(0), linept1) Then
            flag = 0 - flag
        End If
        WallWidth = WallWidth * flag
        HL = HL * flag
        HHL = HHL * flag
        linept1 = p(0)
        linept2 = p(1)

        ' A flag of exactly 1 puts H on point 10 and Wall_H on point 11; the Else branch swaps
        ' them.
        If 1 = flag Then
            ' Side test: matching the first endpoint anchors the span at pt and extends it toward
            ' +X; otherwise it ends at pt.
            If Func.ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + R_Left
                ps(0).Y = pt.Y - WallWidth
                ps(1).X = pt.X
                ps(1).Y = pt.Y - WallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + WallWidth
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - Wall_H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else
                ps(0).X = pt.X
                ps(0).Y = pt.Y - WallWidth
                ps(1).X = pt.X - R_Left
                ps(1).Y = pt.Y - WallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - R_Left
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + WallWidth
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - Wall_H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        Else
            ' Reversed side: the grid is identical, and only the H and Wall_H assignments for
            ' points 10 and 11 differ.
            If Func.ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + R_Left
                ps(0).Y = pt.Y - WallWidth
                ps(1).X = pt.X
                ps(1).Y = pt.Y - WallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + WallWidth
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + Wall_H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else
                ps(0).X = pt.X
                ps(0).Y = pt.Y - WallWidth
                ps(1).X = pt.X - R_Left
                ps(1).Y = pt.Y - WallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - R_Left
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + WallWidth
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + Wall_H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        End If
        Dim angle As Double
        ' Rotates every point about pt by the angle of the reordered wall line, from the second
        ' endpoint to the first.
        angle = Func.ComponentMath.GetLineAngle(linept2, linept1)
        For i As Integer = 0 To ps.Length - 1
            Func.ComponentMath.RotatePoint(ps(i), angle, pt)
        Next
    End Sub
    ''' <summary>
    ''' Mirrors GetRectLPCps exactly, except that H now comes from slot 3 and Wall_H from slot 5. As
    ''' a result, the outer widths at points 10 and 11 are the reverse of those in GetRectLPCps for
    ''' the same record and flag.
    ''' </summary>
    Private Sub GetRectRPCps(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal WallWidth As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)
        If GetCurType() = -1 Then
            Exit Sub
        End If
        Dim mapInfo() As Integer = Nothing
        Dim id As Integer
        ' The same type and record lookup with early exits. On either exit ps is left as passed
        ' in.
        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType), mapInfo)
        If mapInfo Is Nothing Then Exit Sub
        ' Half wall width, rounded half to even when the width is odd.
        WallWidth /= 2


        Dim R_Left As Integer = mapInfo(0)
        Dim R_Right As Integer = mapInfo(4)
        Dim L_Length As Integer
        Dim R_Length As Integer
        Dim HL As Integer = mapInfo(1)
        Dim HHL As Integer = mapInfo(2)
        ' H and Wall_H are read from the slots opposite to GetRectLPCps, so point 10 gets slot 3
        ' and point 11 gets slot 5 when flag is 1.
        Dim H As Integer = mapInfo(3)
        Dim Wall_H As Integer = mapInfo(5)
        id = GetCurID()
        L_Length = (R_Right - R_Left) / 2
        R_Length = (R_Right - R_Left) / 2
        HL = mapInfo(1)
        ' HHL is cumulative: slot 1 plus slot 2, measured from the outer row just as HL is.
        HHL = mapInfo(1) + mapInfo(2)

        ReDim ps(13)
        Dim p(1) As PointDouble
        p(0) = linept1
        p(1) = linept2
        Func.ComponentMath.MinPointToX(p)
        ' Negating flag on a swapped endpoint order keeps the signs below on the caller's chosen
        ' side.
        If Not Func.ComponentMath.IsSamePoint(p(0), linept1) Then
            flag = 0 - flag
        End If

        WallWidth = WallWidth * flag
        HL = HL * flag
        HHL = HHL * flag
        linept1 = p(0)
        linept2 = p(1)

        ' Only a flag of 1 after normalisation takes this branch; the Else branch exchanges H and
        ' Wall_H for points 10 and 11.
        If 1 = flag Then
            If Func.ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + R_Left
                ps(0).Y = pt.Y - WallWidth
                ps(1).X = pt.X
                ps(1).Y = pt.Y - WallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + WallWidth
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - Wall_H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else
                ps(0).X = pt.X
                ps(0).Y = pt.Y - WallWidth
                ps(1).X = pt.X - R_Left
                ps(1).Y = pt.Y - WallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - R_Left
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + WallWidth
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - Wall_H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        Else
            ' Same side test via MixPointToPoint. It chooses whether the grid spans from pt toward
            ' +X or toward -X.
            If Func.ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + R_Left
                ps(0).Y = pt.Y - WallWidth
                ps(1).X = pt.X
                ps(1).Y = pt.Y - WallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + WallWidth
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + Wall_H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else
                ps(0).X = pt.X
                ps(0).Y = pt.Y - WallWidth
                ps(1).X = pt.X - R_Left
                ps(1).Y = pt.Y - WallWidth
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - R_Left
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + WallWidth
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + L_Length
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - R_Length
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + HL
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + Wall_H
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - H
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + HHL
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        End If
        Dim angle As Double
        ' The angle uses the reordered endpoints, and the pivot is pt for every point.
        angle = Func.ComponentMath.GetLineAngle(linept2, linept1)
        For i As Integer = 0 To ps.Length - 1
            Func.ComponentMath.RotatePoint(ps(i), angle, pt)
        Next
    End Sub
    ''' <summary>
    ''' Builds the fourteen points for a layout whose two outer points are centred on the span
    ''' instead of offset from its ends. R_Left and R_Right both read slot 0, so L_Length and
    ''' R_Length are always 0, which makes points 6 and 7 coincide with points 4 and 5. Unlike the
    ''' other methods, it does not reorder the endpoints or normalise flag, and it has no flag
    ''' branch.
    ''' </summary>
    Private Sub GetTXPCps(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal WallWidth As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)
        If GetCurType() = -1 Then
            Exit Sub
        End If
        Dim mapInfo() As Integer = Nothing
        Dim id As Integer
        ' The same lookup chain; a -1 type or missing record leaves ps unchanged.
        Func.DBOperationClass.GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType), mapInfo)
        If mapInfo Is Nothing Then Exit Sub

        WallWidth /= 2

        ' The span along the wall is L, from slot 1. H and Wall_H both read slot 2, so the outward
        ' widths are equal on both sides.
        Dim L As Integer = mapInfo(1)
        Dim R_Left As Integer = mapInfo(0)
        Dim R_Right As Integer = mapInfo(0)
        Dim L_Length As Integer
        Dim R_Length As Integer
        Dim HL As Integer = mapInfo(4)
        Dim HHL As Integer = mapInfo(3)
        Dim H As Integer = mapInfo(2)
        Dim Wall_H As Integer = mapInfo(2)
        id = GetCurID()
        ' With R_Right equal to R_Left, both lengths are always zero, so the Math.Abs has no
        ' effect on the result.
        L_Length = Math.Abs((R_Right - R_Left) / 2)
        R_Length = Math.Abs((R_Right - R_Left) / 2)
        HL = mapInfo(4)
        ' HL is slot 4 and HHL is slot 3 plus slot 4, so points 12 and 13 always sit HHL below the
        ' outer row, past points 8 and 9.
        HHL = mapInfo(3) + mapInfo(4)

        ' Because flag is never normalised here, any value scales the offsets directly. For
        ' example, a flag of 2 doubles the half width, HL and HHL instead of just choosing a side.
        WallWidth = WallWidth * flag
        HL = HL * flag
        HHL = HHL * flag
        ReDim ps(13)
        ' The side test uses the endpoints in the order the caller gave them, since this method
        ' does not reorder them first.
        If Func.ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
            ps(0).X = pt.X + L
            ps(0).Y = pt.Y - WallWidth
            ps(1).X = pt.X
            ps(1).Y = pt.Y - WallWidth
            ps(2).X = ps(0).X
            ps(2).Y = pt.Y
            ps(3).X = pt.X
            ps(3).Y = pt.Y
            ps(4).X = ps(0).X
            ps(4).Y = pt.Y + WallWidth
            ps(5).X = pt.X
            ps(5).Y = ps(4).Y
            ps(6).X = ps(4).X + L_Length
            ps(6).Y = ps(4).Y
            ps(7).X = ps(5).X - R_Length
            ps(7).Y = ps(6).Y
            ' Points 8 and 9 straddle the middle of the span, H apart. With pt.X 0, L 900 and H
            ' 100, ps(8).X is 500 and ps(9).X is 400.
            ps(8).X = pt.X + L / 2 + H / 2
            ps(8).Y = ps(6).Y + HL
            ps(9).X = pt.X + L / 2 - H / 2
            ps(9).Y = ps(8).Y
            ' Points 10 and 11 extend the outer row by Wall_H past both ends. Continuing the
            ' example, they land at 1000 and -100, while points 12 and 13 reuse the centred X of
            ' points 8 and 9.
            ps(10).X = ps(6).X + Wall_H
            ps(10).Y = ps(6).Y
            ps(11).X = ps(7).X - Wall_H
            ps(11).Y = ps(7).Y
            ps(12).X = ps(8).X
            ps(12).Y = ps(10).Y + HHL
            ps(13).X = ps(9).X
            ps(13).Y = ps(12).Y
        Else
            ps(0).X = pt.X
            ps(0).Y = pt.Y - WallWidth
            ps(1).X = pt.X - L
            ps(1).Y = pt.Y - WallWidth
            ps(2).X = ps(0).X
            ps(2).Y = pt.Y
            ps(3).X = pt.X - L
            ps(3).Y = pt.Y
            ps(4).X = ps(0).X
            ps(4).Y = pt.Y + WallWidth
            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y
            ps(6).X = ps(4).X + L_Length
            ps(6).Y = ps(4).Y
            ps(7).X = ps(5).X - R_Length
            ps(7).Y = ps(6).Y
            ' Mirrored span ending at pt: with pt.X 0, L 900 and H 100, ps(8).X is -400 and
            ' ps(9).X is -500, still centred on the span's middle.
            ps(8).X = pt.X - L / 2 + H / 2
            ps(8).Y = ps(6).Y + HL
            ps(9).X = pt.X - L / 2 - H / 2
            ps(9).Y = ps(8).Y
            ps(10).X = ps(6).X + Wall_H
            ps(10).Y = ps(6).Y
            ps(11).X = ps(7).X - Wall_H
            ps(11).Y = ps(7).Y
            ps(12).X = ps(8).X
            ps(12).Y = ps(10).Y + HHL
            ps(13).X = ps(9).X
            ps(13).Y = ps(12).Y
        End If

        Dim angle As Double
        ' The angle here comes from the caller's endpoint order, not a reordered pair, and every
        ' point is pivoted about pt.
        angle = Func.ComponentMath.GetLineAngle(linept2, linept1)
        For i As Integer = 0 To ps.Length - 1
            Func.ComponentMath.RotatePoint(ps(i), angle, pt)
        Next
    End Sub
End Class
