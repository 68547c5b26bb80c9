' Reads the geometry of a Revit element and collects its planar faces, edges or free lines, then
' picks from such lists the face or edge lying furthest along a world axis or along an axis of a
' given transform. The three GetAll...List methods build geometry options and scan the element's
' top-level solids or lines through the matching ...Group helper. They fall back to the
' transformed geometry of its instances only when the top level yields nothing. The selection
' methods take those lists, filter by orientation with about a one-degree tolerance, and keep the
' extreme candidate, returning Nothing when none qualifies. GetMinMaxByEdgeAndTranf chains
' GetAllEdgeList with a transform to get an element's 2D extent in a local frame; all methods are
' Shared and keep no state.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraEditors
Imports DevExpress.XtraVerticalGrid.Events
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraGrid.Columns
Imports System.IO
Imports DevExpress.XtraGrid.Views.Grid
Imports PubClass
Imports ComponentFunctionLib
Imports PlaneDrawLib.CreateRebarFloorFuc_STR
Imports PlaneDrawLib.CreateStairsFrm.Floor.LandingInfo
Imports PlaneDrawLib.XMLHelper
Imports DevExpress.XtraEditors.Repository
Imports System.Linq
Imports DevExpress.Data

Partial Public Class CreateStairsFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns every referenced planar face of the element's solids in model coordinates; an
    ''' element without geometry gives an empty list, not Nothing.
    ''' </summary>
    Public Shared Function GetAllFaceList(doc As Autodesk.Revit.DB.Document, landing As Element) As List(Of PlanarFace)
        Dim options As Options = doc.Application.Create.NewGeometryOptions()
        ' References are needed because GetAllPlanarFaceGroup skips any face whose Reference is
        ' Nothing, so without this flag no face would be collected.
        options.ComputeReferences = True
        ' Hidden geometry is included, so solids that are not visible in the view also contribute
        ' faces.
        options.IncludeNonVisibleObjects = True
        Dim DFaces As New List(Of PlanarFace)
        Dim DFaces2 As New List(Of PlanarFace)
        Dim geometry As GeometryElement = landing.get_Geometry(options)
        If geometry IsNot Nothing AndAlso geometry.Count > 0 Then
            Dim bIsEmpty As Boolean = False
            Dim bIsGeo As Boolean = False
            ' The flag is True once any referenced planar face was found at the top level;
            ' instances are then not searched, so an element holding both solids and instances
            ' yields only the solids.
            bIsGeo = GetAllPlanarFaceGroup(geometry, DFaces)
            If Not bIsGeo Then
                For Each geoObj As GeometryObject In geometry
                    If TypeOf (geoObj) Is GeometryInstance Then
                        Dim geoIns As GeometryInstance = geoObj
                        ' Symbol geometry is in the symbol's own coordinates; GetTransformed
                        ' applies the instance transform so these faces share model coordinates
                        ' with top-level ones.
                        Dim geoElem As GeometryElement = geoIns.Symbol.get_Geometry(options)
                        If geoElem IsNot Nothing Then
                            geoElem = geoElem.GetTransformed(geoIns.Transform)
                            GetAllPlanarFaceGroup(geoElem, DFaces)
                        End If
                    End If
                Next
            End If
        End If
        Return DFaces
    End Function

    ''' <summary>
    ''' Same two-stage search as GetAllFaceList, collecting referenced solid edges instead of faces.
    ''' </summary>
    Public Shared Function GetAllEdgeList(doc As Autodesk.Revit.DB.Document, landing As Element) As List(Of Edge)
        Dim options As Options = doc.Application.Create.NewGeometryOptions()
        options.ComputeReferences = True
        options.IncludeNonVisibleObjects = True
        Dim pEdgeList As New List(Of Edge)
        Dim geometry As GeometryElement = landing.get_Geometry(options)
        If geometry IsNot Nothing AndAlso geometry.Count > 0 Then
            Dim bIsEmpty As Boolean = False
            Dim bIsGeo As Boolean = False
            bIsGeo = GetAllEdgeGroup(geometry, pEdgeList)
            If Not bIsGeo Then
                For Each geoObj As GeometryObject In geometry
                    If TypeOf (geoObj) Is GeometryInstance Then
                        Dim geoIns As GeometryInstance = geoObj
                        Dim geoElem As GeometryElement = geoIns.Symbol.get_Geometry(options)
                        If geoElem IsNot Nothing Then
                            geoElem = geoElem.GetTransformed(geoIns.Transform)
                            GetAllEdgeGroup(geoElem, pEdgeList)
                        End If
                    End If
                Next
            End If
        End If
        Return pEdgeList
    End Function

    ''' <summary>
    ''' Same two-stage search, but GetLineGroup takes only Line objects lying directly in the
    ''' geometry element, not the edges of solids.
    ''' </summary>
    Public Shared Function GetAllLineList(doc As Autodesk.Revit.DB.Document, landing As Element) As List(Of Line)
        Dim options As Options = doc.Application.Create.NewGeometryOptions()
        options.ComputeReferences = True
        options.IncludeNonVisibleObjects = True
        Dim pLineList As New List(Of Line)
        Dim geometry As GeometryElement = landing.get_Geometry(options)
        If geometry IsNot Nothing AndAlso geometry.Count > 0 Then
            Dim bIsEmpty As Boolean = False
            Dim bIsGeo As Boolean = False
            bIsGeo = GetLineGroup(geometry, pLineList)
            If Not bIsGeo Then
                For Each geoObj As GeometryObject In geometry
                    If TypeOf (geoObj) Is GeometryInstance Then
                        Dim geoIns As GeometryInstance = geoObj
                        Dim geoElem As GeometryElement = geoIns.Symbol.get_Geometry(options)
                        If geoElem IsNot Nothing Then
                            geoElem = geoElem.GetTransformed(geoIns.Transform)
                            GetLineGroup(geoElem, pLineList)
                        End If
                    End If
                Next
            End If
        End If
        Return pLineList
    End Function

    ''' <summary>
    ''' Appends each Line found among the direct geometry objects to the ByRef list and reports
    ''' whether at least one was added; solids and nested instances are not entered.
    ''' </summary>
    Public Shared Function GetLineGroup(ByVal Geometry As GeometryElement, ByRef DFaces As List(Of Line)) As Boolean
        Dim bIsGeoInfo As Boolean = False
        For Each geoObj As Autodesk.Revit.DB.GeometryObject In Geometry
            If TypeOf geoObj Is Line Then
                Dim pline As Line = geoObj
                If pline Is Nothing Then
                    Continue For
                Else
                    bIsGeoInfo = True
                    DFaces.Add(pline)
                End If
            End If
        Next
        Return bIsGeoInfo
    End Function

    ''' <summary>
    ''' Gives the 2D extent of an element's edges in the local frame of the transform: each edge
    ''' endpoint is mapped through the inverse transform, and the smallest and largest local X and Y
    ''' become minPt and maxPt with Z fixed at 0. If the element has no referenced edges, minPt and
    ''' maxPt keep whatever the caller passed in.
    ''' </summary>
    Public Shared Sub GetMinMaxByEdgeAndTranf(doc As Document, transfrom As Transform, EleId As ElementId, ByRef minPt As XYZ, ByRef maxPt As XYZ)
        Dim listX As New List(Of Double)
        Dim listY As New List(Of Double)
        Dim ele As Element = doc.GetElement(EleId)
        Dim allEdgeList As List(Of Edge) = GetAllEdgeList(doc, ele)
        If allEdgeList IsNot Nothing AndAlso allEdgeList.Count > 0 Then
            For Each edge1 As Edge In allEdgeList
                Dim pt1 As XYZ = edge1.AsCurve().GetEndPoint(0)
                Dim pt2 As XYZ = edge1.AsCurve().GetEndPoint(1)
                ' Inverse turns model coordinates into the transform's local coordinates; for a
                ' transform rotated 90° about Z, model point (0,5,0) becomes local (5,0,0) and
                ' counts toward X.
                Dim npt1 As XYZ = transfrom.Inverse.OfPoint(pt1)
                Dim npt2 As XYZ = transfrom.Inverse.OfPoint(pt2)
                ' The Contains checks only skip exact repeats and do not change the resulting Min
                ' or Max.
                If Not listX.Contains(npt1.X) Then
                    listX.Add(npt1.X)
                End If
                If Not listX.Contains(npt2.X) Then
                    listX.Add(npt2.X)
                End If
                If Not listY.Contains(npt1.Y) Then
                    listY.Add(npt1.Y)
                End If
                If Not listY.Contains(npt2.Y) Then
                    listY.Add(npt2.Y)
                End If
            Next
            ' Only endpoints are measured, so a curved edge that bulges past its ends does not
            ' widen the extent.
            minPt = New XYZ(listX.Min(), listY.Min(), 0)
            maxPt = New XYZ(listX.Max(), listY.Max(), 0)
        End If
    End Sub

    ''' <summary>
    ''' Adds each referenced planar face whose normal lies within 45° of Basis in either direction,
    ''' and returns True if any referenced planar face was seen, even when none passed the angle
    ''' test.
    ''' </summary>
    Public Shared Function GetPlanarFaceGroup(ByVal Geometry As GeometryElement, ByVal DFaces As List(Of PlanarFace), ByVal Basis As XYZ) As Boolean
        Dim bIsGeoInfo As Boolean = False
        For Each geoObj As Autodesk.Revit.DB.GeometryObject In Geometry
            If TypeOf geoObj Is Solid Then
                Dim psolid As Solid = geoObj
                Dim pfaceiter As Autodesk.Revit.DB.FaceArrayIterator = psolid.Faces.ForwardIterator
                Do While pfaceiter.MoveNext
                    Dim Pface As PlanarFace = TryCast(pfaceiter.Current, PlanarFace)
                    If Pface Is Nothing Then
                        Continue Do
                    Else
                        If Pface.Reference Is Nothing Then
                            Continue Do
                        Else
                            bIsGeoInfo = True
                            Dim maxAngle As Double = 0
                            ' A planar face has the same normal at every UV, so sampling (0.5,
                            ' 0.5) gives the plane's normal.
                            maxAngle = Pface.ComputeNormal(New UV(0.5, 0.5)).AngleTo(Basis)
                            ' Folding angles above 90° treats opposite normals alike: 150° becomes
                            ' 30° and is kept, while 100° becomes 80° and is rejected.
                            If maxAngle > Math.PI * 0.5 Then
                                maxAngle = Math.PI - maxAngle
                            End If
                            If maxAngle < Math.PI / 4 Then
                                DFaces.Add(Pface)
                            End If
                        End If
                    End If
                Loop
            End If
        Next
        Return bIsGeoInfo
    End Function

    ''' <summary>
    ''' Same scan as GetPlanarFaceGroup without the angle filter: every planar face with a Reference
    ''' is appended, and non-planar faces fall out at the TryCast.
    ''' </summary>
    Public Shared Function GetAllPlanarFaceGroup(ByVal Geometry As GeometryElement, ByVal DFaces As List(Of PlanarFace)) As Boolean
        Dim bIsGeoInfo As Boolean = False
        For Each geoObj As Autodesk.Revit.DB.GeometryObject In Geometry
            If TypeOf geoObj Is Solid Then
                Dim psolid As Solid = geoObj
                Dim pfaceiter As Autodesk.Revit.DB.FaceArrayIterator = psolid.Faces.ForwardIterator
                Do While pfaceiter.MoveNext
                    Dim Pface As PlanarFace = TryCast(pfaceiter.Current, PlanarFace)
                    If Pface Is Nothing Then
                        Continue Do
                    Else
                        If Pface.Reference Is Nothing Then
                            Continue Do
                        Else
                            bIsGeoInfo = True
                            DFaces.Add(Pface)
                        End If
                    End If
                Loop
            End If
        Next
        Return bIsGeoInfo
    End Function

    ''' <summary>
    ''' Appends every edge with a Reference from each solid at this level; the returned flag tells
    ''' the caller whether to fall back to instance geometry.
    ''' </summary>
    Public Shared Function GetAllEdgeGroup(ByVal Geometry As GeometryElement, ByRef DFaces As List(Of Edge)) As Boolean
        Dim bIsGeoInfo As Boolean = False
        For Each geoObj As Autodesk.Revit.DB.GeometryObject In Geometry
            If TypeOf geoObj Is Solid Then
                Dim psolid As Solid = geoObj
                Dim edgearr As EdgeArray = psolid.Edges
                For Each pEdge As Edge In edgearr
                    If pEdge Is Nothing Then
                        Continue For
                    Else
                        If pEdge.Reference Is Nothing Then
                            Continue For
                        Else
                            bIsGeoInfo = True
                            DFaces.Add(pEdge)
                        End If
                    End If
                Next
            End If
        Next
        Return bIsGeoInfo
    End Function

    ''' <summary>
    ''' Among faces whose normal is within 1° of vertical, up or down, returns the one whose origin
    ''' has the greatest Z. An empty list or one with no horizontal face gives Nothing, and on equal
    ''' heights the first in list order wins because the comparison is strict.
    ''' </summary>
    Public Shared Function GetMaxFaceByBasisZ(ByVal DFaces As List(Of PlanarFace)) As PlanarFace
        Dim MaxHeight As Double = Double.MinValue
        Dim pMaxPlanar As PlanarFace = Nothing
        For Each pPlanar As PlanarFace In DFaces
            Dim maxAngle As Double = 0
            maxAngle = pPlanar.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
            ' 1 * Math.PI / 180 is one degree in radians, about 0.01745; the second test accepts
            ' normals pointing the opposite way, with angles within 1° of 180°.
            If maxAngle <= 1 * Math.PI / 180 OrElse Math.Abs(maxAngle - Math.PI) <= 1 * Math.PI / 180 Then
                ' On a horizontal plane every point has the same Z, so the origin's Z is the
                ' height of the face.
                If pPlanar.Origin.Z > MaxHeight Then
                    MaxHeight = pPlanar.Origin.Z
                    pMaxPlanar = pPlanar
                End If
            End If
        Next

        Return pMaxPlanar
    End Function
    ''' <summary>
    ''' Same rule as GetMaxFaceByBasisZ for faces whose normal is parallel to X, keeping the face
    ''' with the largest origin X.
    ''' </summary>
    Public Shared Function GetMaxFaceByBasisX(ByVal DFaces As List(Of PlanarFace)) As PlanarFace
        Dim MaxHeight As Double = Double.MinValue
        Dim pMaxPlanar As PlanarFace = Nothing
        For Each pPlanar As PlanarFace In DFaces
            Dim maxAngle As Double = 0
            maxAngle = pPlanar.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisX)
            If maxAngle <= 1 * Math.PI / 180 OrElse Math.Abs(maxAngle - Math.PI) <= 1 * Math.PI / 180 Then
                If pPlanar.Origin.X > MaxHeight Then
                    MaxHeight = pPlanar.Origin.X
                    pMaxPlanar = pPlanar
                End If
            End If
        Next

        Return pMaxPlanar
    End Function
    ''' <summary>
    ''' Same rule for faces whose normal is parallel to Y, keeping the face with the largest origin
    ''' Y.
    ''' </summary>
    Public Shared Function GetMaxFaceByBasisY(ByVal DFaces As List(Of PlanarFace)) As PlanarFace
        Dim MaxHeight As Double = Double.MinValue
        Dim pMaxPlanar As PlanarFace = Nothing
        For Each pPlanar As PlanarFace In DFaces
            Dim maxAngle As Double = 0
            maxAngle = pPlanar.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisY)
            If maxAngle <= 1 * Math.PI / 180 OrElse Math.Abs(maxAngle - Math.PI) <= 1 * Math.PI / 180 Then
                If pPlanar.Origin.Y > MaxHeight Then
                    MaxHeight = pPlanar.Origin.Y
                    pMaxPlanar = pPlanar
                End If
            End If
        Next

        Return pMaxPlanar
    End Function
    ''' <summary>
    ''' Returns the horizontal face with the lowest origin Z; testing against the negated axis
    ''' accepts the same faces as BasisZ would, since both the 0° and 180° cases pass.
    ''' </summary>
    Public Shared Function GetMinFaceByBasisZ(ByVal DFaces As List(Of PlanarFace)) As PlanarFace
        Dim MaxHeight As Double = Double.MaxValue
        Dim pMaxPlanar As PlanarFace = Nothing
        For Each pPlanar As PlanarFace In DFaces
            Dim maxAngle As Double = 0
            maxAngle = pPlanar.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ.Negate)
            If maxAngle <= 1 * Math.PI / 180 OrElse Math.Abs(maxAngle - Math.PI) <= 1 * Math.PI / 180 Then
                If pPlanar.Origin.Z < MaxHeight Then
                    MaxHeight = pPlanar.Origin.Z
                    pMaxPlanar = pPlanar
                End If
            End If
        Next

        Return pMaxPlanar
    End Function
    ''' <summary>
    ''' Keeps faces whose normal is within 1° of the X axis either way and returns the one with the
    ''' smallest origin X, or Nothing if none qualifies.
    ''' </summary>
    Public Shared Function GetMinFaceByBasisX(ByVal DFaces As List(Of PlanarFace)) As PlanarFace
        Dim MaxHeight As Double = Double.MaxValue
        Dim pMaxPlanar As PlanarFace = Nothing
        For Each pPlanar As PlanarFace In DFaces
            Dim maxAngle As Double = 0
            maxAngle = pPlanar.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisX.Negate)
            If maxAngle <= 1 * Math.PI / 180 OrElse Math.Abs(maxAngle - Math.PI) <= 1 * Math.PI / 180 Then
                If pPlanar.Origin.X < MaxHeight Then
                    MaxHeight = pPlanar.Origin.X
                    pMaxPlanar = pPlanar
                End If
            End If
        Next

        Return pMaxPlanar
    End Function
    ''' <summary>
    ''' Keeps faces whose normal is within 1° of the Y axis either way and returns the one with the
    ''' smallest origin Y, or Nothing if none qualifies.
    ''' </summary>
    Public Shared Function GetMinFaceByBasisY(ByVal DFaces As List(Of PlanarFace)) As PlanarFace
        Dim MaxHeight As Double = Double.MaxValue
        Dim pMaxPlanar As PlanarFace = Nothing
        For Each pPlanar As PlanarFace In DFaces
            Dim maxAngle As Double = 0
            maxAngle = pPlanar.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisY.Negate)
            If maxAngle <= 1 * Math.PI / 180 OrElse Math.Abs(maxAngle - Math.PI) <= 1 * Math.PI / 180 Then
                If pPlanar.Origin.Y < MaxHeight Then
                    MaxHeight = pPlanar.Origin.Y
                    pMaxPlanar = pPlanar
                End If
            End If
        Next

        Return pMaxPlanar
    End Function

    ''' <summary>
    ''' Works in the frame of ptransform: keeps faces whose normal is within 1° of the transform's X
    ''' axis either way, maps each origin into local coordinates, and returns the face with the
    ''' smallest local X. With the transform's origin at (10,0,0) and no rotation, a face origin at
    ''' (12,3,0) has local X 2.
    ''' </summary>
    Public Shared Function GetFaceByTransformMinX(ByVal DFaces As List(Of PlanarFace), ptransform As Transform) As PlanarFace
        Dim MaxHeight As Double = Double.MaxValue
        Dim pMaxPlanar As PlanarFace = Nothing
        For Each pPlanar As PlanarFace In DFaces
            Dim maxAngle As Double = 0
            ' FaceNormal is the plane normal of a PlanarFace and gives the same value as the
            ' ComputeNormal call used in the world-axis versions.
            maxAngle = pPlanar.FaceNormal.AngleTo(ptransform.BasisX)
            If maxAngle <= 1 * Math.PI / 180 OrElse Math.Abs(maxAngle - Math.PI) <= 1 * Math.PI / 180 Then
                Dim nPt As XYZ = ptransform.Inverse.OfPoint(pPlanar.Origin)
                If nPt.X < MaxHeight Then
                    MaxHeight = nPt.X
                    pMaxPlanar = pPlanar
                End If
            End If

        Next

        Return pMaxPlanar
    End Function
    ''' <summary>
    ''' Same as the X version above, using the transform's Y axis and returning the face with the
    ''' smallest local Y.
    ''' </summary>
    Public Shared Function GetFaceByTransformMinY(ByVal DFaces As List(Of PlanarFace), ptransform As Transform) As PlanarFace
        Dim MaxHeight As Double = Double.MaxValue
        Dim pMaxPlanar As PlanarFace = Nothing
        For Each pPlanar As PlanarFace In DFaces
            Dim maxAngle As Double = 0
            maxAngle = pPlanar.FaceNormal.AngleTo(ptransform.BasisY)
            If maxAngle <= 1 * Math.PI / 180 OrElse Math.Abs(maxAngle - Math.PI) <= 1 * Math.PI / 180 Then
                Dim nPt As XYZ = ptransform.Inverse.OfPoint(pPlanar.Origin)
                If nPt.Y < MaxHeight Then
                    MaxHeight = nPt.Y
                    pMaxPlanar = pPlanar
                End If
            End If

        Next

        Return pMaxPlanar
    End Function
    ''' <summary>
    ''' Keeps faces within 1° of parallel to the transform's X axis and returns the one whose origin
    ''' has the largest local X; Nothing if none qualifies.
    ''' </summary>
    Public Shared Function GetFaceByTransformMaxX(ByVal DFaces As List(Of PlanarFace), ptransform As Transform) As PlanarFace
        Dim MaxHeight As Double = Double.MinValue
        Dim pMaxPlanar As PlanarFace = Nothing
        For Each pPlanar As PlanarFace In DFaces
            Dim maxAngle As Double = 0
            maxAngle = pPlanar.FaceNormal.AngleTo(ptransform.BasisX)
            If maxAngle <= 1 * Math.PI / 180 OrElse Math.Abs(maxAngle - Math.PI) <= 1 * Math.PI / 180 Then
                Dim nPt As XYZ = ptransform.Inverse.OfPoint(pPlanar.Origin)
                If nPt.X > MaxHeight Then
                    MaxHeight = nPt.X
                    pMaxPlanar = pPlanar
                End If
            End If
        Next

        Return pMaxPlanar
    End Function
    ''' <summary>
    ''' Keeps faces within 1° of parallel to the transform's Y axis and returns the one whose origin
    ''' has the largest local Y; Nothing if none qualifies.
    ''' </summary>
    Public Shared Function GetFaceByTransformMaxY(ByVal DFaces As List(Of PlanarFace), ptransform As Transform) As PlanarFace
        Dim MaxHeight As Double = Double.MinValue
        Dim pMaxPlanar As PlanarFace = Nothing
        For Each pPlanar As PlanarFace In DFaces
            Dim maxAngle As Double = 0
            maxAngle = pPlanar.FaceNormal.AngleTo(ptransform.BasisY)
            If maxAngle <= 1 * Math.PI / 180 OrElse Math.Abs(maxAngle - Math.PI) <= 1 * Math.PI / 180 Then
                Dim nPt As XYZ = ptransform.Inverse.OfPoint(pPlanar.Origin)
                If nPt.Y > MaxHeight Then
                    MaxHeight = nPt.Y
                    pMaxPlanar = pPlanar
                End If
            End If
        Next

        Return pMaxPlanar
    End Function

    ''' <summary>
    ''' Edge overload: skips cyclic curves such as full circles, keeps straight edges nearly
    ''' perpendicular to the transform's X axis, and returns the one whose midpoint has the smallest
    ''' local X.
    ''' </summary>
    Public Shared Function GetFaceByTransformMinX(ByVal DFaces As List(Of Edge), ptransform As Transform) As Edge
        Dim nMinX As Double = Double.MaxValue
        Dim pMaxEdge As Edge = Nothing
        For Each pEdge As Edge In DFaces
            If pEdge.AsCurve.IsCyclic Then
                Continue For
            End If
            ' A Line's Direction is a unit vector, so the dot product is the cosine of its angle
            ' to the axis; the cast requires every non-cyclic edge reaching here to be a Line.
            Dim maxDot As Double = CType(pEdge.AsCurve, Line).Direction.DotProduct(ptransform.BasisX)
            ' Requiring a cosine of at most 0.017 keeps edges within about 1° of perpendicular: a
            ' direction at 89.5° gives about 0.0087 and stays, one at 85° gives about 0.087 and is
            ' skipped.
            If Math.Abs(maxDot) > 0.017 Then Continue For
            ' Evaluate with True uses the normalized parameter, so 0.5 is the edge's midpoint,
            ' which is then mapped into local coordinates.
            Dim nPt As XYZ = ptransform.Inverse.OfPoint(pEdge.AsCurve.Evaluate(0.5, True))
            If nPt.X < nMinX Then
                nMinX = nPt.X
                pMaxEdge = pEdge
            End If
        Next

        Return pMaxEdge
    End Function
    ''' <summary>
    ''' Same filter against the transform's Y axis, returning the edge whose midpoint has the
    ''' smallest local Y.
    ''' </summary>
    Public Shared Function GetFaceByTransformMinY(ByVal DFaces As List(Of Edge), ptransform As Transform) As Edge
        Dim MaxHeight As Double = Double.MaxValue
        Dim pMaxEdge As Edge = Nothing
        For Each pEdge As Edge In DFaces
            If pEdge.AsCurve.IsCyclic Then
                Continue For
            End If
            Dim maxDot As Double = CType(pEdge.AsCurve, Line).Direction.DotProduct(ptransform.BasisY)
            If Math.Abs(maxDot) > 0.017 Then Continue For
            Dim nPt As XYZ = ptransform.Inverse.OfPoint(pEdge.AsCurve.Evaluate(0.5, True))
            If nPt.Y < MaxHeight Then
                MaxHeight = nPt.Y
                pMaxEdge = pEdge
            End If
        Next

        Return pMaxEdge
    End Function
    ''' <summary>
    ''' Same filter against the transform's X axis, returning the edge whose midpoint has the
    ''' largest local X.
    ''' </summary>
    Public Shared Function GetFaceByTransformMaxX(ByVal DFaces As List(Of Edge), ptransform As Transform) As Edge
        Dim MaxHeight As Double = Double.MinValue
        Dim pMaxEdge As Edge = Nothing
        For Each pEdge As Edge In DFaces
            If pEdge.AsCurve.IsCyclic Then
                Continue For
            End If
            Dim maxDot As Double = CType(pEdge.AsCurve, Line).Direction.DotProduct(ptransform.BasisX)
            If Math.Abs(maxDot) > 0.017 Then Continue For
            Dim nPt As XYZ = ptransform.Inverse.OfPoint(pEdge.AsCurve.Evaluate(0.5, True))
            If nPt.X > MaxHeight Then
                MaxHeight = nPt.X
                pMaxEdge = pEdge
            End If
        Next

        Return pMaxEdge
    End Function
    ''' <summary>
    ''' Same filter against the transform's Y axis, returning the edge whose midpoint has the
    ''' largest local Y.
    ''' </summary>
    Public Shared Function GetFaceByTransformMaxY(ByVal DFaces As List(Of Edge), ptransform As Transform) As Edge
        Dim MaxHeight As Double = Double.MinValue
        Dim pMaxEdge As Edge = Nothing
        For Each pEdge As Edge In DFaces
            If pEdge.AsCurve.IsCyclic Then
                Continue For
            End If
            Dim maxDot As Double = CType(pEdge.AsCurve, Line).Direction.DotProduct(ptransform.BasisY)
            If Math.Abs(maxDot) > 0.017 Then Continue For
            Dim nPt As XYZ = ptransform.Inverse.OfPoint(pEdge.AsCurve.Evaluate(0.5, True))
            If nPt.Y > MaxHeight Then
                MaxHeight = nPt.Y
                pMaxEdge = pEdge
            End If
        Next

        Return pMaxEdge
    End Function

    ''' <summary>
    ''' World-axis edge overload: keeps straight edges whose direction dotted with BasisX is exactly
    ''' 0 and returns the one whose start point has the largest X. The comparison is exact, so only
    ''' directions with a zero X component pass.
    ''' </summary>
    Public Shared Function GetMaxFaceByBasisX(ByVal DFaces As List(Of Edge)) As Edge
        Dim MaxHeight As Double = Double.MinValue
        Dim pMaxEdge As Edge = Nothing
        For Each pEdge As Edge In DFaces
            If pEdge.AsCurve.IsCyclic Then
                Continue For
            End If
            Dim maxDot As Double = CType(pEdge.AsCurve, Line).Direction.DotProduct(XYZ.BasisX)
            If maxDot <> 0 Then Continue For
            ' For an edge with no X component both endpoints share the same X, so the start point
            ' stands for the whole edge.
            If pEdge.AsCurve.GetEndPoint(0).X > MaxHeight Then
                MaxHeight = pEdge.AsCurve.GetEndPoint(0).X
                pMaxEdge = pEdge
            End If
        Next

        Return pMaxEdge
    End Function
    ''' <summary>
    ''' Same exact-perpendicular filter as GetMaxFaceByBasisX, returning the edge with the smallest
    ''' start-point X, or Nothing if none passes.
    ''' </summary>
    Public Shared Function GetMinFaceByBasisX(ByVal DFaces As List(Of Edge)) As Edge
        Dim MaxHeight As Double = Double.MaxValue
        Dim pMaxEdge As Edge = Nothing
        For Each pEdge As Edge In DFaces
            If pEdge.AsCurve.IsCyclic Then
                Continue For
            End If
            Dim maxDot As Double = CType(pEdge.AsCurve, Line).Direction.DotProduct(XYZ.BasisX)
            If maxDot <> 0 Then Continue For
            If pEdge.AsCurve.GetEndPoint(0).X < MaxHeight Then
                MaxHeight = pEdge.AsCurve.GetEndPoint(0).X
                pMaxEdge = pEdge
            End If
        Next

        Return pMaxEdge
    End Function
    ''' <summary>
    ''' Keeps straight edges with a direction exactly perpendicular to Y and returns the one whose
    ''' start point has the largest Y, or Nothing if none passes.
    ''' </summary>
    Public Shared Function GetMaxFaceByBasisY(ByVal DFaces As List(Of Edge)) As Edge
        Dim MaxHeight As Double = Double.MinValue
        Dim pMaxEdge As Edge = Nothing
        For Each pEdge As Edge In DFaces
            If pEdge.AsCurve.IsCyclic Then
                Continue For
            End If
            Dim maxDot As Double = CType(pEdge.AsCurve, Line).Direction.DotProduct(XYZ.BasisY)
            If maxDot <> 0 Then Continue For
            If pEdge.AsCurve.GetEndPoint(0).Y > MaxHeight Then
                MaxHeight = pEdge.AsCurve.GetEndPoint(0).Y
                pMaxEdge = pEdge
            End If
        Next

        Return pMaxEdge
    End Function

End Class
