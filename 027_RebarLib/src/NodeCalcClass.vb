Imports Autodesk.Revit.DB

''' <summary>
''' 节点信息计算类
''' </summary>
''' <remarks></remarks>
Public Class NodeCalcClass
    ''' <summary>
    ''' 节点建模点
    ''' </summary>
    ''' <remarks></remarks>
    Public arrXyz() As XYZ = Nothing
    ''' <summary>
    ''' 节点计算
    ''' </summary>
    ''' <remarks></remarks>
    Public jsj As String = ""
    ''' <summary>
    ''' 归属构件
    ''' </summary>
    ''' <remarks></remarks>
    Public gszj As String = ""

    ''' <summary>
    ''' 新建
    ''' </summary>
    ''' <param name="arrXyz"></param>
    ''' <param name="jsj"></param>
    ''' <param name="gszj"></param>
    ''' <remarks></remarks>
    Sub New(arrXyz() As XYZ, jsj As String, gszj As String)
        ' The caller's array is held by reference until AddArrXyz first resizes it, after which
        ' the two no longer share storage.
        Me.arrXyz = arrXyz
        Me.jsj = jsj
        Me.gszj = gszj
    End Sub

    ''' <summary>
    ''' 添加一个点
    ''' </summary>
    ''' <param name="xyz"></param>
    ''' <remarks></remarks>
    Sub AddArrXyz(xyz As XYZ)
        If arrXyz Is Nothing Then
            ReDim arrXyz(0)
        Else
            ' Using the old length as the new upper bound grows the array by one slot; for
            ' example, 3 points become 4, with index 3 left empty for the line below.
            ReDim Preserve arrXyz(arrXyz.Length)
        End If
        arrXyz(arrXyz.Length - 1) = xyz
    End Sub

    ''' <summary>
    ''' 逆转数组
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReverseArr()
        arrXyz = RebarFunc.GraphicOperation.ReverseArr(arrXyz)
    End Sub
End Class
