' Represents one calculated quantity for a graphic element, identified by graphic id, floor,
' system id, property id, calculation item and region. Setting Formula evaluates the text: plain
' numbers are parsed directly, while other text first has its 【…】 spans stripped by ReplaceStr and
' is then evaluated by DataTable.Compute. Quantity changes only when that evaluation succeeds.
' Update copies formula, quantity and region from another part with the same identity, without
' evaluating again.
Imports RaldaZa.NetExtension.StringOperate


Public Class ComponentsParts
    ''' <summary>
    ''' 图形Id
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property GraphicId As Integer

    ''' <summary>
    ''' 楼层数
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property FloorNum As SByte

    Private ReadOnly _systemId As Integer

    ''' <summary>
    ''' 系统ID
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property SystemId As Integer
        Get
            Return _systemId
        End Get
    End Property

    ''' <summary>
    ''' ''' 属性ID(构件类型+构件名称+专业+系统+独立编号)的Hash值
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PropertyId As Integer

    ''' <summary>
    ''' 计算项
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ComputeItemName As CalcuItemEnum

    ''' <summary>
    ''' 工程量表达式
    ''' </summary>
    ''' <remarks></remarks>
    Private _formula As String = ""

    ''' <summary>工程量表达式</summary>
    Public Property Formula As String
        Get
            Return _formula
        End Get
        Set(value As String)
            value = value.Trim
            ' An empty value returns early only when the stored formula is also empty; otherwise
            ' it goes on to evaluation.
            If value.Length <= 0 AndAlso value = _formula Then Return
            If IsNumeric(value) Then
                _quantity = Convert.ToDouble(value)
                _formula = value
            Else
                ' If evaluation fails, both _formula and _quantity keep their previous values. For
                ' "2*3.5" Calculate yields 7, which becomes Quantity.
                Dim calc As Double = 0
                If Calculate(value, calc) Then
                    _quantity = calc
                    _formula = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' 工程量
    ''' </summary>
    ''' <remarks></remarks>
    Private _quantity As Double

    Public ReadOnly Property Quantity As Double
        Get
            Return _quantity
        End Get
    End Property
    ''分区号
    Private _regionId As Long

    Public ReadOnly Property RegionId As Long
        Get
            Return _regionId
        End Get
    End Property

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="graphicId">图形id</param>
    Public Sub New(graphicId As Integer, floorNum As SByte, systemId As Integer, propertyId As Integer, calcutItem As CalcuItemEnum, Optional regionId As Long = 0)
        ' The identity values are fixed here. regionId defaults to 0 and is the only one of them
        ' that Update may later overwrite.
        _graphicId = graphicId
        _floorNum = floorNum
        _systemId = systemId
        _propertyId = propertyId
        _computeItemName = calcutItem
        _regionId = regionId
    End Sub

    ''' <summary>
    ''' Copies the formula and region only when graphic id, property id and system id all match.
    ''' It writes _formula and _quantity directly, so the setter's evaluation does not run.
    ''' </summary>
    Public Sub Update(otherQuantity As ComponentsParts)
        ' Equals is not overridden in this class, so this returns early only when the part is
        ' passed to itself.
        If Me.Equals(otherQuantity) Then Return
        If Me._propertyId <> otherQuantity._propertyId OrElse Me._systemId <> otherQuantity._systemId Then Return
        If Me.GraphicId <> otherQuantity.GraphicId Then Return
        Me._formula = otherQuantity._formula
        Me._quantity = otherQuantity._quantity
        _regionId = otherQuantity.RegionId
    End Sub

    Public Overrides Function ToString() As String
        ' Gives, for example, "12(345):2*3=6" for graphic 12, property id 345 and formula 2*3.
        Return GraphicId & "(" & PropertyId.ToString() & "):" _
            & Formula & "=" & Quantity.ToString
    End Function

    ''' <summary>
    ''' 计算工程量
    ''' </summary>
    Private Function Calculate(str As String, ByRef calcValue As Double) As Boolean
        Dim result As Boolean = False
        ' Bracketed names are removed first so that Compute sees only arithmetic.
        ReplaceStr(str)
        Dim dt As New DataTable
        ' Any exception from Compute, or from converting its result to Double, is swallowed;
        ' calcValue is left unchanged and the function returns False.
        Try
            calcValue = CDbl(dt.Compute(str, ""))
            result = True
        Catch
        Finally
        End Try
        Return result
    End Function

    ''' <summary>
    ''' 去掉表达式中的非数字和字母
    ''' </summary>
    ''' <param name="str">原始字符串</param>
    ''' <remarks></remarks>
    Private Sub ReplaceStr(ByRef str)
        ' Acts only when a 【 appears before the first 】. The text from the first 【 to the first 】
        ' is cut out, the regex then removes the remaining 【…】 spans (including ones holding one
        ' nested span), and the call recurses until no such pair is left, so "【长度】2*3" becomes
        ' "2*3".
        If str.Contains("【"c) And str.Contains("】"c) Then
            If str.IndexOf("【"c) < str.IndexOf("】"c) Then
                str = str.Substring(0, str.IndexOf("【"c)) + str.Substring(str.IndexOf("】"c) + 1)
                Dim reg = New Text.RegularExpressions.Regex("【[\u4E00-\u9FA5A-Za-z0-9_℃\u0020\u3000\-\.\*\(\) \ （\） \ +]+】|【[\u4E00-\u9FA5A-Za-z0-9_℃\u0020\u3000\-\.\*\(\)\（\）\+]+【[\u4E00-\u9FA5A-Za-z0-9_℃\u0020\u3000\-\.\*\(\)\（\）\+]+】[\u4E00-\u9FA5A-Za-z0-9_℃\u0020\u3000\-\.\*\(\)\（\）\+]+】")
                Dim callback = New Text.RegularExpressions.MatchEvaluator(AddressOf MathEvalFunction)

                str = reg.Replace(str, callback)
                ReplaceStr(str)
            End If
        End If
    End Sub

    Private Function MathEvalFunction(match As Text.RegularExpressions.Match) As String
        ' Returns an empty string so that each regex match is deleted rather than replaced.
        Return String.Empty
    End Function
End Class
