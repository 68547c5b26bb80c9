Imports Autodesk.Revit.DB

''' <summary>
''' Pairs a picked point with its sequence number and, optionally, the element it lies on.
''' </summary>
Public Class ElemXYZ
    ''' <summary>
    ''' 初始化用户拾取到的点和构件
    ''' </summary>
    ''' <param name="id">序号</param>
    ''' <param name="pt">用户拾取到的点</param>
    ''' <param name="ele">用户拾取到的点所处的构件</param>
    Public Sub New(ByVal id As Integer, ByVal pt As XYZ, ByVal ele As Element)
        Me.ID = id
        Me.ElemPoint = pt
        Me.Elem = ele

    End Sub

    ''' <summary>
    ''' 初始化用户拾取到的点
    ''' </summary>
    ''' <param name="id">序号</param>
    ''' <param name="pt">用户拾取到的点</param>
    Public Sub New(ByVal id As Integer, ByVal pt As XYZ)
        ' Elem stays Nothing with this constructor, so callers must check it before use.
        Me.ID = id
        Me.ElemPoint = pt

    End Sub

    ''' <summary>
    ''' 序号
    ''' </summary>
    ''' <returns></returns>
    Public Property ID() As Integer

    ''' <summary>
    ''' 点
    ''' </summary>
    ''' <returns></returns>
    Public Property ElemPoint() As XYZ

    ''' <summary>
    ''' 构件
    ''' </summary>
    ''' <returns></returns>
    Public Property Elem() As Element

End Class
