' Abstract base for the restorable rebar records: it keeps the style, host id, names, hook angles,
' hook types and hook orientations, all read-only and filled only through InitData. InitData
' splits each hook string such as '箍筋-135度' into a type and an angle, and derived classes call it
' from their own InitData overloads before storing their geometry. The hook adjustment results and
' the bending-table data are public fields set afterwards through SetRebarHookResult and
' SetBarBendingData, which CalcCXRebar calls once the quantities are worked out.
Imports CXSolidClass
Imports RebarEngine.Calculate
''' <summary>
''' 用于钢筋的还原的基类
''' </summary>
Public MustInherit Class CxRebar
      ''' <summary>
    ''' 默认为-1，不存储到数据库。
    ''' </summary>
    ''' <remarks></remarks>
    Dim _RecordNumber As Integer = -1
    ''' <summary>
    ''' Nothing in this class changes it, so it stays -1 until a caller sets it.
    ''' </summary>
    Public Property RecordNumber As Integer
        Get
            Return _RecordNumber
        End Get
        Set(value As Integer)
            _RecordNumber = value
        End Set
    End Property
    Dim _rebarStyle As CxRebarStyle = CxRebarStyle.Standard
    ''' <summary>
    ''' 钢筋样式
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property RebarStyle As CxRebarStyle
        Get
            Return _rebarStyle
        End Get
    End Property
    Dim _RebarHostId As Integer = 0
    ''' <summary>
    ''' 钢筋物主Id
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property RebarHostId As Integer
        Get
            Return _RebarHostId
        End Get
    End Property
    Dim _gjName As String = ""
    ''' <summary>
    ''' 钢筋的名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property gjName As String
        Get
            Return _gjName
        End Get
    End Property
    Dim _extensionName As String = ""
    ''' <summary>
    ''' 钢筋的拓展属性名称，外部的拓展函数，
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ExtensionName As String
        Get
            Return _extensionName
        End Get
    End Property
    ''' <summary>
    ''' 钢筋绘图的弯钩属性
    ''' </summary>
    ''' <remarks></remarks>
    Dim _startHookAng As Integer = 0
    '开始弯钩角度
    Public ReadOnly Property StartHookAng As Integer
        Get
            Return _startHookAng
        End Get
    End Property
    '结束弯钩角度
    Dim _endHookAng As Integer = 0
    Public ReadOnly Property EndHookAng As Integer
        Get
            Return _endHookAng
        End Get
    End Property
    '开始弯钩类型
    Dim _startHookType As String = ""
    Public ReadOnly Property StartHookType As String
        Get
            Return _startHookType
        End Get
    End Property
    '结束弯钩类型
    Dim _endHookType As String = ""
    Public ReadOnly Property EndHookType As String
        Get
            Return _endHookType
        End Get
    End Property
    Dim _startHookOrient As Integer = 0
    ''' <summary>
    ''' 起点弯钩朝向
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property StartHookOrient As Integer
        Get
            Return _startHookOrient
        End Get
    End Property
    Dim _endHookOrient As Integer = 0
    ''' <summary>
    ''' 终点弯钩朝向
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EndHookOrient As Integer
        Get
            Return _endHookOrient
        End Get
    End Property
    ''' <summary>
    ''' Left null until SetRebarHookResult assigns it; the value is stored exactly as the caller
    ''' gives it.
    ''' </summary>
    Public rebar_hook_Start_Result As JssResult = Nothing
    Public rebar_hook_End_Result As JssResult = Nothing
    ''' <summary>
    ''' CalcCXRebar sets this only when a bending-table lookup returned a result, so it can stay
    ''' null.
    ''' </summary>
    Public bendingData As BarBendingMultiplier = Nothing
    ''' <summary>
    ''' Must run before the hook properties are read; both orientations default to 1, while the
    ''' angle fields start at 0 and the type fields at an empty string.
    ''' </summary>
    Public Overridable Sub InitData(ByVal RebarStyle As CxRebarStyle, ByVal RebarHostId As Integer, ByVal gjName As String,
                                    ByVal extensionName As String, ByVal startHook As String,
                                    ByVal endHook As String,
                                    Optional ByVal startHookOrient As Integer = 1, Optional ByVal endHookOrient As Integer = 1)
        _rebarStyle = RebarStyle
        _RebarHostId = RebarHostId
        _gjName = gjName
        _extensionName = extensionName
        ' Each end is parsed on its own, so a valid start hook with an empty end hook sets only
        ' the start angle and type.
        GetHookAngAndType(startHook, _startHookAng, _startHookType)
        GetHookAngAndType(endHook, _endHookAng, _endHookType)
        _startHookOrient = startHookOrient
        _endHookOrient = endHookOrient
    End Sub
    ''' <summary>
    ''' The Integer angle fields are passed ByRef to a Double parameter, so VB copies the parsed
    ''' value back with a conversion to Integer when the call returns.
    ''' </summary>
    Private Sub GetHookAngAndType(ByVal HookValue As String, ByRef hookAng As Double, ByRef hookType As String)
        ' Spaces and '度' are dropped before splitting on '-', so '箍筋 - 135度' becomes the parts
        ' '箍筋' and '135'.
        Dim HookArr As String() = HookValue.Replace(" ", "").Replace("度", "").Split("-"c)
        ' With fewer than two parts, for example an empty string, hookAng and hookType keep
        ' whatever they held.
        If HookArr.Length < 2 Then Return
        hookType = HookArr(0)
        ' Only the first two parts are used; a non-numeric angle part makes CDbl throw
        ' InvalidCastException.
        hookAng = CDbl(HookArr(1))
    End Sub
    ''' <summary>
    ''' 设置钢筋的弯钩调整值
    ''' </summary>
    ''' <param name="hook_Start_Result"></param>
    ''' <param name="hook_End_Result"></param>
    Public Sub SetRebarHookResult(hook_Start_Result As JssResult, hook_End_Result As JssResult)
        ' Both values are stored as given, including null.
        rebar_hook_Start_Result = hook_Start_Result
        rebar_hook_End_Result = hook_End_Result
    End Sub
    ''' <summary>
    ''' 设置弯曲表与计算式信息
    ''' </summary>
    ''' <param name="bendData"></param>
    ''' <remarks></remarks>
    Public Sub SetBarBendingData(ByVal bendData As BarBendingMultiplier)
        bendingData = bendData
    End Sub
End Class
