Imports System.Windows.Controls
Namespace Global.CptLib

''' <summary>
''' The integer IDs default to 0 and param stays Nothing until assigned, so readers must create the
''' dictionary before adding parameter items.
''' </summary>
Public Class FloorCountItemClass
    ''' <summary>
    ''' 计算条目的ID
    ''' </summary>
    Public id As Integer
    ''' <summary>
    ''' 构件类型
    ''' </summary>
    Public typeName As String
    ''' <summary>
    ''' 构件名称i
    ''' </summary>
    Public cptName As String
    ''' <summary>
    ''' 工程量清单的ID
    ''' </summary>
    Public countItemid As Integer
    ''' <summary>
    ''' 工程量清单名称
    ''' </summary>
    Public countItemname As String
    ''' <summary>
    ''' 计量规则的ID
    ''' </summary>
    Public calItemId As Integer
    ''' <summary>
    ''' 参数项
    ''' </summary>
    Public param As Dictionary(Of String, String)

    ''' <summary>
    ''' 用于判断该条目是否是从构件中复制而来的，不遍历不处理
    ''' </summary>
    Public qdOrDe As String
End Class
End Namespace
