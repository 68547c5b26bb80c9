' Holds one pipe preview row: a list of graphics blocks plus their layer, layer colour, diameter,
' system type, pipe type and offset, with a count worked out from the list. The constructor seeds
' the list with one block, and further blocks can be appended to Objs. Diameter and Offset reject
' text that fails a numeric check and keep their earlier value. SortPipeCompare orders such rows
' by layer name only.
Imports CadLib
Imports RebarChange

Public Class PipePreviewDataClass
    ''' <summary>
    ''' This list is public and can be changed; Number is computed from its size on every read.
    ''' </summary>
    Public Objs As New List(Of GraphicsBlock)
    ''' <summary>
    ''' 桥架ID
    ''' </summary>
    Private _id As String
    Public Property Id As String
        Set(ByVal value As String)
            _id = value
        End Set
        Get
            Return _id
        End Get
    End Property
    ''' <summary>
    ''' 图层
    ''' </summary>
    Private _layerName As String
    Public Property LayerName As String
        Set(ByVal value As String)
            _layerName = value
        End Set
        Get
            Return _layerName
        End Get
    End Property
    ''' <summary>
    ''' 图层颜色
    ''' </summary>
    Private _layerColor As Drawing.Color
    Public Property LayerColor As Drawing.Color
        Set(ByVal value As Drawing.Color)
            _layerColor = value
        End Set
        Get
            Return _layerColor
        End Get
    End Property

    ''' <summary>
    ''' 直径
    ''' </summary>
    Private _diameter As String
    Public Property Diameter As String
        Set(ByVal value As String)
            ''特殊需求，如果输入的不是数字则显示原来的值
            If Not InputTextDecideClass.NumberMatch(value, 4, True, True) Then
                value = _diameter
            End If
            _diameter = value
        End Set
        Get
            Return _diameter
        End Get
    End Property

    ''' <summary>
    ''' 系统类型
    ''' </summary>
    Private _systemType As String
    Public Property SystemType As String
        Set(ByVal value As String)
            _systemType = value
        End Set
        Get
            Return _systemType
        End Get
    End Property
    ''' <summary>
    ''' 管道类型
    ''' </summary>
    Private _pipeType As String
    Public Property PipeType As String
        Set(ByVal value As String)
            _pipeType = value
        End Set
        Get
            Return _pipeType
        End Get
    End Property

    ''' <summary>
    ''' 底部标高
    ''' </summary>
    Private _offset As String
    Public Property Offset As String
        Set(ByVal value As String)
            ''特殊需求，如果输入的不是数字则显示原来的值
            If Not InputTextDecideClass.NumberMatch(value, 4, True, True) Then
                value = _offset
            End If
            _offset = value
        End Set
        Get
            Return _offset
        End Get
    End Property

    ''' <summary>
    ''' 数量
    ''' </summary>
    Private _number As String
    Public Property Number As String
        Set(ByVal value As String)
            _number = value
        End Set
        Get
            ' Any value set earlier is overwritten here, so a row holding three blocks reads back
            ' as "3".
            _number = CStr(Objs.Count)
            Return _number
        End Get
    End Property


    Public Sub New(ByVal obj As GraphicsBlock, ByVal LayerName As String, ByVal LayerColor As Drawing.Color, ByVal Diameter As String,
                   ByVal SystemType As String, ByVal PipeType As String, ByVal Offset As String)
        ' Assigning through the properties sends Diameter and Offset through the numeric check, so
        ' an invalid initial value leaves them Nothing.
        Me.LayerName = LayerName
        Me.LayerColor = LayerColor
        Me.Diameter = Diameter
        Me.SystemType = SystemType
        Me.PipeType = PipeType
        Me.Offset = Offset
        Me.Objs.Add(obj)
    End Sub
End Class

''' <summary>
''' Sorts preview rows by LayerName using ordinal, case-sensitive character codes, so "B" comes
''' before "a" and a Nothing name comes first. No other field affects the order.
''' </summary>
Public Class SortPipeCompare
    Implements IComparer(Of PipePreviewDataClass)
    Public Function Compare(ByVal x As PipePreviewDataClass, ByVal y As PipePreviewDataClass) As Integer Implements IComparer(Of PipePreviewDataClass).Compare
        Dim xData As PipePreviewDataClass = x
        Dim yData As PipePreviewDataClass = y
        Return String.CompareOrdinal(xData.LayerName, yData.LayerName)
    End Function
End Class
