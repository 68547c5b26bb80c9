' Holds a plane angle in three forms at once: degrees-minutes-seconds, decimal degrees and
' radians. Radians are the value every calculation reads. Constructors fill all five fields from
' one input form. Arithmetic works on radians and returns a fresh angle from the radian
' constructor, which recomputes the other forms. Trigonometric values and rotation matrices are
' computed from the radian field each time they are read.
Imports BridgeModelChange.NSMatrix

Public Class FMAngle


    ''' <summary>
    ''' 度分表示的度
    ''' </summary>
    Public m_d As Double
    ''' <summary>
    ''' 度分表示的分
    ''' </summary>
    Public m_f As Integer
    ''' <summary>
    ''' 度分秒表示的秒
    ''' </summary>
    Public m_m As Double
    ''' <summary>
    ''' 角度
    ''' </summary>
    Public m_ad As Double
    ''' <summary>
    ''' 弧度表示的角度
    ''' </summary>
    Public m_rad As Double

    ''' <summary>
    ''' 度分秒表示的度
    ''' </summary>
    Public Property D() As Double
        Get
            Return m_d
        End Get
        Set(ByVal value As Double)
            ' Setting D, F or M changes only that field. Rad and Ad keep their old values, so trig
            ' results and operators ignore the change until a new angle is built.
            m_d = value
        End Set
    End Property
    ''' <summary>
    ''' 度分秒表示的分
    ''' </summary>
    Public Property F() As Integer
        Get
            Return m_f
        End Get
        Set(ByVal value As Integer)
            m_f = value
        End Set
    End Property
    ''' <summary>
    ''' 度分秒表示的秒
    ''' </summary>
    Public Property M() As Double
        Get
            Return m_m
        End Get
        Set(ByVal value As Double)
            m_m = value
        End Set
    End Property
    ''' <summary>
    ''' 弧度
    ''' </summary>
    Public Property Rad() As Double
        Get
            Return m_rad
        End Get
        Set(ByVal value As Double)
            ' Setting Rad does not recompute D, F, M or Ad. The arithmetic methods change only Rad
            ' on a copy and then rebuild from it.
            m_rad = value
        End Set
    End Property
    ''' <summary>
    ''' 角度
    ''' </summary>
    Public Property Ad() As Double
        Get
            Return m_ad
        End Get
        Set(ByVal value As Double)
            m_ad = value
        End Set
    End Property

    ''' <summary>
    ''' 角度的正弦
    ''' </summary>
    Public ReadOnly Property sin() As Double
        Get
            Return Math.Sin(m_rad)
        End Get
    End Property
    ''' <summary>
    ''' 角度的余弦
    ''' </summary>
    Public ReadOnly Property cos() As Double
        Get
            Return Math.Cos(m_rad)
        End Get
    End Property
    ''' <summary>
    ''' 角度的正切
    ''' </summary>
    Public ReadOnly Property tan() As Double
        Get
            Return Math.Tan(m_rad)
        End Get
    End Property
    ''' <summary>
    ''' 角度的余割
    ''' </summary>
    Public ReadOnly Property csc() As Double
        Get
            ' At a radian value of exactly 0 this divides by zero and gives infinity; sec and cot
            ' do the same where cos or tan is 0.
            Return 1 / Math.Sin(m_rad)
        End Get
    End Property
    ''' <summary>
    ''' 角度的正割
    ''' </summary>
    Public ReadOnly Property sec() As Double
        Get
            Return 1 / Math.Cos(m_rad)
        End Get
    End Property
    ''' <summary>
    ''' 角度的余切
    ''' </summary>
    Public ReadOnly Property cot() As Double
        Get
            Return 1 / Math.Tan(m_rad)
        End Get
    End Property
    ''' <summary>
    ''' 构造函数，参数为度、分、秒
    ''' </summary>
    Public Sub New(Optional ByVal d As Double = 0, Optional ByVal f As Integer = 0, Optional ByVal m As Double = 0)
        ' Example: d = 30, f = 15, m = 36 gives 30 + 0.25 + 0.01 = 30.26 degrees, about 0.52814
        ' rad. A call with a single Double argument binds to the radian constructor instead,
        ' because VB prefers the overload that needs no omitted optional arguments.
        m_d = d
        m_f = f
        m_m = m
        m_rad = (d + f / 60 + m / 3600) * Math.PI / 180
        m_ad = m_rad * 180 / Math.PI
    End Sub
    ''' <summary>
    ''' 构造函数，参数为弧度
    ''' </summary>
    Public Sub New(ByVal rad As Double)
        ' Splits radians into parts by truncating toward zero: 0.52814 rad is about 30.26 degrees,
        ' so m_d = 30. Then 0.26 × 60 = 15.6 gives m_f = 15, and 0.6 × 60 gives m_m close to 36,
        ' with floating error left in the seconds. A negative angle yields negative parts.
        m_rad = rad
        rad = rad / Math.PI * 180
        m_d = Math.Truncate(rad)
        rad = rad - m_d
        rad = rad * 60
        m_f = CInt(Math.Truncate(rad))
        rad = rad - m_f
        rad = rad * 60
        m_m = rad


        m_ad = m_rad * 180 / Math.PI
    End Sub
    ''' <summary>
    ''' 构造函数，参数为字符串数组
    ''' </summary>
    Public Sub New(ByVal sArry() As String)

        ' Needs at least three strings. Degrees and minutes must be integer text, so "30.5" as
        ' degrees throws, while seconds may be any number text.
        m_d = Integer.Parse(sArry(0))
        m_f = Integer.Parse(sArry(1))
        m_m = Double.Parse(sArry(2))
        m_rad = (m_d + m_f / 60 + m_m / 3600) * Math.PI / 180
        m_ad = m_rad * 180 / Math.PI
    End Sub
    ''' <summary>
    ''' 拷贝构造函数
    ''' </summary>
    Public Sub New(ByVal other As FMAngle)

        m_rad = other.Rad
        m_d = other.D
        m_f = other.F
        m_m = other.M

        m_ad = m_rad * 180 / Math.PI
    End Sub

    ''' <summary>
    ''' 构造函数，参数为符合GJB-1336-89的字串
    ''' </summary>
    Public Sub New(ByVal str As String)
        ' "." is not a separator, so seconds such as 36.5 keep their decimal part. Fewer than three parts throws
        ' IndexOutOfRangeException.
        Dim FMSplitStr() As String = str.Split(New String() {" ", ",", "°", "′", "'", """", "″"}, StringSplitOptions.RemoveEmptyEntries)
        ' Example: 30°15'36.5" splits into 30, 15 and 36.5, giving about 30.260139 degrees.
        m_d = Integer.Parse(FMSplitStr(0))
        m_f = Integer.Parse(FMSplitStr(1))
        m_m = Double.Parse(FMSplitStr(2))
        m_rad = (m_d + m_f / 60 + m_m / 3600) * Math.PI / 180
        m_ad = m_rad * 180 / Math.PI
    End Sub
    ''' <summary>
    ''' 相加
    ''' </summary>
    Public Function Add(ByVal other As FMAngle) As FMAngle
        Dim m1 As New FMAngle(Me) ' 临时变量
        ' VB Mod on Doubles keeps the sign of the left operand, so sums land in (-2π, 2π): 350° +
        ' 20° = 370° becomes 10°, while a negative sum stays negative.
        m1.Rad += other.Rad
        m1.Rad = m1.Rad Mod (2 * Math.PI)
        Return New FMAngle(m1.Rad)

    End Function
    ''' <summary>
    ''' 相减
    ''' </summary>
    Public Function Subtract(ByVal other As FMAngle) As FMAngle
        Dim m1 As New FMAngle(Me)
        '将被减数朝前推进2Pi，结果多*个2Pi都是一样的
        m1.Rad -= other.Rad
        ' Adding 2π before Mod maps differences down to -2π into [0, 2π), so 10° - 20° = -10°
        ' becomes 350°. A difference below -2π still comes out negative.
        m1.Rad = (m1.Rad + 2 * Math.PI) Mod (2 * Math.PI)

        Return New FMAngle(m1.Rad)
    End Function
    ''' <summary>
    ''' 乘常数
    ''' </summary>
    Public Function Multiply(ByVal d As Double) As FMAngle
        Dim m1 As New FMAngle(Me)
        m1.Rad *= d
        ' Wrapping works as in Add, so a negative factor gives a negative angle: 100° × -1 stays
        ' -100°.
        m1.Rad = m1.Rad Mod (2 * Math.PI)
        Return New FMAngle(m1.Rad)

    End Function
    ''' <summary>
    ''' 除常数
    ''' </summary>
    Public Function Divide(ByVal d As Double) As FMAngle
        Dim m1 As New FMAngle(Me)
        ' A divisor of 0 makes Rad infinite, and Mod turns that into NaN before the radian
        ' constructor runs.
        m1.Rad /= d
        m1.Rad = m1.Rad Mod (2 * Math.PI)

        Return New FMAngle(m1.Rad)
    End Function

    ''' <summary>
    ''' 转换为字符串
    ''' </summary>
    Public Overloads Function ToString(Optional ByVal sDelim As String = Nothing) As String
        Dim dd As Double = m_d
        Dim ff As Integer = m_f
        ' Seconds are rounded to one decimal, and a rounded 60 carries into minutes in the
        ' direction of the seconds' sign, then into degrees. So 30°15'59.97" prints as 30°16'0".
        Dim ss As Double = Math.Round(m_m, 1)
        Dim sg As Integer = Math.Sign(m_m)
        If Math.Abs(ss) >= 60 Then
            ss = 0
            ff += sg
            If Math.Abs(ff) = 60 Then
                ff = 0
                dd += sg
            End If
        End If
        ' Without a delimiter the text uses the °, ' and " marks. With "," the same example prints
        ' 30,16,0, which the string constructor can split again.
        If sDelim Is Nothing Then
            Return dd.ToString() & "°" & ff.ToString() & "'" & ss.ToString() & """"
        Else
            Return (dd.ToString() & sDelim & ff.ToString()) & sDelim & ss.ToString()
        End If
    End Function

#Region "重载运算符"

    Public Shared Operator +(ByVal m1 As FMAngle, ByVal m2 As FMAngle) As FMAngle
        Return m1.Add(m2)
    End Operator
    Public Shared Operator -(ByVal m1 As FMAngle, ByVal m2 As FMAngle) As FMAngle
        Return m1.Subtract(m2)
    End Operator

    ''' <summary>
    ''' Built straight from -Rad with no wrapping, so every part of the result is negative.
    ''' </summary>
    Public Shared Operator -(ByVal m1 As FMAngle) As FMAngle
        Return New FMAngle(-m1.Rad)
    End Operator

    Public Shared Operator *(ByVal d As Double, ByVal m1 As FMAngle) As FMAngle
        Return m1.Multiply(d)
    End Operator

    Public Shared Operator *(ByVal m1 As FMAngle, ByVal d As Double) As FMAngle
        Return m1.Multiply(d)
    End Operator

    Public Shared Operator /(ByVal m1 As FMAngle, ByVal d As Double) As FMAngle
        Return m1.Divide(d)
    End Operator

    Public Shared Operator Mod(ByVal m1 As FMAngle, ByVal m2 As FMAngle) As FMAngle
        ' Remainder of the raw radian values, signed like m1.
        Return New FMAngle(m1.Rad Mod m2.Rad)
    End Operator

    Public Shared Operator >(ByVal m1 As FMAngle, ByVal m2 As FMAngle) As Boolean
        ' Comparisons use raw radians with no wrapping, so 370° counts as larger than 10° though
        ' both point the same way. The = operator needs exact equality.
        Return m1.Rad > m2.Rad
    End Operator

    Public Shared Operator <(ByVal m1 As FMAngle, ByVal m2 As FMAngle) As Boolean
        Return m1.Rad < m2.Rad
    End Operator

    Public Shared Operator =(ByVal m1 As FMAngle, ByVal m2 As FMAngle) As Boolean
        Return m1.Rad = m2.Rad
    End Operator

    Public Shared Operator >=(ByVal m1 As FMAngle, ByVal m2 As FMAngle) As Boolean
        Return m1.Rad >= m2.Rad
    End Operator
    Public Shared Operator <=(ByVal m1 As FMAngle, ByVal m2 As FMAngle) As Boolean
        Return m1.Rad <= m2.Rad
    End Operator

    Public Shared Operator <>(ByVal m1 As FMAngle, ByVal m2 As FMAngle) As Boolean
        Return Not m1.Rad = m2.Rad
    End Operator


#End Region


#Region "旋转矩阵"
    ''' <summary>
    ''' 二维旋转矩阵，顺时针
    ''' </summary>
    Public ReadOnly Property R2() As Matrix
        Get
            ' Each read builds a new Matrix from the current Rad; for 30° the rows are (0.866,
            ' 0.5) and (-0.5, 0.866). Applied to a column vector, this turns the vector clockwise
            ' by the angle.
            Dim rTemp As New Matrix(2, 2)
            rTemp(0, 0) = Me.cos
            rTemp(0, 1) = Me.sin
            rTemp(1, 0) = -Me.sin
            rTemp(1, 1) = Me.cos
            Return rTemp
        End Get
    End Property
    ''' <summary>
    ''' 三维旋转矩阵，绕x轴
    ''' </summary>
    Public ReadOnly Property Rx() As Matrix
        Get
            ' Leaves x unchanged and applies R2's cos and sin pattern to the y and z rows.
            Dim rTemp As New Matrix(3, 3)
            rTemp(0, 0) = 1
            rTemp(0, 1) = 0
            rTemp(0, 2) = 0
            rTemp(1, 0) = 0
            rTemp(1, 1) = Me.cos
            rTemp(1, 2) = Me.sin
            rTemp(2, 0) = 0
            rTemp(2, 1) = -Me.sin
            rTemp(2, 2) = Me.cos
            Return rTemp
        End Get
    End Property
    ''' <summary>
    ''' 三维旋转矩阵，绕y轴
    ''' </summary>
    Public ReadOnly Property Ry() As Matrix
        Get
            ' The sine signs sit the other way round here, -sin in row 0 and +sin in row 2, which
            ' keeps the same turning sense about y that Rx and Rz give about their own axes.
            Dim rTemp As New Matrix(3, 3)
            rTemp(0, 0) = Me.cos
            rTemp(0, 1) = 0
            rTemp(0, 2) = -Me.sin
            rTemp(1, 0) = 0
            rTemp(1, 1) = 1
            rTemp(1, 2) = 0
            rTemp(2, 0) = Me.sin
            rTemp(2, 1) = 0
            rTemp(2, 2) = Me.cos
            Return rTemp
        End Get
    End Property
    ''' <summary>
    ''' 三维旋转矩阵，绕z轴
    ''' </summary>
    Public ReadOnly Property Rz() As Matrix
        Get
            Dim rTemp As New Matrix(3, 3)
            rTemp(0, 0) = Me.cos
            rTemp(0, 1) = Me.sin
            rTemp(0, 2) = 0
            rTemp(1, 0) = -Me.sin
            rTemp(1, 1) = Me.cos
            rTemp(1, 2) = 0
            rTemp(2, 0) = 0
            rTemp(2, 1) = 0
            rTemp(2, 2) = 1
            Return rTemp
        End Get
    End Property

#End Region

End Class
