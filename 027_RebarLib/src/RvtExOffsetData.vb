Imports Autodesk.Revit.DB

''' <summary>
''' 用于收集保存 一系列 RvtExOffsetClass 的类。
''' </summary>
''' <remarks></remarks>
Public Class RvtExOffsetData
    Private _offsetData As New List(Of RvtExOffsetClass)

    ''' <summary>
    ''' 偏移数据
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property OffsetData As List(Of RvtExOffsetClass)
        Get
            ' Hands out the live list, so callers that add or clear entries change this object and
            ' what BoolNothing reports.
            Return _offsetData
        End Get
    End Property


    ''' <summary>
    ''' Stays True until SetDefaultVert or the three-argument Add changes it.
    ''' </summary>
    Private _defaultVert As Boolean = True  ' 默认的偏移方向
    ''' <summary>
    ''' 默认的偏移方向
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DefaultVert As Boolean
        Get
            Return _defaultVert
        End Get
    End Property

    Public Sub SetDefaultVert(boolDefaultVert As Boolean)
        _defaultVert = boolDefaultVert
    End Sub

    ''' <summary>
    ''' 添加  len vert 数据
    ''' </summary>
    ''' <param name="len"></param>
    ''' <param name="vert"></param>
    ''' <remarks></remarks>
    Public Sub Add(len As Double, vert As XYZ)
        Dim pd As New RvtExOffsetClass(len, vert)
        _offsetData.Add(pd)
    End Sub

    ''' <summary>
    ''' 添加  len vert 数据, 同时设置 默认偏移方向
    ''' </summary>
    ''' <param name="len"></param>
    ''' <param name="vert"></param>
    ''' <remarks></remarks>
    Public Sub Add(len As Double, vert As XYZ, defatltVert As Boolean)
        Dim pd As New RvtExOffsetClass(len, vert)
        _offsetData.Add(pd)

        ' Overwrites the default on every call, so the flag from the last call wins.
        Me.SetDefaultVert(defatltVert)
    End Sub
    ''' <summary>
    ''' 添加  len vert 数组
    ''' </summary>
    ''' <param name="lenArr"></param>
    ''' <param name="vertArr"></param>
    ''' <remarks></remarks>
    Public Sub Add(lenArr() As Double, vertArr() As XYZ)
        ' vertArr needs at least as many entries as lenArr; extra vectors are ignored, and fewer
        ' raise an index error.
        For i As Integer = 0 To lenArr.Length - 1
            Dim pd As New RvtExOffsetClass(lenArr(i), vertArr(i))
            _offsetData.Add(pd)
        Next
    End Sub

    ''' <summary>
    ''' 判断是否没有偏移数据
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BoolNothing() As Boolean
        ' An empty list is what marks a straight bar in RvtNodeExpressClass.
        If _offsetData Is Nothing OrElse _offsetData.Count = 0 Then Return True
        Return False
    End Function
End Class
