' Graphics2DLib: sections of beams and columns (or of their types) and their sizes.
Imports Autodesk.Revit.DB
Imports CadLib

''' <summary>
''' A beam's section at one end (GetGirderSymbolLeftRightObj): its outline across the beam, seen from outside
''' the end (millimetres from the end point, across the beam and up), its width and height, and the beam's end
''' face that it was taken from.
''' </summary>
Public Class GirderEndSection
    Public Width As Double
    Public Height As Double
    Public Graphy As GraphicsBlock
    Public pf As PlanarFace
End Class

Partial Public Class Graphics2D
    ''' <summary>
    ''' 梁截面图形: the section of a beam type (or of a placed beam): the end face of its body at the start of the
    ''' beam, drawn across the beam (the type's Y, or the placed beam's left) and up, in millimetres from the
    ''' type's origin (the placed beam's start point). Nothing when the body has no flat end.
    ''' </summary>
    Public Shared Function GetGirderSectionAreaGraphy(ByVal doc As Document, ByVal symbol As Element) As GraphicsBlock
        If symbol Is Nothing Then Return Nothing
        Dim axis As XYZ = XYZ.BasisX
        Dim origin As XYZ = XYZ.Zero
        If TypeOf symbol.Location Is LocationCurve AndAlso TypeOf CType(symbol.Location, LocationCurve).Curve Is Line Then
            Dim line As Curve = CType(symbol.Location, LocationCurve).Curve
            origin = line.GetEndPoint(0)
            axis = line.GetEndPoint(1).Subtract(origin).Normalize()
        End If
        Dim endFace As PlanarFace = Nothing
        Dim nearest As Double = Double.MaxValue
        For Each s As Solid In GetSolids(symbol, Nothing)
            For Each f As Face In s.Faces
                Dim pf As PlanarFace = TryCast(f, PlanarFace)
                If pf Is Nothing OrElse Math.Abs(pf.FaceNormal.DotProduct(axis)) < 1 - LEVEL_FACE Then Continue For
                Dim along As Double = pf.Origin.Subtract(origin).DotProduct(axis)
                If along < nearest Then
                    endFace = pf
                    nearest = along
                End If
            Next
        Next
        If endFace Is Nothing Then Return Nothing
        Return FaceToGraphy(endFace, New DrawPlane(origin, XYZ.BasisZ.CrossProduct(axis).Normalize(), XYZ.BasisZ))
    End Function

    ''' <summary>
    ''' 梁的宽高: a beam type's width and height (millimetres) and section area from its sizes "b" and "h" (those
    ''' of the element, else of its type); True when it has them. Otherwise they are measured on the section
    ''' (GetGirderSectionAreaGraphy) and the result is False; without a section nothing is changed.
    ''' </summary>
    Public Shared Function GetGirderWidthHeight(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal symbol As Element,
                                                ByRef width As Double, ByRef height As Double, ByRef area As Double) As Boolean
        If symbol Is Nothing Then Return False
        Dim b As Double = TypeSize(doc, symbol, "b")
        Dim h As Double = TypeSize(doc, symbol, "h")
        If b > 0 AndAlso h > 0 Then
            width = b * MILLIMETERS
            height = h * MILLIMETERS
            area = width * height
            Return True
        End If
        Dim section As GraphicsBlock = GetGirderSectionAreaGraphy(doc, symbol)
        If section Is Nothing Then Return False
        GetSpecialShapeHeightWidth(section, height, width)
        area = Math.Abs(section.CalcArea())
        Return False
    End Function

    ''' <summary>
    ''' 柱的截面尺寸: a column's (or column type's) width "b", length "h" (millimetres) and section area; without
    ''' those sizes, measured on its bottom outline (GetPoleBottomAreaGraphy): width across X, length across Y.
    ''' Nothing is changed when it has neither.
    ''' </summary>
    Public Shared Sub GetPoleWidthHeight(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element,
                                         ByRef length As Double, ByRef width As Double, ByRef area As Double)
        If elem Is Nothing Then Return
        Dim b As Double = TypeSize(doc, elem, "b")
        Dim h As Double = TypeSize(doc, elem, "h")
        If b > 0 AndAlso h > 0 Then
            width = b * MILLIMETERS
            length = h * MILLIMETERS
            area = width * length
            Return
        End If
        Dim bottom As GraphicsBlock = GetPoleBottomAreaGraphy(doc, app, elem)
        If bottom Is Nothing Then Return
        GetSpecialShapeHeightWidth(bottom, length, width)
        area = Math.Abs(bottom.CalcArea())
    End Sub

    ''' <summary>
    ''' 异形截面的高和宽: the section's extent up (height) and across (width), in its own units. Nothing is changed
    ''' for no section.
    ''' </summary>
    Public Shared Sub GetSpecialShapeHeightWidth(ByVal graphy As GraphicsBlock, ByRef height As Double, ByRef width As Double)
        Dim minX, minY, maxX, maxY As Double
        If Not GetExtent(graphy, minX, minY, maxX, maxY) Then Return
        width = maxX - minX
        height = maxY - minY
    End Sub

    ''' <summary>
    ''' 判断是否圆形截面: a circle, a whole arc, or arcs of one circle that go all the way round. False for
    ''' anything else or Nothing.
    ''' </summary>
    Public Shared Function JudgeCircular(ByVal graphy As GraphicsBlock) As Boolean
        If graphy Is Nothing Then Return False
        If TypeOf graphy Is EllipseBlock Then
            Return Math.Abs((graphy.DblMbr.XMax - graphy.DblMbr.XMin) - (graphy.DblMbr.YMax - graphy.DblMbr.YMin)) < 1
        End If
        Dim arcs As New List(Of ArcBlock)
        If TypeOf graphy Is ArcBlock Then
            arcs.Add(CType(graphy, ArcBlock))
        ElseIf TypeOf graphy Is UnionBlock Then
            For Each member As GraphicsBlock In CType(graphy, UnionBlock).data
                If Not TypeOf member Is ArcBlock Then Return False
                arcs.Add(CType(member, ArcBlock))
            Next
        End If
        If arcs.Count = 0 Then Return False
        Dim first As MBRDoubleVar = arcs(0).DblMbr
        Dim turn As Double = 0
        For Each arc As ArcBlock In arcs
            ' the box of an arc is its whole circle's: one circle, one box
            If Math.Abs(arc.DblMbr.XMin - first.XMin) > 1 OrElse Math.Abs(arc.DblMbr.XMax - first.XMax) > 1 OrElse
               Math.Abs(arc.DblMbr.YMin - first.YMin) > 1 OrElse Math.Abs(arc.DblMbr.YMax - first.YMax) > 1 Then Return False
            turn += arc.GetAngleVal()
        Next
        Return turn >= 359.9
    End Function

    ''' <summary>
    ''' 梁左右端截面: the beam's sections at its two ends, left and right: at each end point the beam's flat end
    ''' face across the given direction (along the beam, into it) that lies nearest the point, drawn as seen from
    ''' outside that end with the point as origin. Nothing when an end has no such face. The given end heights
    ''' and the mid-line flag are the caller's; the sections are measured on the body.
    ''' </summary>
    Public Shared Function GetGirderSymbolLeftRightObj(ByVal doc As Document, ByVal LeftRightNormal_MidLine As Boolean,
                                                       ByVal HeightMoveLeft As Double, ByVal HeightMoveRight As Double,
                                                       ByVal xyz_Left As XYZ, ByVal xyz_Right As XYZ,
                                                       ByVal xDirLeft As XYZ, ByVal xDirRight As XYZ, ByVal elem As Element) As List(Of GirderEndSection)
        If elem Is Nothing OrElse xyz_Left Is Nothing OrElse xyz_Right Is Nothing OrElse xDirLeft Is Nothing OrElse xDirRight Is Nothing Then Return Nothing
        Dim solids As List(Of Solid) = GetSolids(elem, Nothing)
        Dim result As New List(Of GirderEndSection)
        For Each side In {New With {.Pt = xyz_Left, .Dir = xDirLeft}, New With {.Pt = xyz_Right, .Dir = xDirRight}}
            Dim dir As XYZ = side.Dir.Normalize()
            Dim endFace As PlanarFace = Nothing
            Dim nearest As Double = Double.MaxValue
            For Each s As Solid In solids
                For Each f As Face In s.Faces
                    Dim pf As PlanarFace = TryCast(f, PlanarFace)
                    If pf Is Nothing OrElse Math.Abs(pf.FaceNormal.DotProduct(dir)) < 1 - LEVEL_FACE Then Continue For
                    Dim gap As Double = Math.Abs(side.Pt.Subtract(pf.Origin).DotProduct(dir))
                    If gap < nearest Then
                        endFace = pf
                        nearest = gap
                    End If
                Next
            Next
            If endFace Is Nothing Then Return Nothing
            ' seen from outside the end (looking along dir): across is to the right, up is Z
            Dim across As XYZ = dir.CrossProduct(XYZ.BasisZ).Normalize()
            Dim section As New GirderEndSection With {.pf = endFace}
            section.Graphy = FaceToGraphy(endFace, New DrawPlane(side.Pt, across, XYZ.BasisZ))
            If section.Graphy Is Nothing Then Return Nothing
            GetSpecialShapeHeightWidth(section.Graphy, section.Height, section.Width)
            result.Add(section)
        Next
        Return result
    End Function

    ''' <summary>A size (feet) of the element, else of its type; 0 when neither has it.</summary>
    Private Shared Function TypeSize(ByVal doc As Document, ByVal elem As Element, ByVal name As String) As Double
        Dim p As Parameter = elem.LookupParameter(name)
        If p Is Nothing AndAlso doc IsNot Nothing AndAlso Not TypeOf elem Is ElementType Then
            Dim type As Element = doc.GetElement(elem.GetTypeId())
            If type IsNot Nothing Then p = type.LookupParameter(name)
        End If
        If p Is Nothing OrElse p.StorageType <> StorageType.Double Then Return 0
        Return p.AsDouble()
    End Function
End Class
