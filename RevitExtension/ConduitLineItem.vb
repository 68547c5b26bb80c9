''' <summary>
''' Represents one wiring entry whose LinesLength is a comma-separated string with one slot per
''' line, where 自动匹配 marks an unset length, and whose LineCount, Scale and SectionArea setters throw
''' on negatives. ResetLinesLength rebuilds the string to exactly LineCount slots when LineCount is
''' above zero, either all placeholders or existing values padded or cut. For example, "5,8" with
''' LineCount 3 and False gives "5,8,自动匹配". GetLengthArray first runs a full reset when the string
''' is empty. AppendItem adds the other entry's count, appends its lengths after a comma and takes
''' its other fields. Equals compares Name only, and Clone copies every field through the setters.
''' </summary>
Public Class ConduitLineItem
    Implements ICloneable

    Dim _name As String
    Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property
    Dim _lineCount As Integer
    Property LineCount As Integer
        Get
            Return _lineCount
        End Get
        Set(value As Integer)
            If value < 0 Then Throw New Exception("值不能小于0")
            _lineCount = value
        End Set
    End Property
    Dim _scale As Double
    Property Scale As Double
        Get
            Return _scale
        End Get
        Set(value As Double)
            If value < 0 Then Throw New Exception("值不能小于0")
            _scale = value
        End Set
    End Property
    Dim _weakStrongElec As String
    Property WeakStrongElec As String
        Get
            Return _weakStrongElec
        End Get
        Set(value As String)
            _weakStrongElec = value
        End Set
    End Property
    Dim _specification As String
    Property Specification As String
        Get
            Return _specification
        End Get
        Set(value As String)
            _specification = value
        End Set
    End Property
    Dim _linesLength As String
    ''' <summary>
    ''' 输入的是线段长度，相当于修改参数，实际布置下来会有一些偏差，要检查！
    ''' </summary>
    ''' <returns></returns>
    Property LinesLength As String
        Get
            Return _linesLength
        End Get
        Set(value As String)
            _linesLength = value
        End Set
    End Property
    Dim _classType As String
    Property ClassType As String
        Get
            Return _classType
        End Get
        Set(value As String)
            _classType = value
        End Set
    End Property
    Dim _sectionArea As Double
    Property SectionArea As Double
        Get
            Return _sectionArea
        End Get
        Set(value As Double)
            If value < 0 Then Throw New Exception("值不能小于0")
            _sectionArea = value
        End Set
    End Property
    ''' <summary>
    ''' 深复制
    ''' </summary>
    ''' <returns></returns>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim itemN As New ConduitLineItem
        itemN.Name = Name
        itemN.LineCount = LineCount
        itemN.Scale = Scale
        itemN.WeakStrongElec = WeakStrongElec
        itemN.Specification = Specification
        itemN.LinesLength = LinesLength
        itemN.ClassType = ClassType
        itemN.SectionArea = SectionArea
        Return itemN
    End Function
    ''' <summary>
    ''' 只判断配线名称
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is ConduitLineItem Then
            If obj Is Nothing Then Return False
            Dim targetItem As ConduitLineItem = obj
            If Name.Equals(targetItem.Name) Then Return True

        End If

        Return False
    End Function
    ''' <summary>
    ''' 追加子
    ''' </summary>
    ''' <param name="newItem">子项</param>
    Public Sub AppendItem(newItem As ConduitLineItem)
        LineCount += newItem.LineCount
        Scale = newItem.Scale
        Specification = newItem.Specification
        WeakStrongElec = newItem.WeakStrongElec
        LinesLength &= "," & newItem.LinesLength
        ClassType = newItem.ClassType
        SectionArea = newItem.SectionArea
    End Sub
    ''' <summary>
    ''' 重新构建长度，根据配线数量生成初始数据
    ''' </summary>
    ''' <param name="isRebuildDefaultData">是否全部重新赋默认值</param>
    Public Sub ResetLinesLength(Optional isRebuildDefaultData As Boolean = True)
        If LineCount > 0 Then
            Dim sb As New Text.StringBuilder
            If isRebuildDefaultData OrElse String.IsNullOrEmpty(LinesLength) Then
                For i As Integer = 0 To LineCount - 1
                    sb.Append("自动匹配,")
                Next
            Else
                Dim s = Me.GetLengthArray
                For i As Integer = 0 To LineCount - 1
                    If i < s.Length Then
                        sb.Append(s(i))
                        sb.Append(",")
                    Else
                        '本条数据内线缆数量大于长度原有个数的情况
                        sb.Append("自动匹配,")
                    End If
                Next
            End If
            LinesLength = sb.ToString.TrimEnd(","c)
        End If
    End Sub
    ''' <summary>
    ''' 获取长度数组
    ''' </summary>
    ''' <returns></returns>
    Public Function GetLengthArray() As String()
        If String.IsNullOrEmpty(LinesLength) Then ResetLinesLength()
        Dim aa = LinesLength.Split(","c)
        Return aa
    End Function
End Class
