''' <summary>
''' 节点表达类，不存储点信息，只存储表达的计算方式
''' </summary>
''' <remarks></remarks>
Public Class RvtNodeExpressClass
    Public jsj As String = ""
    Public gszj As String = ""

    ''' <summary>
    ''' 偏移数据，如果为空，或者数量  0 个，则为顺直筋
    ''' </summary>
    ''' <remarks></remarks>
    Public pOffsetData As RvtExOffsetData = Nothing


    ''' <summary>
    ''' 负责生成 RvtNodeExpressClass ，给主方程用
    ''' </summary>
    ''' <param name="offsetData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Create(offsetData As RvtExOffsetData, jsj As String, gszj As String) As RvtNodeExpressClass
        ' Returns Nothing rather than an object when there is no offset data, so callers must
        ' check the result; offsetData itself must not be Nothing.
        If offsetData.BoolNothing Then Return Nothing
        Dim re As New RvtNodeExpressClass(offsetData, jsj, gszj)
        Return re
    End Function


    ''' <summary>
    ''' Private, so every instance goes through Create and always has offset data.
    ''' </summary>
    Private Sub New(offsetData As RvtExOffsetData, jsj As String, gszj As String)
        pOffsetData = offsetData
        Me.jsj = jsj
        Me.gszj = gszj
    End Sub
End Class
