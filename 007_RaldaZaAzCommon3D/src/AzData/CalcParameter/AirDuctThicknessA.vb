Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports RaldaZa.AzBase3D

Namespace AzData.CalcParameter
    ' The rows, pressure levels and materials of the air duct thickness table (AirDuctThicknessModelA). The first
    ' commit lacks these three classes; they are written from AirDuctThicknessModelA and HvacParameterEdit, which
    ' read and edit them, in the manner of the conduit insulation thickness rows beside them.

    ''' <summary>
    ''' 风管厚度数据：一定截面、一定边长范围的风管的厚度取值
    ''' </summary>
    <XmlRoot("Thickness")>
    Public Class AirDuctThicknessDataA
        Implements IComparable(Of AirDuctThicknessDataA)

        ''' <summary>
        ''' A new row covers 0＜L≤100 at 0.5 mm, any cross-section.
        ''' </summary>
        Private _startSize As UShort = 0, _endSize As UShort = 100
        Private _thickness As Double = 0.5

        <XmlAttribute("CrossSection")>
        <DisplayName("截面类型")>
        <Description("适用当前厚度取值的风管截面类型，通用表示任意截面")>
        Public Property CrossSection As AirDuctCrossSectionType = AirDuctCrossSectionType.通用

        <XmlAttribute("StartSize")>
        <Browsable(False)>
        Public Property StartSize As UShort
            Get
                Return _startSize
            End Get
            Set(value As UShort)
                If value < _endSize Then _startSize = value
            End Set
        End Property

        <XmlAttribute("EndSize")>
        <Browsable(False)>
        Public Property EndSize As UShort
            Get
                Return _endSize
            End Get
            Set(value As UShort)
                If value > _startSize Then _endSize = value
            End Set
        End Property

        <XmlIgnore()>
        <DisplayName("边长(mm)")>
        <Description("风管最大边长(圆形风管为直径)范围，用于指示一定范围的风管厚度取值")>
        Public Property SizeRange As String
            Get
                Return CStr(_startSize) & "＜L≤" & CStr(_endSize)
            End Get
            Set(value As String)
                Dim mtchA As Match = AzRegex.RgxIntValueRange.Match(value.Trim)
                If mtchA.Success Then
                    Dim intStart As UShort, intEnd As UShort
                    If UShort.TryParse(mtchA.Groups("A").Value, intStart) AndAlso
                       UShort.TryParse(mtchA.Groups("C").Value, intEnd) Then
                        If intStart < intEnd Then
                            _startSize = intStart
                            _endSize = intEnd
                        Else
                            MessageBox.Show("输入不合法，边长的起始值必须小于终止值。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show("输入不合法，边长最大值不能超过" & CStr(UShort.MaxValue), "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("Value")>
        <DisplayName("厚度(mm)")>
        <Description("风管厚度值，该值必须为大于0的数值，单位：mm")>
        Public Property Thickness As Double
            Get
                Return _thickness
            End Get
            Set(value As Double)
                If value > 0 Then _thickness = value
            End Set
        End Property

        ''' <summary>
        ''' 从另一行复制截面、边长范围和厚度
        ''' </summary>
        Public Sub CopyFrom(other As AirDuctThicknessDataA)
            CrossSection = other.CrossSection
            _startSize = other._startSize
            _endSize = other._endSize
            _thickness = other._thickness
        End Sub

        ''' <summary>
        ''' Orders by StartSize, then by cross-section.
        ''' </summary>
        Private Function CompareTo(other As AirDuctThicknessDataA) As Integer Implements IComparable(Of AirDuctThicknessDataA).CompareTo
            Dim result = _startSize.CompareTo(other._startSize)
            If result <> 0 Then Return result
            Return CrossSection.CompareTo(other.CrossSection)
        End Function
    End Class

    ''' <summary>
    ''' 风管厚度：某一压力等级的厚度数据
    ''' </summary>
    <XmlRoot("Pressure")>
    Public Class AirDuctThicknessPressureA
        Implements IComparable(Of AirDuctThicknessPressureA)

        Private ReadOnly _thicknessItem As New List(Of AirDuctThicknessDataA)

        <XmlAttribute("Name")>
        <DisplayName("压力等级")>
        Public Property PressureLevel As AirDuctPressureLevel

        <XmlElement("Thickness")>
        <Browsable(False)>
        Public ReadOnly Property ThicknessItem As List(Of AirDuctThicknessDataA)
            Get
                Return _thicknessItem
            End Get
        End Property

        Private Function CompareTo(other As AirDuctThicknessPressureA) As Integer Implements IComparable(Of AirDuctThicknessPressureA).CompareTo
            Return PressureLevel.CompareTo(other.PressureLevel)
        End Function
    End Class

    ''' <summary>
    ''' 风管厚度：某一风管材质的各压力等级数据
    ''' </summary>
    <XmlRoot("Material")>
    Public Class AirDuctThicknessMaterialA
        Implements IComparable(Of AirDuctThicknessMaterialA)

        Private ReadOnly _pressureItems As New List(Of AirDuctThicknessPressureA)

        <XmlAttribute("Name")>
        <DisplayName("材质")>
        Public Property Material As String = ""

        ''' <summary>
        ''' 匹配风管材质名称的关键字(StringOperate.IsMatch 的模式)
        ''' </summary>
        <XmlAttribute("Keyword")>
        <DisplayName("关键字")>
        Public Property Keyword As String = ""

        <XmlElement("Pressure")>
        <Browsable(False)>
        Public ReadOnly Property PressureItems As List(Of AirDuctThicknessPressureA)
            Get
                Return _pressureItems
            End Get
        End Property

        ''' <summary>
        ''' 获取指定压力等级的厚度数据，不存在则返回Nothing
        ''' </summary>
        Public Function GetPressureData(pressureLevel As AirDuctPressureLevel) As AirDuctThicknessPressureA
            For Each pressureData In _pressureItems
                If pressureData.PressureLevel = pressureLevel Then Return pressureData
            Next
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return Material
        End Function

        Private Function CompareTo(other As AirDuctThicknessMaterialA) As Integer Implements IComparable(Of AirDuctThicknessMaterialA).CompareTo
            Return String.Compare(Material, other.Material, StringComparison.Ordinal)
        End Function
    End Class
End Namespace
