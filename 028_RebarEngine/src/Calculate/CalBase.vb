' RebarEngine.Calculate.CalParentBase, CalBase, CalBaseType, CalCurveBase, CalOther, CalBeam, CalSolid and the
' locations: the engine's calculation objects, absent from the tree, written from their callers (027 CalculateDocument,
' 009 TestDocument, 019, 026, 027 PropertyWpfForm, 031, 069, 028's CalFence) with only the members that they use. A
' CalBase is an element of the model as the engine calculates it; a CalBaseType is a type (family symbol).
Imports CXSolidClass
Imports DataStructureLib

Namespace Calculate

    ''' <summary>
    ''' 计算对象的公共部分: the element's id in the model, its name and its component class (类别, such as 框架柱).
    ''' </summary>
    Public MustInherit Class CalParentBase
        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property ClassName As String = ""
    End Class

    ''' <summary>
    ''' 计算基类: an element of the model that the engine calculates: its storey, its number in the project's
    ''' component table (Pubid), its type's id and name, the element the host wraps (CusElement), its property values
    ''' (ProperPro) and its calculation, node and anchorage settings (CalcSetPro, NodeSetPro, DJSetPro), and the
    ''' extended data the project keeps on it.
    ''' </summary>
    Public MustInherit Class CalBase
        Inherits CalParentBase

        Public Property Level As CalLevel
        Public Property Pubid As Integer
        Public Property TypeId As Integer
        Public Property FamilyTypeName As String = ""
        Public Property CusElement As ICustomElementBase
        Public Property ProperPro As PropertyItemDataArray
        Public Property CalcSetPro As PropertyItemDataArray
        Public Property NodeSetPro As PropertyItemDataArray
        Public Property DJSetPro As PropertyItemDataArray
        Public Property ExDataManager As New ExDataArrayManager

        ''' <summary>Whether the element is mirrored in the model (SetIsMirror).</summary>
        Public ReadOnly Property IsMirror As Boolean
        ''' <summary>Where the element stands: a point or a curve (SetLocation); Nothing for neither.</summary>
        Public ReadOnly Property CalLocation As CalLocation
        ''' <summary>The union of the element's solids (SetSolid).</summary>
        Public ReadOnly Property CalSolid As CalSolid
        ''' <summary>The element's solids, each as the model gives it (SetSolid).</summary>
        Public ReadOnly Property CalSolids As New List(Of CalSolid)

        Public Sub SetIsMirror(isMirror As Boolean)
            _IsMirror = isMirror
        End Sub

        Public Sub SetLocation(pLocation As CalLocation)
            _CalLocation = pLocation
        End Sub

        ''' <summary>Keeps the element's solids and their union.</summary>
        Public Sub SetSolid(solids As CxSolid(), unionSolid As CxSolid)
            _CalSolids = solids.Select(Function(s) New CalSolid(s)).ToList()
            _CalSolid = New CalSolid(unionSolid)
        End Sub

        ''' <summary>The value of the named property (ProperPro); "" when the element has no such property.</summary>
        Public Function GetProItemValueByName(name As String) As String
            If ProperPro Is Nothing Then Return ""
            Return ProperPro.GetValue(name)
        End Function
    End Class

    ''' <summary>计算实体: a solid of a calculation object.</summary>
    Public Class CalSolid
        Public ReadOnly Property Solid As CxSolid
        Public Sub New(pSolid As CxSolid)
            Solid = pSolid
        End Sub
    End Class

    ''' <summary>定位: where an element stands in the model.</summary>
    Public MustInherit Class CalLocation
    End Class

    ''' <summary>点定位: a point and the rotation about it (radians, as the model gives it).</summary>
    Public Class CalPointLocation
        Inherits CalLocation
        Public ReadOnly Property Point As CxXYZ
        Public ReadOnly Property Rotation As Double
        Public Sub New(pPoint As CxXYZ, rotation As Double)
            Point = pPoint
            Me.Rotation = rotation
        End Sub
    End Class

    ''' <summary>线定位: the element's location curve.</summary>
    Public Class CalCurveLocation
        Inherits CalLocation
        Public ReadOnly Property Curve As CxCurve
        Public Sub New(pCurve As CxCurve)
            Curve = pCurve
        End Sub
    End Class

    ''' <summary>计算类型: a type (family symbol) of the model, made by CalculateDocumentBase.CreateCalBaseType.</summary>
    Public Class CalBaseType
        Inherits CalBase

        ''' <summary>钢筋模型: the type's rebar model property.</summary>
        Public Property RebarModel As String = ""
    End Class

    ''' <summary>
    ''' 线性构件: an element laid along a curve (beams, walls, fences), with its width across the curve (Init).
    ''' </summary>
    Public MustInherit Class CalCurveBase
        Inherits CalBase

        Private mWidth As Double

        ''' <summary>The element's curve.</summary>
        Public MustOverride ReadOnly Property Curve As CxCurve

        Public Sub Init(width As Double)
            mWidth = width
        End Sub

        Public Function GetWidth() As Double
            Return mWidth
        End Function
    End Class

    ''' <summary>其他构件: an element of a component class that has no calculation object of its own.</summary>
    Public Class CalOther
        Inherits CalBase
    End Class

    ''' <summary>
    ''' 梁: a beam of one or more spans as CalculateDocumentBase.CreateCalBeam gives it; its spans and supports are the
    ''' engine's, which the tree lacks (019 RebarGriderClass.CreateCalBeam fills them).
    ''' </summary>
    Public Class CalBeam
    End Class

End Namespace
