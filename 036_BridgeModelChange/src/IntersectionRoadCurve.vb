' Computes setting-out stakes for a road alignment made of intersection points joined by curves,
' and lists them with chainages and coordinates. Curves whose JD.curveType is "HHQX" get
' transition curves on both sides of a circular arc, and the other types get a plain arc.
' RoadPoint carries each point, and RCurve holds one intersection point with its neighbours and
' derived elements. DataCenter holds the start, end, curves and results, and turns the point list
' into a DataTable. The Algorithm methods depend on each other's results, so they must run in this
' order: PreProcess, CalCurveFeature for each curve, CalJD_LC, CalMainPoints for each curve, then
' CalIntegerPilePoints. HelpAlgorithm supplies the azimuth, distance, chainage text and angle text
' that all of them share.
Imports System.Math

Public Class IntersectionRoadCurve

    ''' <summary>
    ''' Plain data holder that is shared by reference. The same instance can sit in a curve's
    ''' main-point field, in the total list and in a segment list at once, so setting LC_string or
    ''' num on it shows everywhere.
    ''' </summary>
    Class RoadPoint
        Public name As String '点名
        Public num As Integer '桩号
        Public X As Double
        Public Y As Double
        ''' <summary>
        ''' Local coordinates in the frame of ZH, or of HZ for second-transition points. x0 runs
        ''' along the tangent and y0 runs across it toward the curve. CalPointx0y0 fills them and
        ''' x0y0ToXY rotates them into X and Y.
        ''' </summary>
        Public x0 As Double
        Public y0 As Double
        ''计算填充
        Public LC_dobule As Double '//里程桩号 0+168
        Public LC_string As String '//里程桩号 K0+168.00
        Public curveType As String '设计时所选择的曲线类型
        ''' <summary>
        ''' CalPointx0y0 and x0y0ToXY branch on these exact strings. Any value other than
        ''' "CircularCurve" is computed there as a transition point, and any value other than
        ''' "SecondTranstionCurve" is placed from ZH.
        ''' </summary>
        Public curveLocation As String '第一缓和曲线，圆曲线，第二缓和曲线,TerminalPoint 
        Public pointType As String '主点，加桩点
    End Class

    ''' <summary>
    ''' One intersection point with its curve. a1 is the azimuth from rearJD to JD and a2 is the
    ''' azimuth from JD to frontJD. a is the signed deflection a2 - a1, wrapped to a magnitude of at
    ''' most π, and its sign picks the side the curve turns to.
    ''' </summary>
    Class RCurve
        Public a1, a2, a As Double
        Public JD As RoadPoint

        Public Ls, R As Double
        Public rearJD As RoadPoint
        Public frontJD As RoadPoint
        ''非缓和曲线计算参数
        Public IntegerPilePoints As List(Of RoadPoint)
        ''缓和曲线计算参数
        Public m, b0, P, E, T, q, L As Double
        Public ZH As RoadPoint
        Public HY As RoadPoint
        Public QZ As RoadPoint
        Public YH As RoadPoint
        Public HZ As RoadPoint

        ''' <summary>
        ''' Gives empty main points, so those fields can be read before CalMainPoints replaces them.
        ''' </summary>
        Public Sub New()
            IntegerPilePoints = New List(Of RoadPoint)
            ZH = New RoadPoint
            HY = New RoadPoint
            QZ = New RoadPoint
            YH = New RoadPoint
            HZ = New RoadPoint
        End Sub
        ''' <summary>
        ''' Sets only JD, the neighbours, Ls and R. IntegerPilePoints and the main points stay
        ''' Nothing until CalMainPoints assigns them, and it assigns HY and YH only for "HHQX".
        ''' </summary>
        Public Sub New(JD As RoadPoint, leftJD As RoadPoint, rightJD As RoadPoint, ls As Double, r As Double)
            Me.JD = JD
            Me.rearJD = leftJD
            Me.frontJD = rightJD
            Me.Ls = ls
            Me.R = r
        End Sub
    End Class

    ''' <summary>
    ''' Holds one alignment's inputs and results. totalPoints is the ordered output of
    ''' CalIntegerPilePoints, and RoadCurvePointList holds the same point objects split into tangent
    ''' and curve pieces.
    ''' </summary>
    Class DataCenter
        Public start As RoadPoint = New RoadPoint
        Public [end] As RoadPoint = New RoadPoint
        Public pile_Spacing As Double
        Public curves As List(Of RCurve) = New List(Of RCurve)
        Public totalPoints As List(Of RoadPoint) = New List(Of RoadPoint)
        '//分段存储设计线上的点，方便算坡度
        Public RoadCurvePointList As List(Of List(Of RoadPoint)) = New List(Of List(Of RoadPoint))
        Public dataFlag As Boolean = False
        Public calFlag As Boolean = False


        ''' <summary>
        ''' Adds one row per entry of totalPoints, in list order. As a side effect, it renumbers
        ''' each point's num from 1 in that same order.
        ''' </summary>
        Public Function GetPointTable() As DataTable
            Dim Table As DataTable = New DataTable()
            Table.TableName = "定桩数据表"
            Table.Columns.Add("点名", GetType(String))
            Table.Columns.Add("里程", GetType(String))
            Table.Columns.Add("X(m)", GetType(Double))
            Table.Columns.Add("Y(m)", GetType(Double))
            Table.Columns.Add("曲线类型", GetType(String))
            Dim k = 1
            For Each p In totalPoints
                p.num = k
                Dim newrow As DataRow = Table.NewRow()
                newrow("点名") = p.name
                newrow("里程") = p.LC_string
                newrow("X(m)") = p.X
                newrow("Y(m)") = p.Y
                newrow("曲线类型") = p.curveLocation
                Table.Rows.Add(newrow)
                k = k + 1
            Next

            Return Table

        End Function
    End Class

    Class Algorithm
        ''' <summary>
        ''' With one curve, its neighbours are the start and end points. Neighbours are
        ''' linked by reference, so later changes to a JD show through rearJD and frontJD.
        ''' </summary>
        Public Shared Sub PreProcess(ByRef curves As List(Of RCurve), start As RoadPoint, [end] As RoadPoint)
            ' Must run before CalCurveFeature, which reads rearJD and frontJD. The i = 0 test
            ' comes first, so a single curve gets both start and end as its neighbours.
            For i = 0 To curves.Count - 1
                If i = 0 Then
                    curves(i).rearJD = start
                    curves(i).frontJD = If(curves.Count = 1, [end], curves(i + 1).JD)
                ElseIf i = curves.Count - 1 Then
                    curves(i).rearJD = curves(i - 1).JD
                    curves(i).frontJD = [end]
                Else
                    curves(i).rearJD = curves(i - 1).JD
                    curves(i).frontJD = curves(i + 1).JD
                End If
            Next
        End Sub

        ''' <summary>
        ''' Needs the coordinates of rearJD, JD and frontJD, plus R and Ls. Example: a1 = 350° and
        ''' a2 = 10° give rad = -340°, which is below -π, so adding 360° gives a = +20°. The curve
        ''' then turns by 20° instead of 340°.
        ''' </summary>
        Public Shared Sub CalCurveFeature(ByRef curve As RCurve)
            curve.a1 = HelpAlgorithm.Calazimuth(curve.rearJD, curve.JD)
            curve.a2 = HelpAlgorithm.Calazimuth(curve.JD, curve.frontJD)
            Dim rad = curve.a2 - curve.a1
            If (-PI < rad AndAlso rad < PI) Then
                curve.a = rad
            Else
                If (PI <= rad AndAlso rad <= PI * 2) Then
                    curve.a = rad - PI * 2
                Else
                    curve.a = rad + PI * 2
                End If

            End If

            Dim R = curve.R
            Dim Ls = curve.Ls
            ' The formulas below use only the size of the deflection. The sign of curve.a is kept
            ' for x0y0ToXY, which reads it to choose the side.
            Dim a As Double = Math.Abs(curve.a)

            ' Series terms give m, P and b0, then T and L. Since b0·R = Ls/2, L reduces to R·a +
            ' Ls. Example: R = 500, Ls = 100 and a = 0.4 rad give b0 = 0.1 and L = 200 - 100 + 200
            ' = 300.
            If curve.JD.curveType = "HHQX" Then
                curve.m = Ls / 2 - Ls ^ 3 / 240 / R / R + Ls ^ 5 / 34560 / R ^ 4
                curve.P = Ls * Ls / 24 / R - Ls ^ 4 / 2688 / R ^ 3 + Ls ^ 6 / 506880 / R ^ 5
                curve.b0 = Ls / 2 / R
                curve.T = curve.m + (R + curve.P) * Tan(a / 2)
                curve.L = R * a - 2 * curve.b0 * R + 2 * Ls
                curve.E = (R + curve.P) / Cos(a / 2) - R
                curve.q = 2 * curve.T - curve.L
            Else
                ' Plain arc. Example: R = 500 and a = 0.4 give T ≈ 101.36 and L = 200, so q ≈
                ' 2.71.
                curve.T = R * Tan(a / 2)
                curve.L = R * a
                curve.E = R / Cos(a / 2) - R
                curve.q = 2 * curve.T - curve.L
            End If
        End Sub

        '//已知里程桩号或者坐标都可以
        '//设定起点终点的里程桩号
        Public Shared Sub CalJD_LC(ByRef curves As List(Of RCurve), start As RoadPoint, [end] As RoadPoint)
            For i = 0 To curves.Count - 1
                If i = 0 Then
                    curves(i).JD.LC_dobule = start.LC_dobule + HelpAlgorithm.CalDistance(start, curves(i).JD)
                Else
                    curves(i).JD.LC_dobule = curves(i - 1).JD.LC_dobule + HelpAlgorithm.CalDistance(curves(i - 1).JD, curves(i).JD) - curves(i - 1).q
                End If
            Next

            For Each cv In curves
                cv.JD.LC_string = HelpAlgorithm.LC2String(cv.JD.LC_dobule)
            Next
        End Sub

        ''' <summary>
        ''' Needs the JD chainage from CalJD_LC and T, L, a1 and a2 from CalCurveFeature. ZH lies T
        ''' back from JD along a1, and HZ lies T forward along a2. Chainages follow the curve length
        ''' L, not 2T. Example: JD at 895, T = 101.36 and L = 200 put ZH at 793.64, QZ at 893.64 and
        ''' HZ at 993.64.
        ''' </summary>
        Public Shared Sub CalMainPoints(ByRef curve As RCurve)
            Dim ZH = New RoadPoint
            ZH.name = "ZH"
            ZH.pointType = "mainPoint"
            ZH.LC_dobule = curve.JD.LC_dobule - curve.T
            ZH.X = curve.JD.X - curve.T * Cos(curve.a1)
            ZH.Y = curve.JD.Y - curve.T * Sin(curve.a1)
            ' ZH is stored on the curve before QZ is computed, because CalPointx0y0 and x0y0ToXY
            ' read cv.ZH.
            curve.ZH = ZH


            Dim QZ = New RoadPoint
            QZ.name = "QZ"
            QZ.pointType = "mainPoint"
            QZ.curveLocation = "CircularCurve"
            QZ.LC_dobule = ZH.LC_dobule + curve.L / 2
            ' Tagging QZ as CircularCurve places it from ZH. That frame does not need HZ, which
            ' has not been replaced yet at this point.
            CalPointx0y0(QZ, curve)
            x0y0ToXY(QZ, curve)
            curve.QZ = QZ

            Dim HZ = New RoadPoint
            HZ.name = "HZ"
            HZ.pointType = "mainPoint"
            HZ.LC_dobule = ZH.LC_dobule + curve.L
            HZ.X = curve.JD.X + curve.T * Cos(curve.a2)
            HZ.Y = curve.JD.Y + curve.T * Sin(curve.a2)
            curve.HZ = HZ

            ' HY and YH are computed after curve.HZ is assigned, because YH is a second-transition
            ' point: it is measured back from the chainage of cv.HZ and placed from its
            ' coordinates. HY lies Ls past ZH and YH lies Ls before HZ.
            If curve.JD.curveType = "HHQX" Then
                Dim HY = New RoadPoint
                HY.name = "HY"
                HY.pointType = "mainPoint"
                HY.curveLocation = "FirstTranstionCurve"
                HY.LC_dobule = ZH.LC_dobule + curve.Ls
                CalPointx0y0(HY, curve)
                x0y0ToXY(HY, curve)
                curve.HY = HY

                Dim YH = New RoadPoint
                YH.name = "YH"
                YH.pointType = "mainPoint"
                YH.curveLocation = "SecondTranstionCurve"
                YH.LC_dobule = ZH.LC_dobule + curve.L - curve.Ls
                CalPointx0y0(YH, curve)
                x0y0ToXY(YH, curve)
                curve.YH = YH

            End If

        End Sub

        ''' <summary>
        ''' For circular points, l is the arc length from ZH, and the angle turned is b0 at HY plus
        ''' (l - Ls)/R beyond it. The circle's frame is shifted by m along the tangent and by P
        ''' across it. At HY, l = Ls gives beta = b0. With m, P, b0 and Ls all zero, this reduces to
        ''' x0 = R·sin(l/R) and y0 = R·(1 - cos(l/R)).
        ''' </summary>
        Public Shared Sub CalPointx0y0(ByRef tmpPoint As RoadPoint, ByRef cv As RCurve)
            If tmpPoint.curveLocation = "CircularCurve" Then
                Dim lMinusLs = tmpPoint.LC_dobule - cv.ZH.LC_dobule
                Dim beta = cv.b0 + (lMinusLs - cv.Ls) / cv.R
                tmpPoint.x0 = cv.m + cv.R * Sin(beta)
                tmpPoint.y0 = cv.P + cv.R * (1 - Cos(beta))
            Else
                ' Transition points use the series in l. l is measured from ZH on the first
                ' transition and back from HZ on the second, so each transition starts at its own
                ' tangent point. Example: l = Ls = 100 and R = 500 give x0 ≈ 100 - 0.1 = 99.9 and
                ' y0 ≈ 3.333 - 0.002 = 3.331.
                Dim l As Double
                If tmpPoint.curveLocation = "FirstTranstionCurve" Then
                    l = tmpPoint.LC_dobule - cv.ZH.LC_dobule
                Else
                    l = cv.HZ.LC_dobule - tmpPoint.LC_dobule
                End If
                tmpPoint.x0 = l - l ^ 5 / 40 / cv.R ^ 2 / cv.Ls ^ 2 + l ^ 9 / 3456 / cv.R ^ 4 / cv.Ls ^ 4
                tmpPoint.y0 = l ^ 3 / 6 / cv.R / cv.Ls - l ^ 7 / 336 / cv.R ^ 3 / cv.Ls ^ 3 + l ^ 11 / 42240 / cv.R ^ 5 / cv.Ls ^ 5
            End If
        End Sub

        ''' <summary>
        ''' Rotates the local (x0, y0) into X and Y. x0 runs along the frame's azimuth, and y0 is
        ''' turned 90° to the side given by the sign of a. Second-transition points use HZ and the
        ''' reversed azimuth a2 + π. The sign of the y0 term flips for them, because looking back
        ''' from HZ the curve lies on the other hand.
        ''' </summary>
        Public Shared Sub x0y0ToXY(ByRef tmpPoint As RoadPoint, ByRef cv As RCurve)
            Dim leftOrRight As Double
            If cv.a > 0 Then
                leftOrRight = 1 '//顺时针
            Else
                leftOrRight = -1 '//逆时针
            End If
            Dim ZH_a = cv.a1
            Dim HZ_a = cv.a2 + Math.PI
            Dim ZH_X = cv.ZH.X
            Dim ZH_Y = cv.ZH.Y
            Dim HZ_X = cv.HZ.X
            Dim HZ_Y = cv.HZ.Y

            If (tmpPoint.curveLocation <> "SecondTranstionCurve") Then
                tmpPoint.X = Cos(ZH_a) * tmpPoint.x0 - leftOrRight * Sin(ZH_a) * tmpPoint.y0 + ZH_X
                tmpPoint.Y = Sin(ZH_a) * tmpPoint.x0 + leftOrRight * Cos(ZH_a) * tmpPoint.y0 + ZH_Y
            Else
                tmpPoint.X = Cos(HZ_a) * tmpPoint.x0 + leftOrRight * Sin(HZ_a) * tmpPoint.y0 + HZ_X
                tmpPoint.Y = Sin(HZ_a) * tmpPoint.x0 - leftOrRight * Cos(HZ_a) * tmpPoint.y0 + HZ_Y
            End If

        End Sub

        ''' <summary>
        ''' Walks one chainage counter from start.LC_dobule in fixed steps, so stakes sit at start +
        ''' k·step whatever the piece boundaries. Each stake is placed by the rule of the piece it
        ''' falls in, and main points are inserted in chainage order. Needs a non-empty list of
        ''' curves that PreProcess has linked and whose main points are computed. The caller's
        ''' RoadCurvePointList is replaced by a new list.
        ''' </summary>
        Public Shared Function CalIntegerPilePoints(ByRef curves As List(Of RCurve), start As RoadPoint, [end] As RoadPoint, [step] As Double, ByRef RoadCurvePointList As List(Of List(Of RoadPoint))) As List(Of RoadPoint)
            ' The end chainage is measured from the last HZ, because chainage along the curves
            ' differs from straight-line distance.
            [end].LC_dobule = curves.Last.HZ.LC_dobule + HelpAlgorithm.CalDistance(curves.Last.HZ, [end])
            [end].LC_string = HelpAlgorithm.LC2String([end].LC_dobule)

            RoadCurvePointList = New List(Of List(Of RoadPoint))
            Dim totalPoints As List(Of RoadPoint) = New List(Of RoadPoint)
            Dim segmentPoints As List(Of RoadPoint)
            ' One counter is shared by every piece, so stake names keep counting across curves.
            ' PadLeft widens the number to three digits: 7 gives Stake007, while 1234 stays
            ' Stake1234.
            Dim stationNumber As Integer = 1
            Dim currentStaLC As Double
            Dim totalLength As Double
            ' Here totalLength is the chainage of the first ZH. The first tangent runs from start
            ' along the first curve's a1, which points from start to its JD.
            totalLength = start.LC_dobule + HelpAlgorithm.CalDistance(start, curves(0).ZH)
            currentStaLC = start.LC_dobule
            Dim tmpStation As RoadPoint

            segmentPoints = New List(Of RoadPoint)

            While currentStaLC <= totalLength
                tmpStation = New RoadPoint
                tmpStation.name = "Stake" & stationNumber.ToString.PadLeft("3", "0")
                tmpStation.LC_dobule = currentStaLC
                tmpStation.curveLocation = "Line"
                tmpStation.X = start.X + Math.Cos(curves(0).a1) * (currentStaLC - start.LC_dobule)
                tmpStation.Y = start.Y + Math.Sin(curves(0).a1) * (currentStaLC - start.LC_dobule)
                totalPoints.Add(tmpStation)
                segmentPoints.Add(tmpStation)
                currentStaLC = currentStaLC + [step]
                stationNumber = stationNumber + 1
            End While
            RoadCurvePointList.Add(segmentPoints)

            ' Each curve adds its main points and stakes, then the tangent up to the next ZH
            ' unless it is the last curve. The tangent after the last curve is handled after the
            ' loop.
            For i = 0 To curves.Count - 1
                Dim curve = curves(i)
                ' Any type other than "YQX" takes the transition branch below, which reads HY and
                ' YH.
                If curve.JD.curveType = "YQX" Then
                    segmentPoints = New List(Of RoadPoint)
                    totalLength = curve.HZ.LC_dobule
                    Dim push As Boolean = False
                    totalPoints.Add(curve.ZH)
                    segmentPoints.Add(curve.ZH)
                    While currentStaLC <= totalLength
                        tmpStation = New RoadPoint
                        tmpStation.LC_dobule = currentStaLC
                        tmpStation.name = "Stake" & stationNumber.ToString.PadLeft("3", "0")

                        If push = False Then
                            ' QZ goes in just before the first stake at or past its chainage,
                            ' keeping chainage order. If no stake falls between QZ and HZ, QZ
                            ' goes in just before HZ.
                            If tmpStation.LC_dobule >= curve.QZ.LC_dobule Then
                                totalPoints.Add(curve.QZ)
                                segmentPoints.Add(curve.QZ)
                                push = True
                            End If
                        End If

                        tmpStation.curveLocation = "CircularCurve"
                        CalPointx0y0(tmpStation, curve)
                        x0y0ToXY(tmpStation, curve)
                        totalPoints.Add(tmpStation)
                        segmentPoints.Add(tmpStation)
                        currentStaLC = currentStaLC + [step]
                        stationNumber = stationNumber + 1
                    End While
                    If push = False Then
                        totalPoints.Add(curve.QZ)
                        segmentPoints.Add(curve.QZ)
                    End If
                    totalPoints.Add(curve.HZ)
                    segmentPoints.Add(curve.HZ)
                    RoadCurvePointList.Add(segmentPoints)

                    segmentPoints = New List(Of RoadPoint)
                    If i <> curves.Count - 1 Then
                        ' curves(i + 1).a1 is the azimuth from this JD to the next, which after
                        ' PreProcess is the same line as this curve's a2.
                        totalLength = curve.HZ.LC_dobule + HelpAlgorithm.CalDistance(curve.HZ, curves(i + 1).ZH)
                        While currentStaLC <= totalLength
                            tmpStation = New RoadPoint
                            tmpStation.LC_dobule = currentStaLC
                            tmpStation.name = "Stake" & stationNumber.ToString.PadLeft("3", "0")
                            tmpStation.curveLocation = "Line"
                            tmpStation.X = curve.HZ.X + Math.Cos(curves(i + 1).a1) * (currentStaLC - curve.HZ.LC_dobule)
                            tmpStation.Y = curve.HZ.Y + Math.Sin(curves(i + 1).a1) * (currentStaLC - curve.HZ.LC_dobule)
                            totalPoints.Add(tmpStation)
                            segmentPoints.Add(tmpStation)
                            currentStaLC = currentStaLC + [step]
                            stationNumber = stationNumber + 1
                        End While
                        RoadCurvePointList.Add(segmentPoints)
                    Else
                        Exit For
                    End If
                Else
                    segmentPoints = New List(Of RoadPoint)
                    totalPoints.Add(curve.ZH)
                    segmentPoints.Add(curve.ZH)
                    ' Each loop stops at the first stake past its piece. The counter carries over
                    ' unchanged, so the next piece starts with that stake.
                    While curve.ZH.LC_dobule <= currentStaLC AndAlso currentStaLC <= curve.HY.LC_dobule
                        tmpStation = New RoadPoint
                        tmpStation.LC_dobule = currentStaLC
                        tmpStation.name = "Stake" & stationNumber.ToString.PadLeft("3", "0")

                        tmpStation.curveLocation = "FirstTranstionCurve"
                        CalPointx0y0(tmpStation, curve)
                        x0y0ToXY(tmpStation, curve)
                        totalPoints.Add(tmpStation)
                        segmentPoints.Add(tmpStation)
                        currentStaLC = currentStaLC + [step]
                        stationNumber = stationNumber + 1
                    End While
                    totalPoints.Add(curve.HY)
                    segmentPoints.Add(curve.HY)
                    RoadCurvePointList.Add(segmentPoints)

                    segmentPoints = New List(Of RoadPoint)

                    Dim flag As Boolean = False
                    ' QZ is inserted here as in the "YQX" branch.
                    While curve.HY.LC_dobule <= currentStaLC AndAlso currentStaLC <= curve.YH.LC_dobule
                        tmpStation = New RoadPoint
                        tmpStation.LC_dobule = currentStaLC
                        tmpStation.name = "Stake" & stationNumber.ToString.PadLeft("3", "0")

                        If flag = False Then
                            If tmpStation.LC_dobule >= curve.QZ.LC_dobule Then
                                totalPoints.Add(curve.QZ)
                                segmentPoints.Add(curve.QZ)
                                flag = True
                            End If
                        End If

                        tmpStation.curveLocation = "CircularCurve"
                        CalPointx0y0(tmpStation, curve)
                        x0y0ToXY(tmpStation, curve)
                        totalPoints.Add(tmpStation)
                        segmentPoints.Add(tmpStation)
                        currentStaLC = currentStaLC + [step]
                        stationNumber = stationNumber + 1
                    End While
                    If flag = False Then
                        totalPoints.Add(curve.QZ)
                        segmentPoints.Add(curve.QZ)
                    End If
                    totalPoints.Add(curve.YH)
                    segmentPoints.Add(curve.YH)
                    RoadCurvePointList.Add(segmentPoints)

                    segmentPoints = New List(Of RoadPoint)

                    ' CalPointx0y0 measures these stakes back from HZ's chainage.
                    While curve.YH.LC_dobule <= currentStaLC AndAlso currentStaLC <= curve.HZ.LC_dobule
                        tmpStation = New RoadPoint
                        tmpStation.LC_dobule = currentStaLC
                        tmpStation.name = "Stake" & stationNumber.ToString.PadLeft("3", "0")
                        tmpStation.curveLocation = "SecondTranstionCurve"
                        CalPointx0y0(tmpStation, curve)
                        x0y0ToXY(tmpStation, curve)
                        totalPoints.Add(tmpStation)
                        segmentPoints.Add(tmpStation)
                        currentStaLC = currentStaLC + [step]
                        stationNumber = stationNumber + 1
                    End While
                    totalPoints.Add(curve.HZ)
                    segmentPoints.Add(curve.HZ)
                    RoadCurvePointList.Add(segmentPoints)

                    segmentPoints = New List(Of RoadPoint)
                    If i <> curves.Count - 1 Then
                        totalLength = curve.HZ.LC_dobule + HelpAlgorithm.CalDistance(curve.HZ, curves(i + 1).ZH)
                        While currentStaLC <= totalLength
                            tmpStation = New RoadPoint
                            tmpStation.LC_dobule = currentStaLC
                            tmpStation.name = "Stake" & stationNumber.ToString.PadLeft("3", "0")
                            tmpStation.curveLocation = "Line"
                            tmpStation.X = curve.HZ.X + Math.Cos(curves(i + 1).a1) * (currentStaLC - curve.HZ.LC_dobule)
                            tmpStation.Y = curve.HZ.Y + Math.Sin(curves(i + 1).a1) * (currentStaLC - curve.HZ.LC_dobule)
                            totalPoints.Add(tmpStation)
                            segmentPoints.Add(tmpStation)
                            currentStaLC = currentStaLC + [step]
                            stationNumber = stationNumber + 1
                        End While
                        RoadCurvePointList.Add(segmentPoints)
                    Else
                        Exit For
                    End If
                End If
            Next

            '//处理最后一段直线
            Dim lastCurve = curves.Last
            ' The final tangent runs from the last HZ along its a2. Its chainage limit equals the
            ' value set for end at the top.
            totalLength = lastCurve.HZ.LC_dobule + HelpAlgorithm.CalDistance(lastCurve.HZ, [end])
            Dim lastAngle = lastCurve.a2
            segmentPoints = New List(Of RoadPoint)

            While currentStaLC <= totalLength
                tmpStation = New RoadPoint
                tmpStation.LC_dobule = currentStaLC
                tmpStation.name = "Stake" & stationNumber.ToString.PadLeft("3", "0")
                tmpStation.curveLocation = "Line"
                tmpStation.X = lastCurve.HZ.X + Math.Cos(lastAngle) * (currentStaLC - lastCurve.HZ.LC_dobule)
                tmpStation.Y = lastCurve.HZ.Y + Math.Sin(lastAngle) * (currentStaLC - lastCurve.HZ.LC_dobule)
                totalPoints.Add(tmpStation)
                segmentPoints.Add(tmpStation)
                currentStaLC = currentStaLC + [step]
                stationNumber = stationNumber + 1
            End While
            RoadCurvePointList.Add(segmentPoints)

            ' Chainage text is filled once every number is final. The segment lists hold these
            ' same point objects.
            For Each p In totalPoints
                p.LC_string = HelpAlgorithm.LC2String(p.LC_dobule)
            Next
            For Each segmentpoints In RoadCurvePointList
                For Each p In segmentpoints
                    p.LC_string = HelpAlgorithm.LC2String(p.LC_dobule)
                Next
            Next
            Return totalPoints
        End Function


        ''' <summary>
        ''' Splits degrees into whole degrees, minutes and seconds using Mod 1 on the fractional
        ''' parts, with seconds unrounded. Example: 0.5 rad = 28.6479° gives 28°38′52.40…″. A
        ''' negative angle gives negative parts, since Truncate and Mod keep the sign.
        ''' </summary>
        Public Shared Function RadToDu(rad As Double) As String
            Dim str As String
            Dim du As Integer = CInt(Math.Truncate(rad * 180 / PI))
            Dim fen As Integer = CInt(Math.Truncate(((rad * 180 / PI) Mod 1) * 60))
            Dim miao = (((rad * 180 / PI) Mod 1) * 60 Mod 1) * 60
            str = du.ToString & "°" & fen.ToString & "′" & miao.ToString & "″"
            Return str
        End Function
    End Class

    Class HelpAlgorithm
        ''' <summary>
        ''' Returns the azimuth of start→end, measured from +X toward +Y, built from atan|dY/dX| and
        ''' the quadrant. Example: dX = -1 and dY = 1 give π - π/4 = 3π/4. dX &gt; 0 with dY = 0
        ''' keeps the initial 0, and identical points fall into the dX = 0 branch and give π/2.
        ''' </summary>
        Public Shared Function Calazimuth(start As RoadPoint, [end] As RoadPoint) As Double
            Dim Xs_ As Double
            Dim Ys_ As Double
            Dim angle As Double = 0.0
            Dim temp As Double
            Xs_ = [end].X - start.X
            Ys_ = [end].Y - start.Y
            If (Xs_ <> 0.0#) Then
                temp = Atan(Abs(Ys_ / Xs_))
                If Xs_ > 0.0 AndAlso Ys_ > 0.0 Then
                    angle = temp
                End If
                If Xs_ > 0.0 AndAlso Ys_ < 0.0 Then
                    angle = 2.0 * PI - temp
                End If
                If Xs_ < 0.0 AndAlso Ys_ <= 0.0 Then
                    angle = PI + temp
                End If
                If Xs_ < 0.0 AndAlso Ys_ > 0.0 Then
                    angle = PI - temp
                End If
            Else
                If Ys_ < 0.0 Then
                    angle = 3.0 * PI / 2.0
                Else
                    angle = PI / 2.0
                End If
            End If
            Return angle
        End Function

        Public Shared Function CalDistance(start As RoadPoint, [end] As RoadPoint) As Double
            Dim Xs_ As Double = [end].X - start.X
            Dim Ys_ As Double = [end].Y - start.Y
            Dim a As Double = CDbl(Math.Sqrt(Xs_ * Xs_ + Ys_ * Ys_))
            Return a
        End Function


        ''' <summary>
        ''' Unlike RadToDu, this takes the absolute value, so the sign is dropped, and it works
        ''' through total seconds. Seconds print with four decimals padded to seven characters: 5.5
        ''' s gives 05.5000.
        ''' </summary>
        Public Shared Function Rad2DMS(a As Double) As String
            Dim deg As Integer
            Dim min As Integer
            Dim sec As Double
            Dim sum_s As Double
            Dim ang1 = Math.Abs(a) * 180 / Math.PI
            deg = CInt(Math.Truncate(ang1))
            sum_s = (ang1 - deg) * 3600
            min = CInt(Math.Truncate(sum_s / 60))
            sec = sum_s - CInt(min * 60)
            Rad2DMS = deg.ToString() & "°" & min.ToString() & "′" & sec.ToString("f4").PadLeft("7", "0") & "″"
        End Function

        ''' <summary>
        ''' K is whole kilometres and m the metres left over. F3 followed by padding to seven
        ''' characters gives three integer digits: 1168.5 gives K1+168.500 and 68.2 gives
        ''' K0+068.200.
        ''' </summary>
        Public Shared Function LC2String(ByVal LC As Double) As String
            Dim strLC As String
            Dim K As Integer
            Dim m As Double
            K = CInt(Math.Truncate(LC / 1000))
            m = LC - K * 1000
            strLC = "K" & K.ToString & "+" & m.ToString("F3").PadLeft("7", "0")
            Return strLC
        End Function
    End Class
End Class
