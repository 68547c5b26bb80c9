' A row entity for the grid of pipe pad and pipe clamp selection criteria. It holds a sequence
' number, diameter-band text, support type and specification, and the support's distance from the
' pipe edge. ExtractQuantityRange reads every bracketed quantity range inside the diameter-band
' text and returns their summed lower and upper bounds. Both full constructors write the fields
' directly, so the positive-number check in the SupportPipeEdgeDistance setter applies only to
' later assignments through the property.
Imports System.Text.RegularExpressions

''' <summary>
''' 管垫、管卡选型标准 DATAGRADIVEW 的实体类
''' </summary>
''' <remarks></remarks>
Public Class SelectionCriteriaGrdClass
    Private _sequenceNumber As Integer             '序号(整型)
    Private _pipeDiameterModel As String           '管道直径档位
    Private _supportType As String                 '支架类型
    Private _supportSpecification As String        '支架规格型号
    Private _supportPipeEdgeDistance As String     '支架距离管道边缘(单位:mm)
    Public _pipeClampTypes As String
    Public _padTypes As String
    Public _datalist As String

    Public Sub New(ByVal sequenceNumber As Integer, ByVal pipeDiameterModel As String, ByVal supportType As String,
                   ByVal supportSpecification As String, ByVal supportPipeEdgeDistance As String)
        _sequenceNumber = sequenceNumber
        _pipeDiameterModel = pipeDiameterModel
        _supportType = supportType
        _supportSpecification = supportSpecification
        _supportPipeEdgeDistance = supportPipeEdgeDistance
    End Sub

    Public Sub New(ByVal sequenceNumber As Integer, ByVal pipeDiameterModel As String, ByVal supportType As String,
                   ByVal supportSpecification As String, ByVal supportPipeEdgeDistance As Double, ByVal pipeClampTypes As String, ByVal padTypes As String)
        _sequenceNumber = sequenceNumber
        _pipeDiameterModel = pipeDiameterModel
        _supportType = supportType
        _supportSpecification = supportSpecification
        ' The Double argument is implicitly converted to a String using the current culture before
        ' it is stored.
        _supportPipeEdgeDistance = supportPipeEdgeDistance
        _pipeClampTypes = pipeClampTypes
        _padTypes = padTypes
    End Sub
    Public Sub New()
    End Sub

    Public Property SequenceNumber() As Integer
        Get
            Return _sequenceNumber
        End Get
        Set(value As Integer)
            _sequenceNumber = value
        End Set
    End Property

    Public Property PipeDiameterModel() As String
        Get
            Return _pipeDiameterModel
        End Get
        Set(value As String)
            _pipeDiameterModel = value
        End Set
    End Property

    Public Property SupportType() As String
        Get
            Return _supportType
        End Get
        Set(value As String)
            _supportType = value
        End Set
    End Property

    Public Property SupportSpecification() As String
        Get
            Return _supportSpecification
        End Get
        Set(value As String)
            _supportSpecification = value
        End Set
    End Property

    Public Property SupportPipeEdgeDistance() As String
        Get
            Return _supportPipeEdgeDistance
        End Get
        Set(value As String)
            ' The IsNumeric check runs first so that CDbl cannot throw. Values like "0", "-5" or
            ' "abc" end in ArgumentException.
            If IsNumeric(value) AndAlso CDbl(value) > 0 Then
                _supportPipeEdgeDistance = value
            Else
                Throw New ArgumentException("请检查输入的值.")
            End If
        End Set
    End Property


    '提取值
    Public Function ExtractQuantityRange() As (Integer, Integer)
        ' 初始化最小数量和最大数量
        Dim minQuantity As Integer = 0
        Dim maxQuantity As Integer = 0

        ' 在值区间提取出具体数字：DN15(1~3)DN20~DN25(3~5) --> 提取： (1,3) and (3,5)
        '依次遍历
        Dim pattern As String = "\((\d+)(~(\d+))?\)"
        ' Group 1 captures the first number and group 3 the optional number after "~". If
        ' PipeDiameterModel is Nothing, Regex.Matches throws ArgumentNullException.
        Dim matches As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches(PipeDiameterModel, pattern)

        ' 累加
        For Each match As System.Text.RegularExpressions.Match In matches
            Dim minValueText = match.Groups(1).Value

            Dim minValue = Integer.Parse(minValueText)
            ' A bracket with a single number, such as "(2)", uses that number as both bounds.
            Dim maxValue = If(match.Groups(3).Success, Integer.Parse(match.Groups(3).Value), minValue)

            minQuantity += minValue
            maxQuantity += maxValue
        Next
        ' For "DN15(1~3)DN20~DN25(3~5)" the result is (1+3, 3+5) = (4, 8). Text with no brackets
        ' gives (0, 0).
        Return (minQuantity, maxQuantity)

    End Function

End Class
