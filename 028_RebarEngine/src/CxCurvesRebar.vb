' Holds the data for restoring one rebar whose shape is given by curves grouped by plane, on top
' of the identity and hook data kept by CxRebar. The overloaded InitData must be called to fill
' the read-only count, spacing, shape-rebuild flags and board line id. It first hands the style,
' host, names and hook strings to the base InitData, then stores the curve groups and the plane
' normal. The curve groups and normal also stay writable through their properties, which
' CalcCXRebar uses to set the normal before InitData runs.
Imports System.Collections.Generic
Imports CXSolidClass
Imports GraphicsMathLib
Public Class CxCurvesRebar
    Inherits CxRebar
    ''' <summary>
    ''' Each inner list is one group of curves sharing a plane; CalcCXRebar fills it from
    ''' ListCXCurveAndPlan.GetSiglePlaneCurves and only builds this object when there is at least
    ''' one group.
    ''' </summary>
    Dim _listPlaneCurve As List(Of List(Of CxCurve)) = Nothing
    ''' <summary>
    ''' 所有的曲线都定义在一个平面，或其平行平面。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property listPlaneCurve As List(Of List(Of CxCurve))
        Get
            Return _listPlaneCurve
        End Get
        Set(value As List(Of List(Of CxCurve)))
            _listPlaneCurve = value
        End Set
    End Property
    ''' <summary>
    ''' 设置钢筋可反向编辑
    ''' </summary>
    Dim _SetHookReversed As Boolean = False
    ''' <summary>
    ''' InitData does not touch this flag, so it stays False unless set directly.
    ''' </summary>
    Public Property SetHookReversed() As Boolean
        Get
            Return _SetHookReversed
        End Get
        Set(ByVal value As Boolean)
            _SetHookReversed = value
        End Set
    End Property
    Dim _normal As CxXYZ = Nothing
    ''' <summary>
    ''' 钢筋所在平面的法向量。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Normal As CxXYZ
        Get
            Return _normal
        End Get
        Set(value As CxXYZ)
            _normal = value
        End Set
    End Property
    Dim _gs As Integer = 0
    ''' <summary>
    ''' 当前钢筋的根数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property gs As Integer
        Get
            Return _gs
        End Get
    End Property
    Dim _space As Double = 0.0#
    ''' <summary>
    ''' 钢筋间距
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Spcae As Double
        Get
            Return _space
        End Get
    End Property
    Dim _useExistingShapeIfPossible As Boolean = True
    ''' <summary>
    ''' 变更钢筋弯钩时，钢筋实体是否重建
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property UseExistingShapeIfPossible As Boolean
        Get
            Return _useExistingShapeIfPossible
        End Get
    End Property
    Dim _createNewShape As Boolean = True
    ''' <summary>
    ''' 是否建新钢筋
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CreateNewShape As Boolean
        Get
            Return _createNewShape
        End Get
    End Property
    Dim _BoardLineId As Integer = 0
    ''' <summary>
    ''' 板边界线的Id。（用于生成比较特殊的钢筋）
    ''' </summary>
    Public ReadOnly Property BoardLineId As Integer
        Get
            Return _BoardLineId
        End Get
    End Property
    Public Overloads Sub InitData(ByVal rebarHostId As Integer, ByVal gjName As String, ByVal extensionName As String,
                        ByVal gs As Integer, ByVal space As Double, ByVal rebarStyle As Integer,
                        ByVal listPlaneCurve As List(Of List(Of CxCurve)), ByVal normal As CxXYZ,
                        ByVal startHook As String, ByVal endHook As String, Optional ByVal startHookOrient As Integer = 1, Optional ByVal endHookOrient As Integer = 1,
                        Optional ByVal useExistingShapeIfPossible As Boolean = True, Optional ByVal createNewShape As Boolean = True, Optional ByVal BoardLineId As Integer = 0)
        ' The integer style is cast to CxRebarStyle here, and the base call parses startHook and
        ' endHook, so a hook string without a '-' leaves that end's angle and type at their
        ' defaults.
        MyBase.InitData(CType(rebarStyle, CxRebarStyle), rebarHostId, gjName, extensionName, startHook, endHook, startHookOrient, endHookOrient)
        _gs = gs
        _space = space
        _listPlaneCurve = listPlaneCurve
        _normal = normal
        _useExistingShapeIfPossible = useExistingShapeIfPossible
        _createNewShape = createNewShape
        ' CalcCXRebar passes its fid argument here unchanged, including when it is 0.
        _BoardLineId = BoardLineId
    End Sub
End Class
