' Reads a Revit wall type's compound structure into millimetre thickness values, each rounded to
' one decimal place. The constructor sets TotalThick before either structural thickness, because
' both structural setters check against _totalThick. The two structural values come from the "砖厚"
' parameter text, read as "list|static", unless isReset is true or the text is empty. Otherwise
' they fall back to the summed width of the layers whose function is Structure. The Photo fields
' keep the values as loaded.
Imports Autodesk.Revit.DB
Imports FuncIxreVik
Imports WelreMex
Imports RevitLibIxreVik.RevitDBOClass

Public Class WallTypeThick

    Public ReadOnly Property Id As ElementId
    Public Property Name As String

    Private _totalThick As Double
    ''' <summary>
    ''' 总厚
    ''' </summary>
    Public Property TotalThick As Double
        Get
            Return _totalThick
        End Get
        Set
            ' Math.Round defaults to round-half-to-even, so 240.04 becomes 240.0 and 0.25 becomes
            ' 0.2.
            Value = Math.Round(Value, 1)
            _totalThick = Value
        End Set
    End Property

    Private _structThickList As Double
    ''' <summary>
    ''' 结构层厚，用做列表显示
    ''' </summary>
    Public Property StructThickList As Double
        Get
            Return _structThickList
        End Get
        Set
            Value = Math.Round(Value, 1)
            ' The valid range is (0, TotalThick]. For example, with a total of 240, setting 250 or
            ' 0 throws.
            If (Value <= 0 OrElse Value > _totalThick) Then
                Throw New Exception("结构层厚度不能超过墙体总厚度且必须大于0")
            End If
            _structThickList = Value
        End Set
    End Property
    ''' <summary>
    ''' ReadOnly, so it can only be assigned in the constructor.
    ''' </summary>
    Public ReadOnly PhotoStructThickList As Double

    Private _structThickStatic As Double
    ''' <summary>
    ''' 结构层厚，用做存储到墙体类型上的静态厚度值，若用户未手动编辑结构层厚，则不随外墙调整而变化
    ''' </summary>
    Public Property StructThickStatic As Double
        Get
            Return _structThickStatic
        End Get
        Set
            Value = Math.Round(Value, 1)
            If (Value <= 0 OrElse Value > _totalThick) Then
                Throw New Exception("结构层厚度不能超过墙体总厚度且必须大于0")
            End If
            _structThickStatic = Value
        End Set
    End Property
    Public ReadOnly PhotoStructThickStatic As Double

    Public Sub New(wallType As WallType, Optional isReset As Boolean = False)

        Id = wallType.Id
        Name = wallType.Name

        Dim cs = wallType.GetCompoundStructure()
        Dim layers = cs.GetLayers()
        ' Layer widths are in feet, so they are summed first and then converted.
        TotalThick = PublicBLL.ConvertFeetToMm(layers.Sum(Function(l) l.Width))
        Dim zc = GetPropertyValue(wallType, "砖厚", PubModule.doc)
        Dim tmp = PublicBLL.ConvertFeetToMm(layers.Where(Function(l) l.Function = MaterialFunctionAssignment.Structure) _
                                            .Sum(Function(s) s.Width))

        If (Not isReset AndAlso Not String.IsNullOrEmpty(zc)) Then
            ' For "200|", StructThickList becomes 200 and the empty second part sends
            ' StructThickStatic to tmp.
            Dim ss = zc.Split("|"c)
            If (String.IsNullOrEmpty(ss(0))) Then
                StructThickList = tmp
            Else
                StructThickList = Double.Parse(ss(0))
            End If
            If (String.IsNullOrEmpty(ss(1))) Then
                StructThickStatic = tmp
            Else
                StructThickStatic = Double.Parse(ss(1))
            End If
        Else
            StructThickList = tmp
            StructThickStatic = tmp
        End If
        PhotoStructThickList = Me._structThickList
        PhotoStructThickStatic = Me._structThickStatic
    End Sub

End Class
