' Turns a sequence of alignment records into lists of Revit points, one list for each consecutive
' pair of records, covering straight, circular and clothoid segments. GetTheeDCurveData stores the
' vertical-curve list in a field. It then sends each pair, chosen by the first record's CurveType,
' to DrawLine, DrawArc or DrawClothoid. Those methods sample plan positions and, when vertical
' curves exist, replace the stored elevation with a height that GetHeightPt computes at the
' sample's station.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports System.IO
Imports RevitCXConversionLib
Imports RevitLibIxreVik
Imports Autodesk.Revit.UI.Selection
Imports Bridge
Imports GraphicsMathLib
Imports System.Math
Imports SolveVex.LineEquations
Public Class GenerateCurveComm
    ''' <summary>
    ''' Vertical-curve segments for the current run. Only GetTheeDCurveData sets this field, so
    ''' calling DrawLine, DrawArc or DrawClothoid before it finds Nothing and fails on Count.
    ''' </summary>
    Private _vertiCurveList As List(Of VertiCurve)

    ''' <summary>
    ''' Pairs record i with record i+1 for i up to Count−2, so fewer than two records yield an empty
    ''' list. The first record's CurveType string is compared numerically; any other value, such as
    ''' "0", adds nothing. The result can therefore hold fewer lists than there are pairs, and its
    ''' indexes need not match record indexes.
    ''' </summary>
    Public Function GetTheeDCurveData(threeDCurveDatas As List(Of ThreeDCurveDataClass), vertiCurveList As List(Of VertiCurve)) As List(Of List(Of XYZ))
        Me._vertiCurveList = vertiCurveList
        Dim list As New List(Of List(Of XYZ))
        For i As Integer = 0 To threeDCurveDatas.Count - 2
            Dim curveData As ThreeDCurveDataClass = threeDCurveDatas(i)
            Dim curveData2 As ThreeDCurveDataClass = threeDCurveDatas(i + 1)
            If curveData.CurveType = 1 Then
                Dim arry As List(Of XYZ) = DrawLine(curveData, curveData2)
                list.Add(arry)
            ElseIf curveData.CurveType = 2 Then
                Dim arce As Object = DrawArc(curveData, curveData2)
                list.Add(arce)
            ElseIf curveData.CurveType = 3 Then
                Dim clothoid As Object = DrawClothoid(curveData, curveData2)
                list.Add(clothoid)
            End If
        Next
        Return list
    End Function
    ''' <summary>
    ''' With vertical curves, the end points take plan positions in millimetres and heights
    ''' interpolated at station×1000. Otherwise each record's own coordinates and elevation come
    ''' through GetXYZ.
    ''' </summary>
    Public Function DrawLine(threeDCurveData1 As ThreeDCurveDataClass, threeDCurveData2 As ThreeDCurveDataClass) As List(Of XYZ)
        Dim SP1 As XYZ = Nothing
        Dim SP2 As XYZ = Nothing
        If _vertiCurveList.Count > 0 Then
            Dim v1 As Vector2 = threeDCurveData1.GetVectorToMM()
            Dim v2 As Vector2 = threeDCurveData2.GetVectorToMM()
            SP1 = GetHeightPt(CDbl(threeDCurveData1.Station) * 1000, _vertiCurveList, v1)
            SP2 = GetHeightPt(CDbl(threeDCurveData2.Station) * 1000, _vertiCurveList, v2)
        Else
            SP1 = threeDCurveData1.GetXYZ()
            SP2 = threeDCurveData2.GetXYZ()
        End If

        Dim line As New List(Of XYZ)
        line.Add(SP1)
        line.Add(SP2)
        Return line
    End Function
    ''' <summary>
    ''' Samples the arc at parameters 0, 0.1, … 1. The first sample is the start record's point and
    ''' any sample above 0.9 is the end record's point. The samples between are evaluated on the
    ''' Revit arc and, when vertical curves exist, lifted to the height at their running station.
    ''' </summary>
    Public Function DrawArc(threeDCurveData1 As ThreeDCurveDataClass, threeDCurveData2 As ThreeDCurveDataClass) As Object
        Dim arcLine As New List(Of XYZ)
        Dim arc As Arc = GetArcBytBulge(threeDCurveData1, threeDCurveData2)
        Dim oldLen As Double = 0
        Dim sumLen As Double = CDbl(threeDCurveData1.Station) * 1000
        For i As Double = 0 To 1 Step 0.1
            If i = 0 Then
                Dim startPt As XYZ
                If _vertiCurveList.Count > 0 Then
                    startPt = GetHeightPt(CDbl(threeDCurveData1.Station) * 1000, _vertiCurveList, threeDCurveData1.GetVectorToMM())
                Else
                    startPt = threeDCurveData1.GetXYZ()
                End If
                arcLine.Add(startPt)
            ElseIf i > 0.9 Then
                Dim endPt As XYZ
                If _vertiCurveList.Count > 0 Then
                    endPt = GetHeightPt(CDbl(threeDCurveData2.Station) * 1000, _vertiCurveList, threeDCurveData2.GetVectorToMM())
                Else
                    endPt = threeDCurveData2.GetXYZ()
                End If
                arcLine.Add(endPt)
            Else
                ' Arc.Length is in Revit feet, and 304.8 turns it into millimetres. Because only
                ' the increment len − oldLen is added, sumLen stays start station×1000 + i × arc
                ' length: a 200 mm arc at i = 0.3 adds 60.
                Dim len As Double = NormalValue(i, arc.Length * 304.8, 0)
                sumLen += len - oldLen
                oldLen = len
                Dim p As XYZ = arc.Evaluate(i, True)
                If _vertiCurveList.Count > 0 Then
                    Dim v As Vector2 = GetVector(p)
                    p = GetHeightPt(sumLen, _vertiCurveList, v)
                End If
                arcLine.Add(p)
            End If
        Next
        Return arcLine
    End Function

    Private Function GetVector(xyz As XYZ) As Vector2
        Dim v As New Vector2(xyz.X * 304.8, xyz.Y * 304.8)
        Return v
    End Function

    ''' <summary>
    ''' Builds the arc from the first record's radius. h is half the chord, and X is the sagitta:
    ''' |R1| − √(R1²−h²) when the station span K2−K1 is under half a circumference (π|R1|), and |R1|
    ''' + √(R1²−h²) otherwise, which gives the major arc. Example: R1 = 10 and chord 12 give h = 6
    ''' and root 8, so X = 2 (bulge ≈ 0.333) for a short span and X = 18 (bulge 3) for a long one.
    ''' An h larger than |R1| makes the root NaN.
    ''' </summary>
    Public Function GetArcBytBulge(threeCurveData1 As ThreeDCurveDataClass, threeCurveData2 As ThreeDCurveDataClass) As Arc
        Dim v1 As Vector2 = threeCurveData1.GetVector()
        Dim v2 As Vector2 = threeCurveData2.GetVector()
        Dim R1 As Double = threeCurveData1.R1
        Dim R2 As Double = threeCurveData1.R2
        Dim K1 As Double = threeCurveData1.Station
        Dim K2 As Double = threeCurveData2.Station
        Dim h As Double = v1.DistanceTo(v2) / 2
        Dim X As Double = System.Math.Abs(R1) + System.Math.Sign(K2 - K1 - PI * System.Math.Abs(R1)) * System.Math.Sqrt(System.Math.Pow(R1, 2) - System.Math.Pow(h, 2))
        ' The expression reduces to GetDeflection() × X / h, so the deflection sign (+1, −1 or 0)
        ' decides which side of the chord the arc bulges to.
        Dim Bulge As Double = -1 * ((0) - threeCurveData1.GetDeflection()) * X / h
        Dim R As Double = System.Math.Max(System.Math.Abs(R1), System.Math.Abs(R2))
        Dim sp As XYZ = threeCurveData1.GetXYZ()
        Dim Ep As XYZ = threeCurveData2.GetXYZ()
        ' Only the two end points and the bulge-derived middle point fix the arc. GetXYZ carries
        ' elevations, so these points may differ in Z.
        Dim arc As Arc = Me.BulgeToArc(sp, Ep, Bulge, R * 1000 / 304.8, threeCurveData1.Distance * 1000 / 304.8)
        Return arc
    End Function

    ' 计算弧度值对应的Bulge值
    Public Function CalculateBulge(ByVal Theta As Double) As Double
        ' Bulge is the tangent of a quarter of the included angle: a semicircle, θ = π, gives
        ' tan(π/4) = 1.
        Dim bulge As Double = Math.Tan(Theta / 4)
        Return bulge
    End Function
    '根据起点、终点和半径计算圆弧的凸度值
    Public Function CalculateBulgeFromPointsAndRadius(ByVal startPoint As Vector2, ByVal endPoint As Vector2, ByVal radius As Double) As Double
        ' 计算起点与终点之间的距离
        Dim chordLength As Double = startPoint.DistanceTo(endPoint)
        ' 计算弦长的一半
        Dim halfChordLength As Double = chordLength / 2
        ' 计算圆心到弦的距离
        Dim sagittaLength As Double = radius - Math.Sqrt(radius * radius - halfChordLength ^ 2)
        ' 计算圆弧的凸度值，即矢高与弦长的比值
        Dim bulge As Double = sagittaLength / halfChordLength

        ' Example: radius 5 and chord 8 give half chord 4, root 3, sagitta 2 and bulge 2/4 = 0.5.
        ' A chord longer than twice the radius gives NaN.
        Return bulge
    End Function
    '根据起点、终点、矢高和半径计算圆弧的凸度 (bulge)
    Public Function CalculateBulge(ByVal startPoint As Vector2, ByVal endPoint As Vector2, ByVal h As Double, ByVal R As Double) As Double
        ' 计算起点与终点之间的距离
        Dim d As Double = startPoint.DistanceTo(endPoint)

        ' 计算弧度差
        Dim theta As Double = 2 * Math.Asin((d) / (2 * R))

        ' 计算凸度 (bulge)
        Dim bulge As Double = Math.Tan(theta / 4)

        ' The included angle comes from the chord alone: d = 8 and R = 5 give θ = 2·asin 0.8 ≈
        ' 1.855 and tan(θ/4) = 0.5, the same as the sagitta-based form.
        Return bulge
    End Function
    ''' <summary>
    ''' 根据起点、终点和Bulge凸度因子创建圆弧
    ''' </summary>
    ''' <param name="p1">圆弧起点坐标</param>
    ''' <param name="p2">圆弧终点坐标</param>
    ''' <param name="bulge">凸度因子</param>
    ''' <returns>创建的圆弧曲线</returns>
    Private Function BulgeToArc(p1 As XYZ, p2 As XYZ, bulge As Double, radius As Double, chordLength As Double) As Arc
        ' 计算圆弧的中点坐标
        Dim midPoint As XYZ = BulgeToArcMidPoint(p1, p2, bulge)

        ' 创建圆弧
        Dim arc As Arc = Arc.Create(p1, p2, midPoint)

        Return arc
    End Function

    ''' <summary>
    ''' Moves the chord's midpoint in the XY plane by bulge × half chord, which is the sagitta,
    ''' along the chord rotated clockwise. A positive bulge therefore lands right of P1→P2, and Z
    ''' stays the average end height. Example: P1 (0,0), P2 (8,0) and bulge 0.5 give (4,−2).
    ''' </summary>
    Public Function BulgeToArcMidPoint(ByVal P1 As XYZ, ByVal P2 As XYZ, ByVal Bulge As Double) As XYZ
        ' 计算起点与终点的距离
        Dim distance As Double = P1.DistanceTo(P2)

        ' 计算起点与终点的中点坐标
        Dim midPoint As XYZ = New XYZ((P1.X + P2.X) / 2, (P1.Y + P2.Y) / 2, (P1.Z + P2.Z) / 2)

        ' 计算弧心到弦的距离
        Dim offset As Double = Bulge * (distance / 2)

        ' 计算弦向量
        Dim chordVector As XYZ = New XYZ(P2.X - P1.X, P2.Y - P1.Y, 0)

        ' 计算垂直于弦的向量
        Dim perpendicularVector As XYZ = New XYZ(chordVector.Y, -chordVector.X, 0)
        perpendicularVector = perpendicularVector.Normalize() * offset

        ' 中点坐标加上垂直方向的偏移量，得到圆弧曲线的中点坐标
        Dim arcMidPoint As XYZ = New XYZ(midPoint.X + perpendicularVector.X, midPoint.Y + perpendicularVector.Y, midPoint.Z)

        Return arcMidPoint
    End Function

    ''' <summary>
    ''' 计算圆弧的中点
    ''' </summary>
    ''' <param name="p1">圆弧起点</param>
    ''' <param name="p2">圆弧终点</param>
    ''' <param name="bulge">Bulge值</param>
    ''' <returns>圆弧中点</returns>
    Private Function CalculateArcMidpoint(p1 As Vector2, p2 As Vector2, bulge As Double) As Vector2
        ' 计算弦长
        Dim chordLength As Double = p1.DistanceTo(p2)

        ' 计算圆弧的两个端点到圆心的距离
        Dim radius As Double = chordLength / (2 * Math.Sqrt(1 + bulge * bulge))

        ' 计算圆心坐标
        Dim centerX As Double = (p1.X + p2.X) / 2 + bulge * radius * (p2.Y - p1.Y) / chordLength
        Dim centerY As Double = (p1.Y + p2.Y) / 2 - bulge * radius * (p2.X - p1.X) / chordLength

        Dim midpoint As New Vector2(centerX, centerY)
        Return midpoint
    End Function
    ''' <summary>
    ''' 根据起点、终点和bulge因子计算圆弧的中点
    ''' </summary>
    ''' <param name="startPoint">起点</param>
    ''' <param name="endPoint">终点</param>
    ''' <param name="bulge">bulge因子</param>
    ''' <returns>圆弧的中点</returns>
    Public Function CalculateArcMidpoint1(startPoint As Vector2, endPoint As Vector2, bulge As Double) As Vector2
        ' 计算弦长
        Dim chordLength As Double = startPoint.DistanceTo(endPoint)

        ' 计算圆弧半径
        Dim radius As Double = chordLength / (2 * Math.Sin(4 * Math.Atan(bulge) / 2))

        ' 计算圆心坐标
        Dim centerX As Double = (startPoint.X + endPoint.X) / 2
        Dim centerY As Double = (startPoint.Y + endPoint.Y) / 2

        ' 计算半径偏移量
        Dim offsetLength As Double = Math.Sqrt(Math.Pow(radius, 2) - Math.Pow(chordLength / 2, 2))

        ' 计算切线方向
        Dim tangentAngle As Double = Math.Atan2(endPoint.Y - startPoint.Y, endPoint.X - startPoint.X)

        ' 计算偏移量所在的垂直方向
        Dim perpendicularAngle As Double = tangentAngle - (Math.Sign(bulge) * Math.PI / 2)

        ' 计算偏移后的中点坐标
        Dim offsetX As Double = centerX + offsetLength * Math.Cos(perpendicularAngle)
        Dim offsetY As Double = centerY + offsetLength * Math.Sin(perpendicularAngle)

        ' The arc's middle point lies |bulge|·chord/2 (the sagitta) from the chord's middle, across it.
        Dim pointX As Double = centerX + Math.Abs(bulge) * (chordLength / 2) * Math.Cos(perpendicularAngle)
        Dim pointY As Double = centerY + Math.Abs(bulge) * (chordLength / 2) * Math.Sin(perpendicularAngle)

        Return New Vector2(pointX, pointY)
    End Function

    ''' <summary>
    ''' 计算得到圆弧的中点
    ''' </summary>
    ''' <param name="p1">圆弧的起点坐标</param>
    ''' <param name="p2">圆弧的终点坐标</param>
    ''' <param name="bulge">bulge值</param>
    ''' <returns>圆弧的中点坐标</returns>
    Public Function CalculateArcMidpoint2(p1 As Vector2, p2 As Vector2, bulge As Double) As Vector2
        ' 计算弦长
        Dim chordLength As Double = Math.Sqrt(Math.Pow(p2.X - p1.X, 2) + Math.Pow(p2.Y - p1.Y, 2))

        ' 计算圆心角
        Dim theta As Double = Math.Atan(bulge) * 2

        ' 计算圆弧半径
        Dim radius As Double = chordLength / (2 * Math.Sin(theta))

        ' 计算圆心坐标
        Dim centerX As Double = (p1.X + p2.X) / 2
        Dim centerY As Double = (p1.Y + p2.Y) / 2

        ' 计算弧长偏移量
        Dim offset As Double = Math.Sqrt(Math.Pow(radius, 2) - Math.Pow(chordLength / 2, 2))

        ' 计算偏移量所在的垂直方向
        Dim angle As Double = Math.Atan2(p2.Y - p1.Y, p2.X - p1.X)
        Dim perpendicularAngle As Double
        If bulge > 0 Then
            perpendicularAngle = angle + (PI / 2)
        Else
            perpendicularAngle = angle - (PI / 2)
        End If

        ' 计算偏移后的中点坐标
        Dim offsetX As Double = centerX + offset * Math.Cos(perpendicularAngle)
        Dim offsetY As Double = centerY + offset * Math.Sin(perpendicularAngle)

        ' 根据偏移量计算圆弧中点坐标
        Dim midpointX As Double = centerX + Math.Abs(bulge) * (chordLength / 2) * Math.Cos(perpendicularAngle)
        Dim midpointY As Double = centerY + Math.Abs(bulge) * (chordLength / 2) * Math.Sin(perpendicularAngle)

        Return New Vector2(midpointX, midpointY)
    End Function

    ''' <summary>
    ''' Produces 21 points at stations start + i×step for i = 0…20. Both ends come from the records
    ''' and the 19 interior points from ClothoidCalc in the first record's frame. When vertical
    ''' curves exist, each point is lifted to the height at its station×1000.
    ''' </summary>
    Public Function DrawClothoid(threeCurveData1 As ThreeDCurveDataClass, threeCurveData2 As ThreeDCurveDataClass) As Object
        Dim startStation As Double = threeCurveData1.Station
        Dim endStation As Double = threeCurveData2.Station
        Dim sumLen As Double = endStation - startStation
        Dim intevalNum As Integer = 20
        ' The step is the span divided evenly. A span of 50 gives 2.5, so interior stations stop
        ' at start + 47.5 and the last gap to the end record is 2.5.
        Dim intevalLen As Double = sumLen / intevalNum
        Dim clothoidPointList As New List(Of XYZ)
        For i As Integer = 0 To intevalNum
            If i = 0 Then
                Dim startPt As XYZ
                If _vertiCurveList.Count > 0 Then
                    startPt = GetHeightPt(CDbl(threeCurveData1.Station) * 1000, _vertiCurveList, threeCurveData1.GetVectorToMM())
                Else
                    startPt = threeCurveData1.GetXYZ()
                End If
                clothoidPointList.Add(startPt)
            ElseIf i = intevalNum Then
                Dim endPt As XYZ
                If _vertiCurveList.Count > 0 Then
                    endPt = GetHeightPt(CDbl(threeCurveData2.Station) * 1000, _vertiCurveList, threeCurveData2.GetVectorToMM())
                Else
                    endPt = threeCurveData2.GetXYZ()
                End If
                clothoidPointList.Add(endPt)
            Else
                Dim curK As Double = startStation + intevalLen * i
                Dim clothoidPoint As XYZ = ClothoidCalc(curK, threeCurveData1)
                If _vertiCurveList.Count > 0 Then
                    Dim v As Vector2 = GetVector(clothoidPoint)
                    clothoidPoint = GetHeightPt(curK * 1000, _vertiCurveList, v)
                End If
                clothoidPointList.Add(clothoidPoint)
            End If
        Next
        Return clothoidPointList
    End Function
    ''' <summary>
    ''' Finds the plan point at a station on the spiral that starts at this record. L1 acts as the
    ''' clothoid parameter A (A² = radius × length), so the point of radius R lies L1²/R from the
    ''' spiral's origin; d holds that distance for the start and d1 for the station. The branches
    ''' cover a radius that decreases or grows along travel, and a zero radius marks the origin end.
    ''' </summary>
    Public Shared Function ClothoidCalc(ByVal station As Double, ByVal threeCurveData As ThreeDCurveDataClass) As XYZ
        '移动所需三角函数参数初始化
        Try
            '缓和所需三角函数参数初始化
            Dim clothoidPoint As New XYZ()
            Dim d As Double = 0 '第一个缓和曲线起始点到JD述的长度
            Dim d1 As Double = 0 '第二个缓和曲线起始点到JD述的长度
            Dim R1 As Double = 0 '第一个圆曲线半径
            Dim R2 As Double = 0 '第二个圆曲线半径
            Dim L1 As Double = 0 '第一个缓和曲线长度
            Dim LP As Double = 0 '第一个缓和曲线里程
            Dim X0 As Double = 0 '起始点坐标，缓和曲线起始点
            Dim Y0 As Double = 0
            Dim x1 As Double = 0
            Dim y1 As Double = 0
            Dim x2 As Double = 0 'JD坐标
            Dim x3 As Double = 0 '结束点坐标，缓和曲线终点
            Dim y3 As Double = 0
            Dim s As Double = 0
            Dim beta1 As Double = 0
            Dim beta2 As Double = 0
            Dim alfa1 As Double = 0
            Dim alfa2 As Double = 0
            R1 = Math.Abs(CDbl(threeCurveData.R1))
            R2 = Math.Abs(CDbl(threeCurveData.R2))
            Dim d11 As String = threeCurveData.Distance
            LP = station - threeCurveData.Station
            If (R1 > R2 AndAlso R2 <> 0) OrElse R1 = 0 Then
                If R1 = 0 Then

                    ' The start sits at the origin, so d = 0 and d1 = LP. Example: R2 = 500,
                    ' Distance "100" and LP 10 give L1 ≈ 223.6, reassign R2 to 5000 (the radius at
                    ' the current point) and set beta1 = 0.001 rad.
                    L1 = Convert.ToDouble(Math.Pow(R2 * d11, 0.5))
                    d = 0
                    d1 = LP
                    R2 = L1 * L1 / d1
                    x1 = 0
                    beta1 = d1 / 2 / R2
                    beta2 = beta1 - x1
                Else

                    ' The radius falls from R1 to R2 over Distance, so the start is L1²/R1 out and
                    ' the station lies LP further. x1 and beta1 become the tangent angles l/(2R)
                    ' at those points, and beta2 is their difference.
                    L1 = Convert.ToDouble(Math.Pow(Math.Abs(R1 * d11 / (R1 - R2) * R2), 0.5))
                    R2 = L1 * L1 * R1 / (LP * R1 + L1 * L1)
                    d = L1 * L1 / R1
                    d1 = d + LP
                    x1 = d / (2 * R1)
                    beta1 = d1 / (2 * R2)
                    beta2 = beta1 - x1
                End If
            Else
                If R2 = 0 Then

                    ' The radius grows toward the origin: the start lies Distance from it and the
                    ' station lies Distance − LP from it, so beta2 is the start angle minus the
                    ' current angle.
                    L1 = Convert.ToDouble(Math.Pow(R1 * d11, 0.5))
                    d = Convert.ToDouble(d11)
                    d1 = Convert.ToDouble(d11 - LP)
                    R2 = L1 * L1 / d1
                    x1 = d / (2 * R1)
                    beta1 = d1 / (2 * R2)
                    beta2 = x1 - beta1
                Else

                    ' In this general growing-radius case, moving LP along brings the station
                    ' closer to the origin: d1 = d − LP.
                    L1 = Convert.ToDouble(Math.Pow(Math.Abs(R2 * d11 / (R2 - R1) * R1), 0.5))
                    R2 = L1 * L1 * R1 / (-LP * R1 + L1 * L1)
                    d = L1 * L1 / R1
                    d1 = d - LP
                    x1 = d / (2 * R1)
                    beta1 = d1 / (2 * R2)
                    beta2 = Convert.ToDouble(-beta1 + x1)
                End If
            End If
            '构建缓和曲线上的坐标
            Dim degree As New EasementCurveClass.Angle(threeCurveData.Azimuth)
            If degree.m_rad >= Math.PI * 2 Then
                degree.m_rad -= Math.PI * 2
            ElseIf degree.m_rad < 0 Then
                degree.m_rad += Math.PI * 2
            End If


            ' Series expansions of the clothoid coordinates, x = l − l⁵/(40A⁴) + … and y =
            ' l³/(6A²) − …, give both points in the spiral's own frame, first with l = d and then
            ' with l = d1.
            X0 = d - Math.Pow(d, 5) / (40 * Math.Pow(L1, 4)) + Math.Pow(d, 9) / (3456 * Math.Pow(L1, 8)) - Math.Pow(d, 13) / (599040 * Math.Pow(L1, 12))
            Y0 = Convert.ToDouble(Math.Pow(d, 3) / (6 * Math.Pow(L1, 2)) - Math.Pow(d, 7) / (336 * Math.Pow(L1, 6)) + Math.Pow(d, 11) / (42240 * Math.Pow(L1, 10)) - Math.Pow(d, 15) / (9676800 * Math.Pow(L1, 14)))
            x3 = d1 - Math.Pow(d1, 5) / (40 * Math.Pow(L1, 4)) + Math.Pow(d1, 9) / (3456 * Math.Pow(L1, 8)) - Math.Pow(d1, 13) / (599040 * Math.Pow(L1, 12))
            y3 = Convert.ToDouble(Math.Pow(d1, 3) / (6 * Math.Pow(L1, 2)) - Math.Pow(d1, 7) / (336 * Math.Pow(L1, 6)) + Math.Pow(d1, 11) / (42240 * Math.Pow(L1, 10)) - Math.Pow(d1, 15) / (9676800 * Math.Pow(L1, 14)))
            '缓和曲线上两点间的弦长
            s = Convert.ToDouble(Math.Sqrt(Math.Pow(x3 - X0, 2) + Math.Pow(y3 - Y0, 2)))
            ' alfa1 and alfa2 are the angles between the chord and each tangent. Together with
            ' beta2 they form a triangle, and the law of sines below reuses x1 and beta1 as the
            ' two tangent legs.
            alfa1 = Convert.ToDouble(Math.Abs(Math.Atan((y3 - Y0) / (x3 - X0)) - x1))
            alfa2 = Convert.ToDouble(Math.Abs(beta1 - Math.Atan((y3 - Y0) / (x3 - X0))))
            x1 = Convert.ToDouble(s * Math.Sin(alfa2) / Math.Sin(beta2))
            beta1 = Convert.ToDouble(s * Math.Sin(alfa1) / Math.Sin(beta2))
            ' Walks x1 along the start azimuth from the record's coordinates, then beta1 along the
            ' azimuth turned by deflection × beta2. The result is scaled ×1000/304.8 with Z = 0.
            x2 = Convert.ToDouble(threeCurveData.XCoordinate + x1 * Math.Cos(degree.m_rad))
            y1 = Convert.ToDouble(threeCurveData.YCoordinate + x1 * Math.Sin(degree.m_rad))
            Dim endRad As Double = degree.m_rad + threeCurveData.GetDeflection() * beta2
            clothoidPoint = New XYZ((x2 + beta1 * Math.Cos(endRad)) * 1000 / 304.8, (y1 + beta1 * Math.Sin(endRad)) * 1000 / 304.8, 0)
            Return clothoidPoint
        Catch ex As Exception
            Return New XYZ()
        End Try
    End Function
    ''' <summary>
    ''' Uses the first segment, in list order, that contains sDK or starts after it, so results rely
    ''' on ascending stations. Inside a segment the height is heightStart + (sDK − start)·i1 ±
    ''' len²/(2R), with the sign taken from w. Before a segment the height extrapolates back along
    ''' i1. Example: start 1000, height 50, i1 0.02, R 10000 and sDK 1100 give 50 + 2 + 0.5 = 52.5.
    ''' An empty list returns (0,0,0).
    ''' </summary>
    Private Function GetHeightPt(sDK As Double, VertiCurveList As List(Of VertiCurve), v As Vector2) As XYZ
        Dim pt As New XYZ()
        For i As Integer = 0 To VertiCurveList.Count - 1
            Dim stationStart As Double = VertiCurveList(i).StationStart
            Dim heightStart As Double = VertiCurveList(i).HeightStart
            Dim stationEnd As Double = VertiCurveList(i).StationEnd
            Dim heightEnd As Double = VertiCurveList(i).HeightEnd
            If sDK >= stationStart AndAlso sDK <= stationEnd Then
                Dim len As Double = sDK - stationStart
                Dim dh As Double = If(VertiCurveList(i).w >= 0, 1, -1) * len ^ 2 / (2 * VertiCurveList(i).R)
                Dim height As Double = 0
                If sDK < VertiCurveList(i).stationBpd Then
                    height = heightStart + (sDK - VertiCurveList(i).StationStart) * VertiCurveList(i).i1 + dh
                    pt = New XYZ(Unit.CovertToYC(v.X), Unit.CovertToYC(v.Y), Unit.CovertToYC(height))
                    Exit For
                End If
                height = heightStart + (sDK - VertiCurveList(i).StationStart) * VertiCurveList(i).i1 + dh
                pt = New XYZ(Unit.CovertToYC(v.X), Unit.CovertToYC(v.Y), Unit.CovertToYC(height))
                Exit For
            End If
            If sDK < stationStart Then
                Dim beforeHeight As Double = heightStart + (sDK - VertiCurveList(i).StationStart) * VertiCurveList(i).i1
                pt = New XYZ(Unit.CovertToYC(v.X), Unit.CovertToYC(v.Y), Unit.CovertToYC(beforeHeight))
                Exit For
            End If
            ' Beyond the last segment's end, StationEnd − sDK is negative, so the height keeps
            ' rising by i2 per unit from heightEnd.
            If i = VertiCurveList.Count - 1 Then
                Dim afterHeight As Double = heightEnd - (VertiCurveList(i).StationEnd - sDK) * VertiCurveList(i).i2
                pt = New XYZ(Unit.CovertToYC(v.X), Unit.CovertToYC(v.Y), Unit.CovertToYC(afterHeight))
                Exit For
            End If
        Next
        Return pt
    End Function
    ''' <summary>
    ''' Maps a fraction linearly onto [minValue, maxValue]: 0.3 with 200 and 0 gives 60.
    ''' </summary>
    Public Function NormalValue(value As Double, maxValue As Double, minValue As Double) As Double
        Dim newValue As Double = value * (maxValue - minValue) + minValue
        Return newValue
    End Function
End Class
Public Class ArcPointCalculator
    ''' <summary>
    ''' Places the centre left of A→B, at √(r² − (chord/2)²) from the chord midpoint, and returns
    ''' the circle point at 45° from that centre. Example: A (0,0), B (8,0) and r = 5 give centre
    ''' (4,3) and result ≈ (7.536, 6.536).
    ''' </summary>
    Public Shared Function CalculateArcPoint(A As Vector2, B As Vector2, radius As Double, convexity As Double) As Vector2
        ' 计算弦的中点坐标
        Dim midpoint As New Vector2((A.X + B.X) / 2, (A.Y + B.Y) / 2)

        ' 计算弦的长度
        Dim chordLength As Double = Math.Sqrt((B.X - A.X) ^ 2 + (B.Y - A.Y) ^ 2)

        ' 计算弦到圆心的距离
        Dim distanceToCenter As Double = Math.Sqrt(radius ^ 2 - (chordLength / 2) ^ 2)

        ' 计算圆心坐标
        Dim direction As New Vector2(-(B.Y - A.Y), B.X - A.X)
        Dim normDirection As Double = Math.Sqrt(direction.X ^ 2 + direction.Y ^ 2)
        direction = New Vector2(direction.X / normDirection, direction.Y / normDirection)
        Dim center As New Vector2(midpoint.X + direction.X * distanceToCenter, midpoint.Y + direction.Y * distanceToCenter)

        ' 计算圆心角的弧度值
        Dim angleInDegrees As Double = 45
        Dim angleInRadians As Double = angleInDegrees * Math.PI / 180

        ' 计算圆弧上的点坐标
        Dim pointX As Double = center.X + radius * Math.Cos(angleInRadians)
        Dim pointY As Double = center.Y + radius * Math.Sin(angleInRadians)

        Return New Vector2(pointX, pointY)
    End Function
End Class
