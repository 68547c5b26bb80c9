' Holds one preview row for a spray layer: its layer name and color, nozzle direction, pipe and
' nozzle settings, and a growing list of AZFMDataClass objects that share those settings. The
' constructor stores the direction first and then assigns each offset through its property setter,
' so each offset is checked against the ones already set. When a check fails, the old value is
' kept, sometimes after a MessageBox explains why. Number and NozzleNumber are recomputed from
' Objs on every read, and NozzleNumber also reads shared state on SprayPreviewFrm.
' SortSprayCompare orders these rows by layer name.
Imports System.Windows.Forms
Imports RebarChange

Public Class SprayPreviewDataClass
    ''' <summary>
    ''' Starts empty, and the constructor adds the first object, so a constructed row always has a
    ''' count of at least one, which Number and NozzleNumber read.
    ''' </summary>
    Public Objs As List(Of AZFMDataClass) = New List(Of AZFMDataClass)()

    ''' <summary>
    ''' Values go through the property setters, so the order of assignment matters.
    ''' NozzleChangeDirection must come before the offsets because their setters branch on it.
    ''' Offset is set while UpOffset and DownOffset are still empty, which ComparperHeight treats as
    ''' passing. A rejected value leaves that field at its default, and no error reaches the caller.
    ''' </summary>
    Public Sub New(id As Integer, obj As AZFMDataClass, LayerName As String, LayerColor As Color, NozzleChangeDirection As String, Diameter As String, SparySystem As String, SystemType As String, PipeType As String, Offset As String, UpType As String, UpOffset As String, DownType As String, DownOffset As String)
        Me.Id = id
        Me.LayerName = LayerName
        Me.LayerColor = LayerColor
        Me.NozzleChangeDirection = NozzleChangeDirection
        Me.Diameter = Diameter
        Me.SparySystem = SparySystem
        Me.SystemType = SystemType
        Me.PipeType = PipeType
        Me.Offset = Offset
        Me.UpType = UpType
        Me.UpOffset = UpOffset
        Me.DownType = DownType
        Me.DownOffset = DownOffset
        Objs.Add(obj)
    End Sub

    Private _id As Integer
    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property

    Private _layerName As String
    Public Property LayerName() As String
        Get
            Return _layerName
        End Get
        Set(value As String)
            _layerName = value

        End Set

    End Property

    Private _layerColor As Color
    Public Property LayerColor() As Color
        Get
            Return _layerColor
        End Get
        Set(value As Color)
            _layerColor = value
        End Set
    End Property

    Private _diameter As String
    Public Property Diameter() As String
        Get
            Return _diameter
        End Get
        Set(value As String)
            ' Rejected input is replaced with the current value, so the assignment below leaves
            ' _diameter unchanged.
            If Not InputTextDecideClass.NumberMatch(value, 4, True, True) Then
                value = _diameter
            End If
            _diameter = value
        End Set
    End Property

    Private _sparySystem As String
    Public Property SparySystem() As String
        Get
            Return _sparySystem
        End Get
        Set(value As String)
            _sparySystem = value
        End Set
    End Property

    Private _systemType As String
    Public Property SystemType() As String
        Get
            Return _systemType
        End Get
        Set(value As String)
            _systemType = value
        End Set
    End Property

    Private _pipeType As String
    Public Property PipeType() As String
        Get
            Return _pipeType
        End Get
        Set(value As String)
            _pipeType = value
        End Set
    End Property

    Private _number As String
    Public Property Number() As String
        Get
            ' The object count overwrites anything the setter stored, so the setter has no lasting
            ' effect on what Get returns.
            _number = CStr(Objs.Count)
            Return _number
        End Get
        Set(value As String)
            _number = value
        End Set
    End Property

    Private _offset As String
    Public Property Offset() As String
        Get
            Return _offset
        End Get
        Set(value As String)
            ' Offset must lie between the nozzle offsets. It must be below UpOffset for "上喷",
            ' above DownOffset for "下喷", and both for "上下喷". Any failed check returns before the
            ' store, which keeps the previous value.
            If Not InputTextDecideClass.NumberMatch(value, 4, True, True) Then
                Return
            End If
            If NozzleChangeDirection = "上下喷" Then
                If Not ComparperHeight(UpOffset, value) Then
                    MessageBox.Show("管道偏移值要小于上喷头偏移值")
                    Return
                End If
                If Not ComparperHeight(value, DownOffset) Then
                    MessageBox.Show("管道偏移值要大于下喷头偏移值")
                    Return
                End If
            End If
            If NozzleChangeDirection = "上喷" Then
                If Not ComparperHeight(UpOffset, value) Then
                    MessageBox.Show("管道偏移值要小于上喷头偏移值")
                    Return
                End If
            End If
            If NozzleChangeDirection = "下喷" Then
                If Not ComparperHeight(value, DownOffset) Then
                    MessageBox.Show("管道偏移值要大于下喷头偏移值")
                    Return
                End If
            End If

            _offset = value
        End Set
    End Property

    Private _upType As String
    Public Property UpType() As String
        Get
            Return _upType
        End Get
        Set(value As String)
            _upType = value
        End Set
    End Property

    Private _upOffset As String = ""
    Public Property UpOffset() As String
        Get
            Return _upOffset
        End Get
        Set(value As String)
            ' For "下喷" the upper offset is ignored and stays as it was, which is empty by default.
            If NozzleChangeDirection = "下喷" Then
                Return
            End If
            If Not InputTextDecideClass.NumberMatch(value, 4, True, True) Then
                Return

            End If

            ' Both checks must pass, so the upper offset must be strictly greater than both the
            ' lower nozzle offset and the pipe offset; an empty partner value passes.
            If NozzleChangeDirection = "上下喷" Then
                If Not ComparperHeight(value, DownOffset) Then
                    MessageBox.Show("上喷头偏移值要大于下喷头偏移值")
                    Return
                End If
                If Not ComparperHeight(value, Offset) Then
                    MessageBox.Show("上喷头偏移值要大于管道偏移值")
                    Return
                End If

            End If

            If NozzleChangeDirection = "上喷" Then
                If Not ComparperHeight(value, Offset) Then
                    MessageBox.Show("上喷头偏移值要大于管道偏移值")
                    Return
                End If
            End If



            _upOffset = value
        End Set
    End Property

    Private _downType As String
    Public Property DownType() As String
        Get
            Return _downType
        End Get
        Set(value As String)
            _downType = value
        End Set
    End Property

    Private _downOffset As String = ""
    Public Property DownOffset() As String
        Get
            Return _downOffset
        End Get
        Set(value As String)
            ' For "上喷" the lower offset is ignored and keeps its current value.
            If NozzleChangeDirection = "上喷" Then
                Return
            End If
            If Not InputTextDecideClass.NumberMatch(value, 4, True, True) Then
                Return

            End If
            ' Mirrors the UpOffset rules, with the lower offset required to be strictly below both
            ' UpOffset and Offset.
            If NozzleChangeDirection = "上下喷" Then
                If Not ComparperHeight(UpOffset, value) Then
                    MessageBox.Show("下喷头偏移值要小于上喷头偏移值")
                    Return
                End If
                If Not ComparperHeight(Offset, value) Then
                    MessageBox.Show("下喷头偏移值要小于管道偏移值")
                    Return
                End If
            End If
            If NozzleChangeDirection = "下喷" Then
                If Not ComparperHeight(Offset, value) Then
                    MessageBox.Show("下喷头偏移值要小于管道偏移值")
                    Return
                End If
            End If

            _downOffset = value
        End Set

    End Property

    ''' <summary>
    ''' Returns True when the first value is strictly greater than the second, or when either value
    ''' is empty, so an unset side never blocks a change. For example, ("3000", "2800") gives True
    ''' and ("2800", "2800") gives False.
    ''' </summary>
    Private Function ComparperHeight(upOffset As String, downOffset As String) As Boolean
        If String.IsNullOrEmpty(upOffset) OrElse String.IsNullOrEmpty(downOffset) Then
            Return True
        ElseIf CDbl(upOffset) <= CDbl(downOffset) Then
            Return False
        Else
            Return True
        End If
    End Function
    Private _nozzleNumber As String
    Public Property NozzleNumber() As String
        Get
            ' Uses the form's shared direction and isOne flag rather than this row's own
            ' NozzleChangeDirection. With three objects, "上下喷" and isOne False, this gives (3 + 1)
            ' * 2 = 8; in every other case it gives 3 + 1 = 4. The setter's value is overwritten
            ' on the next read.
            If SprayPreviewFrm.sprayDirection = "上下喷" AndAlso SprayPreviewFrm.isOne = False Then
                _nozzleNumber = CStr((Objs.Count + 1) * 2)
            Else
                _nozzleNumber = CStr(Objs.Count + 1)
            End If
            Return _nozzleNumber
        End Get
        Set(value As String)
            _nozzleNumber = value
        End Set
    End Property

    Private _nozzleChangeDirection As String
    Public Property NozzleChangeDirection() As String
        Get
            Return _nozzleChangeDirection
        End Get
        Set(value As String)
            _nozzleChangeDirection = value
        End Set
    End Property

End Class
''' <summary>
''' Orders rows by LayerName for use with List.Sort. Equal names compare as 0, so rows on the same
''' layer keep no guaranteed relative order.
''' </summary>
Public Class SortSprayCompare
    Implements IComparer(Of SprayPreviewDataClass)
    Public Function Compare(ByVal x As SprayPreviewDataClass, ByVal y As SprayPreviewDataClass) As Integer Implements System.Collections.Generic.IComparer(Of SprayPreviewDataClass).Compare
        Dim xx As SprayPreviewDataClass = x
        Dim yy As SprayPreviewDataClass = y
        If xx.LayerName = yy.LayerName Then
            Return 0
        Else
            ' Uses Visual Basic string comparison, which follows the project's Option Compare
            ' setting and treats Nothing like an empty string.
            Return If(xx.LayerName < yy.LayerName, -1, 1)
        End If
    End Function
End Class
