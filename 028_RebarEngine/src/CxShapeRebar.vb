' Holds the data for restoring a rebar drawn from a named shape in the shape library, placed by an
' origin point and two direction vectors and sized by a CxParaStorage of drawing parameters. Two
' InitData overloads fill it. One passes empty hook strings to the base, so the hook angles stay 0
' and the types stay empty. The other forwards real start and end hook strings to be parsed, and
' both leave the hook orientations at the base default of 1.
Imports CXSolidClass
Imports RebarEngine.Calculate
''' <summary>
''' 用于图集钢筋的还原
''' </summary>
Public Class CxShapeRebar
    Inherits CxRebar
    Dim _RebarShapeName As String = ""
    ''' <summary>
    ''' 钢筋图集名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property RebarShapeName As String
        Get
            Return _RebarShapeName
        End Get
    End Property
    Dim _origin As CxXYZ = Nothing
    ''' <summary>
    ''' 钢筋的原点
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property origin As CxXYZ
        Get
            Return _origin
        End Get
    End Property
    ''' <summary>
    ''' X向量
    ''' </summary>

    Dim _xVec As CxXYZ = Nothing
    Public ReadOnly Property xVec As CxXYZ
        Get
            Return _xVec
        End Get
    End Property
    ''' <summary>
    ''' y向量
    ''' </summary>

    Dim _yVec As CxXYZ = Nothing
    Public ReadOnly Property yVec As CxXYZ
        Get
            Return _yVec
        End Get
    End Property
    ''' <summary>
    ''' CalcCXRebar supplies rebarData.ParaStorage here through the overload without hook strings.
    ''' </summary>
    Dim _shapePara As CxParaStorage
    ''' <summary>
    ''' 实际绘制参数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ShapePara As CxParaStorage
        Get
            Return _shapePara
        End Get
    End Property
    Public Overloads Sub InitData(ByVal rebarStyle As CxRebarStyle, ByVal rebarHostId As Integer, ByVal gjName As String,
                                  ByVal extensionName As String,
                                  ByVal RebarShapeName As String, ByVal origin As CxXYZ,
                                  ByVal xVec As CxXYZ, ByVal yVec As CxXYZ, shapePara As CxParaStorage)
        ' Empty hook strings split into a single part, so the base leaves the hook angle and type
        ' fields at their defaults.
        MyBase.InitData(rebarStyle, rebarHostId, gjName, extensionName, "", "")
        _RebarShapeName = RebarShapeName
        _origin = origin
        _xVec = xVec
        _yVec = yVec
        _shapePara = shapePara
    End Sub
    Public Overloads Sub InitData(ByVal rebarStyle As CxRebarStyle, ByVal rebarHostId As Integer, ByVal gjName As String, ByVal extensionName As String, ByVal RebarShapeName As String, ByVal origin As CxXYZ, _
                                  ByVal xVec As CxXYZ, ByVal yVec As CxXYZ, startHook As String, endHook As String, ByVal shapePara As CxParaStorage)
        ' Here the base parses the hook strings, for example '直筋-180' gives the type '直筋' and the
        ' angle 180.
        MyBase.InitData(rebarStyle, rebarHostId, gjName, extensionName, startHook, endHook)
        _RebarShapeName = RebarShapeName
        _origin = origin
        _xVec = xVec
        _yVec = yVec
        _shapePara = shapePara
    End Sub
End Class
