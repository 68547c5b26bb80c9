' CreateGridsData, the base of the axis-grid builders (CreateOrthogonalGridsData, CreateRadialAndArcGridsData) that the
' 轴网 command (Axes) runs and the tree lacks: written from what the builders use of it. It holds the document and its
' creators, the insertion point (XOrigin, YOrigin) and the user's axis data (AxesOrder), the two grid types the builders
' draw with (CXGridType_s, a grid headed at one end, and CXGridType_d, at both; found by name or made from the first grid
' type of the model), and makes the lines, arcs and grids and names them.
Imports Autodesk.Revit.DB

Public Class CreateGridsData
    Protected m_revitDoc As Document
    Protected m_appCreator As Autodesk.Revit.Creation.Application
    Protected docCreator As Autodesk.Revit.Creation.Document
    ''' <summary>The names of the model's grids before this run (a new grid doesn't take a name of these).</summary>
    Protected m_labelsList As ArrayList
    Protected AxesOrder As AxesOrderClass
    Protected m_xOrigin As Double
    Protected m_yOrigin As Double
    Protected m_GridType_s As GridType
    Protected m_GridType_d As GridType
    ''' <summary>How far (in radians) an arc grid runs on past the first and last radial grid at each end.</summary>
    Protected m_ExtensionDegree As Double = Math.PI / 36

    Public Property XOrigin As Double
        Get
            Return m_xOrigin
        End Get
        Set(value As Double)
            m_xOrigin = value
        End Set
    End Property

    Public Property YOrigin As Double
        Get
            Return m_yOrigin
        End Get
        Set(value As Double)
            m_yOrigin = value
        End Set
    End Property

    ''' <summary>Finds the grid types CXGridType_s and CXGridType_d, making each from the model's first grid type
    ''' when it isn't there (Nothing when the model has no grid type: the grids then take the default).</summary>
    Protected Sub NewGridType(ByVal doc As Document)
        Dim types As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(GridType)).ToElements().ToList()
        m_GridType_s = FindOrMakeGridType(types, "CXGridType_s")
        m_GridType_d = FindOrMakeGridType(types, "CXGridType_d")
    End Sub

    Private Shared Function FindOrMakeGridType(ByVal types As List(Of Element), ByVal name As String) As GridType
        Dim found As Element = types.FirstOrDefault(Function(t) t.Name = name)
        If found IsNot Nothing Then Return CType(found, GridType)
        If types.Count = 0 Then Return Nothing
        Dim made As GridType = CType(CType(types(0), GridType).Duplicate(name), GridType)
        types.Add(made)
        Return made
    End Function

    Protected Function NewLine(ByVal startPoint As XYZ, ByVal endPoint As XYZ) As Line
        Return Line.CreateBound(startPoint, endPoint)
    End Function

    ''' <summary>The arc about the centre in the XY plane from the start to the end angle (radians); with the bubble at
    ''' the end point the arc runs the other way, so that the grid's head is at its end.</summary>
    Protected Function TransformArc(ByVal center As XYZ, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double, ByVal bubLoc As BubbleLocation) As Arc
        Dim arc As Arc = Arc.Create(center, radius, startAngle, endAngle, XYZ.BasisX, XYZ.BasisY)
        If bubLoc = BubbleLocation.EndPoint Then
            arc = Arc.Create(arc.GetEndPoint(1), arc.GetEndPoint(0), arc.Evaluate(0.5, True))
        End If
        Return arc
    End Function

    ''' <summary>A straight grid along the line, of the given type (the default when Nothing).</summary>
    Protected Function NewGrid(ByVal line As Line, Optional ByVal gridType As GridType = Nothing) As Grid
        Dim grid As Grid = docCreator.NewGrid(line)
        If grid IsNot Nothing AndAlso gridType IsNot Nothing Then grid.ChangeTypeId(gridType.Id)
        Return grid
    End Function

    ''' <summary>An arc grid along the arc.</summary>
    Protected Function NewGrid(ByVal arc As Arc, Optional ByVal gridType As GridType = Nothing) As Grid
        Dim grid As Grid = docCreator.NewGrid(arc)
        If grid IsNot Nothing AndAlso gridType IsNot Nothing Then grid.ChangeTypeId(gridType.Id)
        Return grid
    End Function

    ''' <summary>Names the grid, unless the name is empty or a grid of the model already has it (then the grid keeps
    ''' the name the host gave it).</summary>
    Protected Sub ReName(ByVal grid As Grid, ByVal name As String, ByVal labels As ArrayList)
        If grid Is Nothing OrElse String.IsNullOrEmpty(name) Then Return
        Dim taken As ArrayList = If(labels, m_labelsList)
        If taken IsNot Nothing AndAlso taken.Contains(name) Then Return
        If New FilteredElementCollector(m_revitDoc).OfClass(GetType(Grid)).ToElements().Any(Function(g) g.Id <> grid.Id AndAlso g.Name = name) Then Return
        grid.Name = name
    End Sub

    Protected Sub ShowMessage(ByVal message As String, ByVal caption As String)
        MessageBox.Show(message, caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub
End Class
