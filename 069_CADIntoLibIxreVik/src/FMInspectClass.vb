''' <summary>
''' FM检查类
''' FMinspects
''' </summary>
Public Class FMInspectClass
    Private _mIns As ModelInstanceClass                              '模型实列
    Private _Err As FMErrInfoEnum                              '错误信息
    ''' <summary>
    ''' MIns is Nothing and Err holds the enum's zero value until AddComparisonData is called.
    ''' </summary>
    Public ReadOnly Property MIns() As ModelInstanceClass
        Get
            Return _mIns
        End Get
    End Property
    '错误信息
    Public ReadOnly Property Err() As FMErrInfoEnum
        Get
            Return _Err
        End Get
    End Property
    ''' <summary>
    ''' 来源数据
    ''' </summary>
    ''' <param name="mIns"></param>
    ''' <param name="err"></param>
    ''' <remarks></remarks>
    Public Sub AddComparisonData(ByVal mIns As ModelInstanceClass, ByVal err As FMErrInfoEnum)
        ' Each call replaces the previous pair, so one object holds a single instance and a
        ' single error.
        _mIns = mIns
        _Err = err
    End Sub
End Class
