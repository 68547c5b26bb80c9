' Holds a double-precision 2D point with conversions to and from System.Drawing points, plus
' helpers that compare two points with a tolerance and measure the direction of one point seen
' from another. GetLineAngle calls IsSamePoint first, so near-coincident points return 0. It then
' handles near-vertical and near-horizontal pairs separately, so the slope is computed only when
' both differences are at least 0.1. Results are degrees in [0, 360).
Imports System.Drawing

Public Enum XYZInLineModeEnum
    ''' <summary>
    ''' 包含
    ''' </summary>
    WithinInclude
    ''' <summary>
    ''' 包含
    ''' </summary>
    OuterInclude
    ''' <summary>
    ''' 不包含
    ''' </summary>
    NnInclude
End Enum

Public Enum LinePresentingModeEnum
    ''' <summary>
    ''' Z固定等于线起始点z值
    ''' </summary>
    Level
    ''' <summary>
    ''' XY不变
    ''' </summary>
    Vertical
    ''' <summary>
    ''' XYZ均线性变化
    ''' </summary>
    Bias
End Enum

Public Class PointDoubleClass

    Public Structure PointDouble
        Public X As Double
        Public Y As Double
        ''' <summary>
        ''' Copied only by EqualTo(PointDouble); the constructor and the Point/PointF overloads
        ''' leave it untouched.
        ''' </summary>
        Public flag As Integer

        Public Sub New(ByVal px As Double, ByVal py As Double)
            Me.X = px
            Me.Y = py
        End Sub

        Public Sub EqualTo(ByVal p As PointDouble)
            Me.X = p.X
            Me.Y = p.Y
            Me.flag = p.flag
        End Sub

        Public Sub EqualTo(ByVal p As Point)
            Me.X = p.X
            Me.Y = p.Y
        End Sub

        Public Sub EqualTo(ByVal p As PointF)
            Me.X = p.X
            Me.Y = p.Y
        End Sub

        Public Function GetPoint() As Point
            ' CInt rounds halves to even, so X = 2.5 gives 2 and 3.5 gives 4.
            Dim thePoint As Point = New Point(CInt(Me.X), CInt(Me.Y))
            Return thePoint
        End Function

        Public Function GetPointF() As PointF
            Dim thePoint As PointF = New PointF(CSng(Me.X), CSng(Me.Y))
            Return thePoint
        End Function
    End Structure

End Class

Public Class PointFunc
    ''' <summary>
    ''' 比较2个点是否相同
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <returns></returns>
    Public Shared Function IsSamePoint(ByVal pt1 As PointDoubleClass.PointDouble, ByVal pt2 As PointDoubleClass.PointDouble) As Boolean
        ' Tolerance is 1 unit per axis, inclusive: (0,0) and (1,0.5) match.
        If Math.Abs(pt1.X - pt2.X) <= 1 AndAlso Math.Abs(pt1.Y - pt2.Y) <= 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Degrees counterclockwise from +X of the vector from Orig to pt: pt (0,5) with Orig (0,0)
    ''' gives 90, and pt (-5,0) gives 180.
    ''' </summary>
    Public Shared Function GetLineAngle(ByVal pt As PointDoubleClass.PointDouble, ByVal Orig As PointDoubleClass.PointDouble) As Double
        '得到的直线与x轴的正向之间的角度
        Dim theBasePoint As PointDoubleClass.PointDouble = pt
        Dim theLast As PointDoubleClass.PointDouble = Orig

        ' 如果连个点重复，返回
        If IsSamePoint(theBasePoint, theLast) Then
            Return 0
        End If
        ' 垂直于x轴的线
        If Math.Abs(theBasePoint.X - theLast.X) < 0.1 Then
            If theBasePoint.Y > theLast.Y Then
                Return 90
            Else
                Return 270
            End If
        End If
        ' 垂直于y轴的线
        If Math.Abs(theBasePoint.Y - theLast.Y) < 0.1 Then
            If theBasePoint.X < theLast.X Then
                Return 180
            Else
                Return 0
            End If
        End If

        ' 正常情况
        Dim theSlope As Double = 0.0
        theSlope = (theLast.Y - theBasePoint.Y) / (theLast.X - theBasePoint.X)
        ' 斜率
        Dim theLineAngle As Double = 0.0
        theLineAngle = Math.Atan(theSlope)
        ' 角度
        theLineAngle = theLineAngle * 180 / Math.PI
        Dim theDelt As PointDoubleClass.PointDouble
        theDelt.X = theBasePoint.X - theLast.X
        theDelt.Y = theBasePoint.Y - theLast.Y
        ' Atan spans only -90..90, so the signs of the difference choose the offset: keep it in
        ' quadrant I, add 180 in II and III, add 360 in IV. E.g. pt (-10,10) from (0,0) has slope
        ' -1, so -45 + 180 = 135.
        If (theDelt.X > 0) AndAlso (theDelt.Y > 0) Then
            If (theLineAngle > 359.999) Then
                Return 0.0
            Else
                Return theLineAngle
            End If
        End If
        If (theDelt.X < 0) AndAlso (theDelt.Y > 0) Then
            If (theLineAngle + 180 > 359.999) Then
                Return 0.0
            Else
                Return theLineAngle + 180
            End If
        End If
        If (theDelt.X < 0) AndAlso (theDelt.Y < 0) Then
            If (theLineAngle + 180 > 359.999) Then
                Return 0.0
            Else
                Return theLineAngle + 180
            End If
        End If
        ' Only an X difference above 0 with a Y difference below 0 reaches here: pt (10,-10) from
        ' (0,0) gives -45 + 360 = 315, and values within 0.001 of 360 wrap to 0.
        If (theLineAngle + 360 > 359.999) Then
            Return 0.0
        Else
            Return theLineAngle + 360
        End If
    End Function
End Class
