' Builds the fourteen outline points of a door component from its stored dimension table, either
' against a straight wall line or along an arc wall. The three straight-wall methods follow one
' pattern. Each looks up the current type's table, halves the wall width, and reorders the line
' ends with MinPointToX, turning that order into a side sign. It then lays out points in an
' axis-aligned frame at pt and rotates them all about pt onto the line. The arc method takes its
' type and wall thickness as inputs, converts lengths into angles on the arc radius, and places
' point pairs on concentric arcs. Every method writes the ByRef ps array and leaves it as passed
' in when an early exit fires.
Imports System.Math

Imports CADLib.PointDouble
Imports System.Windows.Forms
Imports Func.DBOperationClass
Imports Func.ComponentMath
Imports System.Data.SqlServerCe


Partial Public Class SetMCDClass
    Inherits DoorClass

    ''' <summary>
    ''' Fills ps with 14 points in pairs or rows: 0–5 are three rows across the wall at pt.Y−W, pt.Y
    ''' and pt.Y+W, 6–7 widen the outer row by y1 per side, and 8–9 and 12–13 lie beyond it. 10–11
    ''' extend the outer row by 100 on one side and by on the other.
    ''' </summary>
    Private Sub GetTXLPCps(ByVal pt As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble, ByVal WallWidth As Integer, ByVal flag As Integer, ByRef ps() As CadLib.PointDouble)

        ' On these exits ps is not resized, so a caller cannot assume 14 entries.
        If GetCurType() = -1 Then
            Exit Sub
        End If

        Dim dbMapinfo() As Integer = Nothing
        ' GetMapInfoById fills dbMapinfo through ByRef, and Nothing after the call means no table
        ' for this type.
        GetMapInfoById(GetPubId(GetCurType()), dbMapinfo)

        If dbMapinfo Is Nothing Then
            Exit Sub
        End If

        ' The Double quotient is narrowed back to Integer with banker's rounding, e.g. 240 gives
        ' 120, 250 gives 125 and 125 gives 62.
        WallWidth = WallWidth / 2 '得到 直接输入的宽度*0.5
        Dim bx As Integer = dbMapinfo(1)
        Dim ax As Integer = dbMapinfo(0)
        Dim by As Integer = dbMapinfo(5)
        Dim ay As Integer = dbMapinfo(4)
        ' y1 is half the difference of entries 0 and 1, made positive, e.g. ax 1000 and bx 900
        ' give 50; it widens the outer row on each side.
        Dim y1 As Integer = Abs(CInt((ax - bx) / 2))

        Dim y3 As Integer = dbMapinfo(2)
        ' y4 is cumulative from the same base as y3, so the ps(12)/ps(13) row lies dbMapinfo(3)
        ' beyond the ps(8)/ps(9) row.
        Dim y4 As Integer = dbMapinfo(2) + dbMapinfo(3)
        ' ReDim replaces the caller's array with a fresh 14-element one.
        ReDim ps(13)
        Dim getpts(1) As CadLib.PointDouble
        getpts(0) = linept1
        getpts(1) = linept2
        ' MinPointToX reorders the two-point copy in place; comparing its first entry with linept1
        ' then shows whether the caller's order was reversed.
        MinPointToX(getpts)
        ' Negating flag for a reversed line keeps the offsets on the same physical side of the
        ' wall whichever way the line was passed.
        If Not IsSamePoint(getpts(0), linept1) Then
            flag = -flag
        End If
        ' From here the sign in flag is carried by WallWidth, y3 and y4, so with flag −1 and half
        ' width 120 the ps(0)/ps(1) row moves to pt.Y+120 and the far rows go toward negative Y.
        WallWidth = WallWidth * flag
        y3 = y3 * flag
        y4 = y4 * flag
        linept1 = getpts(0)
        linept2 = getpts(1)
        ' Any value other than 1 after the flip takes the Else branch, which differs only in which
        ' side gets the fixed 100 and which gets by.
        If flag = 1 Then 'OK
            ' This test picks whether the opening runs from pt toward +X (width bx) or from pt
            ' back toward −X.
            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ' Worked case: pt (1000,0), bx 900, half width 120 give ps(0) (1900,−120), ps(1)
                ' (1000,−120), ps(4) (1900,120), ps(5) (1000,120); with y1 50, ps(6) is (1950,120)
                ' and ps(7) is (950,120).
                ps(0).X = pt.X + bx '1
                ps(0).Y = (pt.Y - WallWidth)
                ps(1).X = (pt.X)
                ps(1).Y = (pt.Y - WallWidth)
                ps(2).X = ps(0).X
                ps(2).Y = (pt.Y)
                ps(3).X = (pt.X)
                ps(3).Y = (pt.Y)
                ps(4).X = ps(0).X
                ps(4).Y = (pt.Y + WallWidth)
                ps(5).X = (pt.X)
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + y1
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - y1
                ps(7).Y = ps(6).Y
                ' ps(8) and ps(9) are centred on the opening's middle, pt.X + bx/2, spread ay/2
                ' either side, and sit y3 beyond the outer row.
                ps(8).X = (pt.X + bx / 2) + ay / 2
                ps(8).Y = ps(6).Y + y3
                ps(9).X = (pt.X + bx / 2) - ay / 2
                ps(9).Y = ps(8).Y
                ' In this flag branch the fixed extension of 100 goes to the ps(6) side and by
                ' goes to the ps(7) side.
                ps(10).X = ps(6).X + 100
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - by
                ps(11).Y = ps(7).Y
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + y4
                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y

            Else

                ' Mirror of the case above: the opening spans pt.X−bx to pt.X, so ps(0), ps(2) and
                ' ps(4) sit at pt and the odd indices at the far end.
                ps(0).X = (pt.X)
                ps(0).Y = (pt.Y - WallWidth)
                ps(1).X = (pt.X - bx)
                ps(1).Y = (pt.Y - WallWidth)
                ps(2).X = ps(0).X
                ps(2).Y = (pt.Y)
                ps(3).X = (pt.X - bx)
                ps(3).Y = (pt.Y)
                ps(4).X = ps(0).X
                ps(4).Y = (pt.Y + WallWidth)
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + y1
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - y1
                ps(7).Y = ps(6).Y
                ' The centre of the opening is now pt.X − bx/2.
                ps(8).X = (pt.X - bx / 2) + ay / 2
                ps(8).Y = ps(6).Y + y3
                ps(9).X = (pt.X - bx / 2) - ay / 2
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + 100
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - by
                ps(11).Y = ps(7).Y
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + y4
                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y
            End If
        Else

            ' With the other flag sign the extensions swap sides, giving by past ps(6) and 100
            ' past ps(7).
            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                'OK
                ps(0).X = (pt.X + bx)
                ps(0).Y = (pt.Y - WallWidth)
                ps(1).X = (pt.X)
                ps(1).Y = (pt.Y - WallWidth)
                ps(2).X = ps(0).X
                ps(2).Y = (pt.Y)
                ps(3).X = (pt.X)
                ps(3).Y = (pt.Y)
                ps(4).X = ps(0).X
                ps(4).Y = (pt.Y + WallWidth)
                ps(5).X = (pt.X)
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + y1
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - y1
                ps(7).Y = ps(6).Y
                ps(8).X = (pt.X + bx / 2) + ay / 2
                ps(8).Y = ps(6).Y + y3
                ps(9).X = (pt.X + bx / 2) - ay / 2
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + by
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - 100
                ps(11).Y = ps(7).Y
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + y4
                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y
            Else
                ps(0).X = (pt.X)
                ps(0).Y = (pt.Y - WallWidth)
                ps(1).X = (pt.X - bx)
                ps(1).Y = (pt.Y - WallWidth)
                ps(2).X = ps(0).X
                ps(2).Y = (pt.Y)
                ps(3).X = (pt.X - bx)
                ps(3).Y = (pt.Y)
                ps(4).X = ps(0).X
                ps(4).Y = (pt.Y + WallWidth)
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + y1
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - y1
                ps(7).Y = ps(6).Y
                ps(8).X = (pt.X - bx / 2) + ay / 2
                ps(8).Y = ps(6).Y + y3
                ps(9).X = (pt.X - bx / 2) - ay / 2
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + by
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - 100
                ps(11).Y = ps(7).Y
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + y4
                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y
            End If
        End If
        ' All points were built in a frame with X along the sorted line; rotating each about pt by
        ' GetLineAngle of the sorted ends turns the whole shape onto the wall.
        Dim lineangle As Double = GetLineAngle(linept2, linept1)
        For pi As Integer = 0 To ps.Length - 1
            RotatePoint(ps(pi), lineangle, pt)
        Next
    End Sub
    ''' <summary>
    ''' Same layout as GetTXLPCps. It reads by from entry 3 and ay from entry 5, builds y4 from
    ''' entries 2 and 4, and places the fixed 100 on the opposite side to GetTXLPCps.
    ''' </summary>
    Private Sub GetTXRPCps(ByVal pt As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble, ByVal WallWidth As Integer, ByVal flag As Integer, ByRef ps() As CadLib.PointDouble)

        If GetCurType() = -1 Then
            Exit Sub
        End If

        Dim dbMapinfo() As Integer = Nothing
        GetMapInfoById(GetPubId(GetCurType()), dbMapinfo)

        If dbMapinfo Is Nothing Then
            Exit Sub
        End If

        WallWidth = WallWidth / 2 '得到 直接输入的宽度*0.5
        Dim bx As Integer = dbMapinfo(1)
        Dim ax As Integer = dbMapinfo(0)
        ' by and ay come from entries 3 and 5 here, the reverse of GetTXLPCps, which reads them
        ' from 5 and 4.
        Dim by As Integer = dbMapinfo(3)
        Dim ay As Integer = dbMapinfo(5)
        Dim y1 As Integer = Abs(CInt((ax - bx) / 2))

        Dim y3 As Integer = dbMapinfo(2)
        ' The far row lies dbMapinfo(4) beyond the ps(8)/ps(9) row.
        Dim y4 As Integer = dbMapinfo(2) + dbMapinfo(4)
        ReDim ps(13)
        Dim getpts(1) As CadLib.PointDouble
        getpts(0) = linept1
        getpts(1) = linept2
        MinPointToX(getpts)
        If Not IsSamePoint(getpts(0), linept1) Then
            flag = -flag
        End If
        WallWidth = WallWidth * flag
        y3 = y3 * flag
        y4 = y4 * flag
        linept1 = getpts(0)
        linept2 = getpts(1)
        If flag = 1 Then 'OK
            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + bx '1
                ps(0).Y = (pt.Y - WallWidth)
                ps(1).X = (pt.X)
                ps(1).Y = (pt.Y - WallWidth)
                ps(2).X = ps(0).X
                ps(2).Y = (pt.Y)
                ps(3).X = (pt.X)
                ps(3).Y = (pt.Y)
                ps(4).X = ps(0).X
                ps(4).Y = (pt.Y + WallWidth)
                ps(5).X = (pt.X)
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + y1
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - y1
                ps(7).Y = ps(6).Y
                ps(8).X = (pt.X + bx / 2) + ay / 2
                ps(8).Y = ps(6).Y + y3
                ps(9).X = (pt.X + bx / 2) - ay / 2
                ps(9).Y = ps(8).Y
                ' For flag 1 by goes past ps(6) and 100 past ps(7), the mirror of GetTXLPCps.
                ps(10).X = ps(6).X + by
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - 100
                ps(11).Y = ps(7).Y
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + y4
                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y

            Else

                ps(0).X = (pt.X)
                ps(0).Y = (pt.Y - WallWidth)
                ps(1).X = (pt.X - bx)
                ps(1).Y = (pt.Y - WallWidth)
                ps(2).X = ps(0).X
                ps(2).Y = (pt.Y)
                ps(3).X = (pt.X - bx)
                ps(3).Y = (pt.Y)
                ps(4).X = ps(0).X
                ps(4).Y = (pt.Y + WallWidth)
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + y1
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - y1
                ps(7).Y = ps(6).Y
                ps(8).X = (pt.X - bx / 2) + ay / 2
                ps(8).Y = ps(6).Y + y3
                ps(9).X = (pt.X - bx / 2) - ay / 2
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + by
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - 100
                ps(11).Y = ps(7).Y
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + y4
                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y
            End If
        Else

            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                'OK
                ps(0).X = (pt.X + bx)
                ps(0).Y = (pt.Y - WallWidth)
                ps(1).X = (pt.X)
                ps(1).Y = (pt.Y - WallWidth)
                ps(2).X = ps(0).X
                ps(2).Y = (pt.Y)
                ps(3).X = (pt.X)
                ps(3).Y = (pt.Y)
                ps(4).X = ps(0).X
                ps(4).Y = (pt.Y + WallWidth)
                ps(5).X = (pt.X)
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + y1
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - y1
                ps(7).Y = ps(6).Y
                ps(8).X = (pt.X + bx / 2) + ay / 2
                ps(8).Y = ps(6).Y + y3
                ps(9).X = (pt.X + bx / 2) - ay / 2
                ps(9).Y = ps(8).Y
                ' For the other flag sign, 100 goes past ps(6) and by past ps(7).
                ps(10).X = ps(6).X + 100
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - by
                ps(11).Y = ps(7).Y
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + y4
                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y
            Else
                ps(0).X = (pt.X)
                ps(0).Y = (pt.Y - WallWidth)
                ps(1).X = (pt.X - bx)
                ps(1).Y = (pt.Y - WallWidth)
                ps(2).X = ps(0).X
                ps(2).Y = (pt.Y)
                ps(3).X = (pt.X - bx)
                ps(3).Y = (pt.Y)
                ps(4).X = ps(0).X
                ps(4).Y = (pt.Y + WallWidth)
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + y1
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - y1
                ps(7).Y = ps(6).Y
                ps(8).X = (pt.X - bx / 2) + ay / 2
                ps(8).Y = ps(6).Y + y3
                ps(9).X = (pt.X - bx / 2) - ay / 2
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + 100
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - by
                ps(11).Y = ps(7).Y
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + y4
                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y
            End If
        End If
        ' Same rotation about pt as in GetTXLPCps, so the local layout follows the wall line.
        Dim lineangle As Double = GetLineAngle(linept2, linept1)
        For pi As Integer = 0 To ps.Length - 1
            RotatePoint(ps(pi), lineangle, pt)
        Next
    End Sub

    ''' <summary>
    ''' Same layout again, but the middle pair ps(8)/ps(9) is spread by c/2 instead of ay/2. Both
    ''' outer extensions come from the table (ay and cy), so neither side uses the fixed 100.
    ''' </summary>
    Private Sub GetTXDPCps(ByVal pt As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble, ByVal WallWidth As Integer, ByVal flag As Integer, ByRef ps() As CadLib.PointDouble)

        If GetCurType() = -1 Then
            Exit Sub
        End If

        Dim dbMapinfo() As Integer = Nothing
        GetMapInfoById(GetPubId(GetCurType()), dbMapinfo)

        If dbMapinfo Is Nothing Then
            Exit Sub
        End If

        WallWidth = WallWidth / 2 '得到 直接输入的宽度*0.5
        Dim bx As Integer = dbMapinfo(1)
        Dim ax As Integer = dbMapinfo(0)
        ' Four table entries feed the shape here: ay from 3, c from 5 and cy from 6, with entry 4
        ' only in y4.
        Dim ay As Integer = dbMapinfo(3)
        Dim cy As Integer = dbMapinfo(6)
        Dim c As Integer = dbMapinfo(5)
        Dim y1 As Integer = Abs(CInt((ax - bx) / 2))

        Dim y3 As Integer = dbMapinfo(2)
        Dim y4 As Integer = dbMapinfo(2) + dbMapinfo(4)
        ReDim ps(13)
        Dim getpts(1) As CadLib.PointDouble
        getpts(0) = linept1
        getpts(1) = linept2
        MinPointToX(getpts)
        If Not IsSamePoint(getpts(0), linept1) Then
            flag = -flag
        End If
        WallWidth = WallWidth * flag
        y3 = y3 * flag
        y4 = y4 * flag
        linept1 = getpts(0)
        linept2 = getpts(1)
        If flag = 1 Then 'OK
            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + bx '1
                ps(0).Y = (pt.Y - WallWidth)
                ps(1).X = (pt.X)
                ps(1).Y = (pt.Y - WallWidth)
                ps(2).X = ps(0).X
                ps(2).Y = (pt.Y)
                ps(3).X = (pt.X)
                ps(3).Y = (pt.Y)
                ps(4).X = ps(0).X
                ps(4).Y = (pt.Y + WallWidth)
                ps(5).X = (pt.X)
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + y1
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - y1
                ps(7).Y = ps(6).Y
                ' c sets the half-spread of the middle pair, e.g. bx 900 and c 600 put ps(8).X at
                ' pt.X+750 and ps(9).X at pt.X+150.
                ps(8).X = (pt.X + bx / 2) + c / 2
                ps(8).Y = ps(6).Y + y3
                ps(9).X = (pt.X + bx / 2) - c / 2
                ps(9).Y = ps(8).Y
                ' For flag 1 ay extends past ps(6) and cy past ps(7).
                ps(10).X = ps(6).X + ay
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - cy
                ps(11).Y = ps(7).Y
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + y4
                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y

            Else

                ps(0).X = (pt.X)
                ps(0).Y = (pt.Y - WallWidth)
                ps(1).X = (pt.X - bx)
                ps(1).Y = (pt.Y - WallWidth)
                ps(2).X = ps(0).X
                ps(2).Y = (pt.Y)
                ps(3).X = (pt.X - bx)
                ps(3).Y = (pt.Y)
                ps(4).X = ps(0).X
                ps(4).Y = (pt.Y + WallWidth)
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + y1
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - y1
                ps(7).Y = ps(6).Y
                ps(8).X = (pt.X - bx / 2) + c / 2
                ps(8).Y = ps(6).Y + y3
                ps(9).X = (pt.X - bx / 2) - c / 2
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + ay
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - cy
                ps(11).Y = ps(7).Y
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + y4
                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y
            End If
        Else

            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                'OK
                ps(0).X = (pt.X + bx)
                ps(0).Y = (pt.Y - WallWidth)
                ps(1).X = (pt.X)
                ps(1).Y = (pt.Y - WallWidth)
                ps(2).X = ps(0).X
                ps(2).Y = (pt.Y)
                ps(3).X = (pt.X)
                ps(3).Y = (pt.Y)
                ps(4).X = ps(0).X
                ps(4).Y = (pt.Y + WallWidth)
                ps(5).X = (pt.X)
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + y1
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - y1
                ps(7).Y = ps(6).Y
                ps(8).X = (pt.X + bx / 2) + c / 2
                ps(8).Y = ps(6).Y + y3
                ps(9).X = (pt.X + bx / 2) - c / 2
                ps(9).Y = ps(8).Y
                ' For the other flag sign the two extensions trade sides, giving cy past ps(6) and
                ' ay past ps(7).
                ps(10).X = ps(6).X + cy
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - ay
                ps(11).Y = ps(7).Y
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + y4
                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y
            Else
                ps(0).X = (pt.X)
                ps(0).Y = (pt.Y - WallWidth)
                ps(1).X = (pt.X - bx)
                ps(1).Y = (pt.Y - WallWidth)
                ps(2).X = ps(0).X
                ps(2).Y = (pt.Y)
                ps(3).X = (pt.X - bx)
                ps(3).Y = (pt.Y)
                ps(4).X = ps(0).X
                ps(4).Y = (pt.Y + WallWidth)
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + y1
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - y1
                ps(7).Y = ps(6).Y
                ps(8).X = (pt.X - bx / 2) + c / 2
                ps(8).Y = ps(6).Y + y3
                ps(9).X = (pt.X - bx / 2) - c / 2
                ps(9).Y = ps(8).Y
                ps(10).X = ps(6).X + cy
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - ay
                ps(11).Y = ps(7).Y
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + y4
                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y
            End If
        End If
        ' Rotation about pt onto the sorted line, as in the other two straight-wall methods.
        Dim lineangle As Double = GetLineAngle(linept2, linept1)
        For pi As Integer = 0 To ps.Length - 1
            RotatePoint(ps(pi), lineangle, pt)
        Next
    End Sub

    ''' <summary>
    ''' Arc counterpart: the type comes from Type rather than GetCurType, and the half thickness
    ''' from GetWallPlyByFid. Points are found by angles on circles about Arc.OriginPt, so no
    ''' rotation pass follows.
    ''' </summary>
    Private Sub GetArcPCps(ByVal pt As CadLib.PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As CadLib.PointDouble, ByVal Type As Integer)

        ' On these exits ps is left as passed in.
        If Type = -1 Then
            Exit Sub
        End If

        Dim dbMapinfo() As Integer = Nothing
        ' ps is also untouched when no table exists for Type or the wall thickness lookup returns
        ' −1.
        GetMapInfoById(GetPubId(Type), dbMapinfo)

        If dbMapinfo Is Nothing Then
            Exit Sub
        End If

        ' C_一半是多数 is the angle the length dbMapinfo(0) spans on the arc, and the other three scale
        ' it by length ratios. E.g. entries 0..3 of 900, 60, 1000, 40 give 中间方块宽 C×50/900, 立柱总
        ' C×110/900 and 内墙镜 C×90/900. Entry 0 of zero makes these Double divisions infinite or
        ' NaN.
        Dim C_一半是多数, 中间方块宽, 立柱总, 内墙镜 As Double
        Dim ArcTowPs() As CadLib.PointDouble
        Dim angle As Double
        '1
        Dim y2 As Integer = dbMapinfo(0)
        ' A return of −1 stops here, before ps is resized.
        Dim y5 As Integer = GetWallPlyByFid(fno, fid)
        If y5 = -1 Then Exit Sub
        ' Halved with banker's rounding, so each face lies this far inside or outside Arc.Radius.
        y5 = y5 / 2
        '2
        Dim y61 As Integer = dbMapinfo(5)
        ' As on straight walls, y62 is cumulative, so the last pair lies dbMapinfo(4) beyond the
        ' y61 pair.
        Dim y62 As Integer = dbMapinfo(5) + dbMapinfo(4)

        'To radian
        C_一半是多数 = GetArcAngleByLength(Arc.Radius, y2)
        '角度乘 
        中间方块宽 = (dbMapinfo(2) - dbMapinfo(0)) / 2 / dbMapinfo(0) * C_一半是多数
        立柱总 = ((dbMapinfo(2) - dbMapinfo(0)) / 2 + dbMapinfo(1)) / dbMapinfo(0) * C_一半是多数
        内墙镜 = ((dbMapinfo(2) - dbMapinfo(0)) / 2 + dbMapinfo(3)) / dbMapinfo(0) * C_一半是多数
        ' ArcTowPs is reused as the output of each GetArcTowPs call, so every pair must be copied
        ' into ps before the next call overwrites it.
        ReDim ArcTowPs(1)
        GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, ArcTowPs)
        ' angle is measured at the arc centre between the first end point of the whole arc and pt,
        ' and is compared with half the arc's span below.
        angle = GetTowLinesAngle(ArcTowPs(0), pt, Arc.OriginPt)

        Dim allangle As Double = Arc.EndAngle - Arc.StartAngle
        ' arcangel is the direction of pt seen from the centre; every later angle range is built
        ' from it.
        Dim arcangel As Double = GetLineAngle(pt, Arc.OriginPt)
        ReDim ps(13)
        ' Past the arc's midpoint the opening spans arcangel−C_一半是多数 to arcangel, ending at pt;
        ' otherwise it spans arcangel to arcangel+C_一半是多数, starting at pt.
        If angle > allangle / 2 Then
            'Left
            GetArcTowPs(Arc.OriginPt, Arc.Radius - y5, arcangel - C_一半是多数, arcangel, ArcTowPs)
            ' ps(0..5) are the ends of that span on the inner face, the centre radius and the
            ' outer face, in that order.
            ps(0) = ArcTowPs(0)
            ps(1) = ArcTowPs(1)
            GetArcTowPs(Arc.OriginPt, Arc.Radius, arcangel - C_一半是多数, arcangel, ArcTowPs)
            ps(2) = ArcTowPs(0)
            ps(3) = ArcTowPs(1)
            GetArcTowPs(Arc.OriginPt, Arc.Radius + y5, arcangel - C_一半是多数, arcangel, ArcTowPs)
            ps(4) = ArcTowPs(0)
            ps(5) = ArcTowPs(1)

            ' The outer-face pair ps(6)/ps(7) widens the span by 中间方块宽 at both ends, and
            ' ps(8)/ps(9) repeat that span y61 further out.
            GetArcTowPs(Arc.OriginPt, Arc.Radius + y5, arcangel - C_一半是多数 - 中间方块宽, arcangel + 中间方块宽, ArcTowPs)
            ps(6) = ArcTowPs(0)
            ps(7) = ArcTowPs(1)
            GetArcTowPs(Arc.OriginPt, Arc.Radius + y5 + y61, arcangel - C_一半是多数 - 中间方块宽, arcangel + 中间方块宽, ArcTowPs)
            ps(8) = ArcTowPs(0)
            ps(9) = ArcTowPs(1)

            ' ps(10)/ps(11) extend by 立柱总 at the start and by 内墙镜 at the end, and ps(12)/ps(13)
            ' repeat them y62 beyond the outer face.
            GetArcTowPs(Arc.OriginPt, Arc.Radius + y5, arcangel - C_一半是多数 - 立柱总, arcangel + 内墙镜, ArcTowPs)
            ps(10) = ArcTowPs(0)
            ps(11) = ArcTowPs(1)
            GetArcTowPs(Arc.OriginPt, Arc.Radius + y5 + y62, arcangel - C_一半是多数 - 立柱总, arcangel + 内墙镜, ArcTowPs)
            ps(12) = ArcTowPs(0)
            ps(13) = ArcTowPs(1)
        Else
            'Right
            GetArcTowPs(Arc.OriginPt, Arc.Radius - y5, arcangel, arcangel + C_一半是多数, ArcTowPs)
            ps(0) = ArcTowPs(0)
            ps(1) = ArcTowPs(1)
            GetArcTowPs(Arc.OriginPt, Arc.Radius, arcangel, arcangel + C_一半是多数, ArcTowPs)
            ps(2) = ArcTowPs(0)
            ps(3) = ArcTowPs(1)
            GetArcTowPs(Arc.OriginPt, Arc.Radius + y5, arcangel, arcangel + C_一半是多数, ArcTowPs)
            ps(4) = ArcTowPs(0)
            ps(5) = ArcTowPs(1)

            ' The same widening applied to the span that starts at pt.
            GetArcTowPs(Arc.OriginPt, Arc.Radius + y5, arcangel - 中间方块宽, arcangel + 中间方块宽 + C_一半是多数, ArcTowPs)
            ps(6) = ArcTowPs(0)
            ps(7) = ArcTowPs(1)
            GetArcTowPs(Arc.OriginPt, Arc.Radius + y5 + y61, arcangel - 中间方块宽, arcangel + 中间方块宽 + C_一半是多数, ArcTowPs)
            ps(8) = ArcTowPs(0)
            ps(9) = ArcTowPs(1)

            ' The extensions keep the same ends as in the Left branch, 立柱总 before the span and 内墙镜
            ' after it.
            GetArcTowPs(Arc.OriginPt, Arc.Radius + y5, arcangel - 立柱总, arcangel + 内墙镜 + C_一半是多数, ArcTowPs)
            ps(10) = ArcTowPs(0)
            ps(11) = ArcTowPs(1)
            GetArcTowPs(Arc.OriginPt, Arc.Radius + y5 + y62, arcangel - 立柱总, arcangel + 内墙镜 + C_一半是多数, ArcTowPs)
            ps(12) = ArcTowPs(0)
            ps(13) = ArcTowPs(1)
        End If

    End Sub

End Class
