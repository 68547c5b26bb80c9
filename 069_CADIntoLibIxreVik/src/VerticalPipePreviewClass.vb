' Holds one row of vertical-pipe preview data: the graphics blocks grouped under it, plus layer,
' diameter, system, pipe type, and top and bottom level names with offsets. The Diameter and
' offset setters first check the text with NumberMatch. The level and offset setters then call
' ComparperHeight, which looks level names up in VerticalPipePreviewFrm.elevationDic. When that
' check fails, the setter shows a message box and keeps the old value. SortVerPipeCompare orders
' such rows by layer name.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Linq

Imports CadLib


Public Class VerticalPipePreviewDataClass
''' <summary>
''' Blocks belonging to this row; the constructor adds the first one, and Number reports how many
''' there are.
''' </summary>
Public Objs As New List(Of CadLib.GraphicsBlock) '包含图元信息

    Public Property Id As Integer '编号 

    Public Property LayerName As String '图层名称
    Public Property LayerColor As Drawing.Color '图层颜色
    Private _serialNumber As String '序号
    Private _diameter As String
    Public Property Diameter As String '管径
        Set(ByVal value As String)
            ' If NumberMatch rejects the text, the previous _diameter is stored again, so invalid
            ' input leaves the diameter unchanged; during construction that previous value is
            ' Nothing.
            If RebarChange.InputTextDecideClass.NumberMatch(value, 4, True,True) = False Then
                value = _diameter
            End If
            _diameter = value
        End Set
        Get
            Return _diameter
        End Get
    End Property
    Public Property SystemType As String '系统类型
    Public Property PipeType As String '管道类型
    Private _upOffset As String = "" '上管位置
    Public Property UpOffset As String
        Set(ByVal value As String)
            ' Text that fails the number check is dropped silently, with no message, and the old
            ' offset stays.
            If RebarChange.InputTextDecideClass.NumberMatch(value, 4, True,True) = False Then
                Exit Property
            End If
            ' The new offset is tested against the current level names and the other offset before
            ' it is stored.
            If ComparperHeight(UpLevel, value, DownLevel, DownOffset) = False Then
                MessageBox.Show("管顶标高要大于管底标高")
            Else
                _upOffset = value
            End If

        End Set
        Get
            Return _upOffset
        End Get
    End Property

    Private _downOffset As String = "" '下管位置
    Public Property DownOffset As String
        Set(ByVal value As String)
            If RebarChange.InputTextDecideClass.NumberMatch(value, 4, True,True) = False Then
                Exit Property
            End If
            If ComparperHeight(UpLevel, UpOffset, DownLevel, value) = False Then
                MessageBox.Show("管底标高要小于管顶标高")
            Else
                _downOffset = value

            End If

        End Set
        Get
            Return _downOffset
        End Get
    End Property
    Private _upLevel As String = "" '上管标高
        ''' <summary>
        ''' Returns True (accept) whenever either level name is absent from elevationDic, so no
        ''' height check happens until both levels resolve. Elevations below 1000 are scaled by 1000
        ''' before the offset text, converted to a number, is added. For example, up level 3.5 with
        ''' offset "200" gives 3700, and down level 3.0 with no offset gives 3000, so 3700 &gt; 3000
        ''' returns True. Equal heights return False.
        ''' </summary>
        Private Function ComparperHeight (upLevel As String, upOffset As String, downLevel As String, downOffset AS string) As Boolean
            If Not VerticalPipePreviewFrm.elevationDic.ContainsKey(upLevel) OrElse Not VerticalPipePreviewFrm.elevationDic.ContainsKey(downLevel) Then
                Return True
            End If
            Dim upHeight As double = VerticalPipePreviewFrm.elevationDic(upLevel)
            If upHeight < 1000 Then
                upHeight *= 1000
            End If
            If upOffset <> "" Then upHeight += upOffset
            Dim downHeight As double = VerticalPipePreviewFrm.elevationDic(downLevel)
            If downHeight < 1000 Then
                downHeight *= 1000
            End If
            If downOffset <> "" Then downHeight += downOffset
            If upHeight <= downHeight Then
                Return False
            End If
            Return True
        End Function
    Public Property UpLevel As String
        Set(ByVal value As String)
            If ComparperHeight(value, UpOffset, DownLevel, DownOffset) = False Then
                MessageBox.Show("管顶标高要大于管底标高")
            Else
                _upLevel = value
            End If

        End Set
        Get
            Return _upLevel
        End Get
    End Property

    Private _downLevel As String = "" '下管标高
    Public Property DownLevel As String
        Set(ByVal value As String)
            If ComparperHeight(UpLevel, UpOffset, value, DownOffset) = False Then
                MessageBox.Show("管底标高要小于管顶标高")
            Else
                _downLevel = value

            End If

        End Set
        Get
            Return _downLevel
        End Get
    End Property
    Private _number As String '根数  
    Public Property Number As String
        Set(value As String)
            _number = value
        End Set
        Get
            ' The getter overwrites _number with Objs.Count, so a value passed to the setter is
            ' never returned.
            _number = Objs.Count
            Return _number
        End Get
    End Property
    Public Property SerialNumber As String
        Set(value As String)
            _serialNumber = value
        End Set
        Get
            Return _serialNumber
        End Get
    End Property

    ''' <summary>
    ''' Offsets are assigned before the levels, so each check runs against whatever level fields
    ''' exist at that moment. DownLevel is set last, so the check that sees both incoming level
    ''' names happens there.
    ''' </summary>
    Public Sub New(obj As CadLib.GraphicsBlock, LayerName As String, LayerColor As Drawing.Color, SerialNumber As String, Diameter As String, SystemType As String, PipeType As String, UpOffset As String, DownOffset As String, UpLevel As String, DownLevel As String)
        Me.LayerName = LayerName
        Me.LayerColor = LayerColor
        Me.SerialNumber = SerialNumber
        Me.Diameter = Diameter
        Me.SystemType = SystemType
        Me.PipeType = PipeType
        Me.UpOffset = UpOffset
        Me.DownOffset = DownOffset
        Me.UpLevel = UpLevel
        Me.DownLevel = DownLevel
        Me.Objs.Add(obj)
    End Sub

End Class

Public Class SortVerPipeCompare
    Implements IComparer(Of VerticalPipePreviewDataClass)

    ''' <summary>
    ''' Returns 0 when layer names match and otherwise orders by layer name.
    ''' </summary>
    Public Function Compare(x As VerticalPipePreviewDataClass, y As VerticalPipePreviewDataClass) As Integer Implements IComparer(Of VerticalPipePreviewDataClass).Compare
        Dim t1 As VerticalPipePreviewDataClass = CType(x, VerticalPipePreviewDataClass)
        Dim t2 As VerticalPipePreviewDataClass = CType(y, VerticalPipePreviewDataClass)
        If t1.LayerName = t2.LayerName Then
            Return 0
        Else
            ' String.Compare gives a culture-sensitive ordering, and a Nothing layer name sorts
            ' before any string.
            Return String.Compare(t1.LayerName, t2.LayerName)
        End If
    End Function
End Class
