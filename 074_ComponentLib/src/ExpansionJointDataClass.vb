' The records of 069 CADIntoLibIxreVik's expansion-joint (分隔缝) conversion, written from their callers
' (ExpansionJointChangeFrm, ExpansionJointPreviewFrm, ExpansionJointRecognition, SupplementRecogniFrm and
' ExpansionJointChange): the joint layers that the user picks, the slabs of the model with their edge heights, and the
' joints to draw along those edges.
Imports CadLib

Namespace Global.RebarChange
    ''' <summary>A picked joint layer of the drawing: its lines, its colour there, and the joint type and colour to draw
    ''' them with (the preview window's grid binds these properties).</summary>
    Public Class LayerDataClass
        Public Sub New(ByVal layerName As String, ByVal expansionJointName As String)
            Me.LayerName = layerName
            Me.ExpansionJointName = expansionJointName
        End Sub
        ''' <summary>The layer's name, prefixed with the id of the linked drawing ("1234-JOINT").</summary>
        Public Property LayerName As String
        ''' <summary>The colour of the layer's lines in the drawing.</summary>
        Public Property LayerColor As System.Drawing.Color
        ''' <summary>The name of the joint family type to draw the layer's joints with.</summary>
        Public Property ExpansionJointName As String
        ''' <summary>The colour to give the drawn joints; an empty colour keeps the type's own.</summary>
        Public Property ChangeColor As System.Drawing.Color
        ''' <summary>The lines and arcs of the layer.</summary>
        Public Property objs As New List(Of GraphicsBlock)
    End Class

    ''' <summary>One edge of a slab: its line and the height (mm) at each of its end points.</summary>
    Public Class SlabShapeDataClass
        Public obj As GraphicsBlock
        Public ptDataDic As New Dictionary(Of PointDouble, Double)
    End Class

    ''' <summary>A slab of the model: its outline, its element id and its edges.</summary>
    Public Class FloorSlabShapeDataClass
        Public Obj As GraphicsBlock
        Public id As Integer
        Public slabShapeDatas As New List(Of SlabShapeDataClass)
    End Class

    ''' <summary>A joint to draw: the family type's name, the colour to give it and the slab edges it runs along.</summary>
    Public Class ExpansionJointDataClass
        Public typeName As String
        Public color As System.Drawing.Color
        Public slabShapeDatas As New List(Of SlabShapeDataClass)
    End Class

    ''' <summary>A line of a joint layer that the recognition met (keyed by its id): the line itself.</summary>
    Public Class ExpansionJointGraphyDataClass
        Public Obj As GraphicsBlock
    End Class
End Namespace
