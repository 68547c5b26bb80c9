' Classifies a girder's cross-section from Revit geometry. It finds the planar side faces whose
' normals point along +X or -X, in the girder's type geometry rather than the instance.
' IsRectGirder compares those two faces' areas to flag a cantilevered section, checks an arc
' location curve for slope or a tilted arc plane, and then tests whether the left face's first
' edge loop is rectangular. IsRectangleGirder does the same kind of check on CadLib blocks built
' from the two faces. The remaining helpers find the first downward-facing planar face and test
' whether a curve matches an edge of a face or curve loop by its endpoints.
Imports Autodesk.Revit.DB

Public Class UnregularGirder
    Inherits BaseGraphy
#Region "主梁几何检查"
    ''' <summary>
    ''' 主梁是否是标准矩形
    ''' </summary>
    Public Shared Function IsRectGirder(ByVal doc As Document, ByVal girder As Element, ByRef IsCantilevered As Boolean, _
    ByRef isIsSlopeArc As Boolean, ByRef leftPf As PlanarFace, ByRef rightPf As PlanarFace) As Boolean
        ' The ByRef outputs are reset first, so a caller never sees values left over from an
        ' earlier girder when the function returns early.
        isIsSlopeArc = False
        IsCantilevered = False
        Dim flag As Boolean = False
        Try
            '处理主梁左右面是否一致，不一致为带悬臂主梁
            leftPf = GetGirderLeftFace(doc, doc.GetElement(girder.GetTypeId))
            rightPf = GetGirderRightFace(doc, doc.GetElement(girder.GetTypeId))

            If leftPf Is Nothing Then Return False
            If rightPf Is Nothing Then Return False

            ' Differing side areas are taken to mean a cantilevered profile. For example, left
            ' 2.00 and right 1.98 differ by 0.02, which is at least 0.01, so IsCantilevered is set
            ' and the girder is not treated as rectangular.
            If Math.Abs(leftPf.Area - rightPf.Area) >= 0.01 Then
                IsCantilevered = True
                Return False
            End If

            Dim loopList As List(Of CurveLoop)
            If Not girder.Location Is Nothing Then
                If TypeOf (girder.Location) Is LocationCurve Then
                    Dim lc As LocationCurve = girder.Location
                    Dim locCurve As Curve = lc.Curve
                    If TypeOf (locCurve) Is Arc Then
                        Dim curArc As Arc = locCurve
                        ' The slope test samples Z at the start, at the end and at the normalized
                        ' midpoint (0.5, not raw parameter). For example, stZ=0, midZ=0.5 and
                        ' edZ=1 give a start-to-mid gap above PRECISION and a nonzero end-to-mid
                        ' gap, so the arc is flagged as sloped.
                        Dim stZ As Double = locCurve.GetEndPoint(0).Z
                        Dim edZ As Double = locCurve.GetEndPoint(1).Z
                        Dim midZ As Double = locCurve.Evaluate(0.5, False).Z
                        If Math.Abs(stZ - midZ) > PRECISION Then
                            '坡形弧形钢筋混凝土
                            If Math.Abs(edZ - midZ) <> 0 Then
                                isIsSlopeArc = True
                            End If
                        End If
                        '圆弧主梁法向非竖直
                        If curArc.Normal.CrossProduct(XYZ.BasisZ).GetLength > 0.01 Then
                            isIsSlopeArc = True
                        End If
                    End If
                End If
            End If

            ' The slope results above only set the ByRef flag and do not change the return value.
            ' The rectangularity test below is what decides the result.
            loopList = leftPf.GetEdgesAsCurveLoops

            If Not loopList Is Nothing Then
                ' Only the first edge loop of the left face is tested, and it is checked against
                ' its own plane. Any exception, such as an empty loop list or a non-planar loop,
                ' is caught and yields False.
                Dim cl As CurveLoop = loopList.Item(0)
                Dim pl As Plane = cl.GetPlane()
                If (Not cl Is Nothing) Then
                    flag = cl.IsRectangular(pl)
                    Return flag
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Scans the union of the element's fine-detail solids and returns the first planar face whose
    ''' normal X component is within PRECISION of +1. The order in which faces are enumerated
    ''' decides which face wins if several match.
    ''' </summary>
    Public Shared Function GetGirderRightFace(ByVal doc As Document, ByVal elm As Element) As Face
        Dim targetSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elm, False, ViewDetailLevel.Fine))
        If targetSolid Is Nothing OrElse targetSolid.Faces.Size = 0 Then Return Nothing
        For Each curFace As Face In targetSolid.Faces
            If TypeOf (curFace) Is PlanarFace Then
                Dim pf As PlanarFace = curFace
                ' The normal is sampled at UV (0.5, 0.5). For a planar face it is the same
                ' everywhere, so this reads the face's single direction.
                Dim v As Autodesk.Revit.DB.XYZ = pf.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                If Math.Abs(v.X - 1) < PRECISION Then
                    Return curFace
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Mirror of GetGirderRightFace for the face whose normal X is within PRECISION of -1, for
    ''' example a normal of (-0.99999, 0, 0).
    ''' </summary>
    Public Shared Function GetGirderLeftFace(ByVal doc As Document, ByVal elm As Element) As Face
        Dim targetSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elm, False, ViewDetailLevel.Fine))
        If targetSolid Is Nothing OrElse targetSolid.Faces.Size = 0 Then Return Nothing
        For Each curFace As Face In targetSolid.Faces
            If TypeOf (curFace) Is PlanarFace Then
                Dim pf As PlanarFace = curFace
                Dim v As Autodesk.Revit.DB.XYZ = pf.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                If Math.Abs(v.X + 1) < PRECISION Then
                    Return curFace
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Variant of IsRectGirder that works on CadLib blocks built from the two side faces, with an
    ''' area tolerance of 10 in the blocks' own area units. A sloped arc returns False here instead
    ''' of only being flagged.
    ''' </summary>
    Public Shared Function IsRectangleGirder(ByVal doc As Document, ByVal girder As Element, ByRef IsCantilevered As Boolean, _
    ByRef leftPf As PlanarFace, ByRef rightPf As PlanarFace) As Boolean
        Try
            '处理主梁左右面是否一致，不一致为带悬臂主梁
            Dim girderRightB As CadLib.GraphicsBlock = GetGirderRightObj(doc, doc.GetElement(girder.GetTypeId), rightPf)
            If girderRightB Is Nothing Then Return False
            Dim girderLeftB As CadLib.GraphicsBlock = GetGirderLeftObj(doc, doc.GetElement(girder.GetTypeId), leftPf)
            If girderLeftB Is Nothing Then Return False

            If Math.Abs(girderLeftB.CalcArea - girderRightB.CalcArea) >= 10 Then
                IsCantilevered = True
                Return False
            End If

            If Not girder.Location Is Nothing Then
                If TypeOf (girder.Location) Is LocationCurve Then
                    Dim lc As LocationCurve = girder.Location
                    Dim locCurve As Curve = lc.Curve
                    If TypeOf (locCurve) Is Arc Then
                        Dim stZ As Double = locCurve.GetEndPoint(0).Z
                        Dim edZ As Double = locCurve.GetEndPoint(1).Z
                        Dim midZ As Double = locCurve.Evaluate(0.5, False).Z
                        If Math.Abs(stZ - midZ) > PRECISION Then
                            '坡形弧形钢筋混凝土
                            If Math.Abs(edZ - midZ) <> 0 Then
                                Return False
                            End If
                        End If
                    End If
                End If
            End If

            ' The final verdict comes from CalcArea applied to the right block with zero
            ' arguments, and any exception along the way gives False.
            Return CalcArea(girderRightB, 0, 0, 0)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds a CadLib block from the first solid face whose normal X is +1 (within PRECISION) and returns that
    ''' face through rightPf. Returns Nothing if no face matches.
    ''' </summary>
    Public Shared Function GetGirderRightObj(ByVal doc As Document, ByVal elm As Element, ByRef rightPf As PlanarFace) As CadLib.GraphicsBlock
        Dim coll As New Collection

        ' ComputeReferences is turned on so the returned faces carry references.
        Dim op As New Options
        op.ComputeReferences = True '设置生成选项，这才能获取面
        Dim elemGeo As GeometryElement
        If TypeOf (elm) Is FamilyInstance Then
            elemGeo = TryCast(elm, FamilyInstance).Geometry(op)
        Else
            elemGeo = elm.Geometry(op)
        End If

        Dim geomObj As GeometryObject = Nothing
        For Each geomObj In elemGeo
            If TypeOf geomObj Is GeometryInstance Then '是实体3D模型
                Dim geomIntance As GeometryInstance = geomObj
                Exit For
            End If
        Next
        Dim stPtList As New List(Of XYZ)
        stPtList.Add(New XYZ(Integer.MaxValue, 0, 0))

        geomObj = Nothing
        ' Solids lying directly in the element geometry are searched first, in enumeration order.
        ' Solids nested in a GeometryInstance are searched through SymbolGeometry, which is not
        ' transformed by the instance transform here.
        For Each geomObj In elemGeo
            If TypeOf geomObj Is Solid Then

                Dim geomSolid As Solid = TryCast(geomObj, Solid)
                If geomSolid IsNot Nothing Then
                    Dim planeFace As PlanarFace

                    Dim ite As FaceArrayIterator = geomSolid.Faces.ForwardIterator()
                    While ite.MoveNext
                        planeFace = TryCast(ite.Current, PlanarFace)
                        If planeFace Is Nothing Then Continue While
                        Dim v As Autodesk.Revit.DB.XYZ = planeFace.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                        ' This comparison uses the PRECISION tolerance, like
                        ' GetGirderRightFace.
                        If Math.Abs(v.X - 1) < PRECISION Then
                            rightPf = planeFace
                            ' The face is triangulated and every mesh vertex is converted with
                            ' YZToPointDouble. The array is declared with upper bound Count,
                            ' giving one extra slot that receives a copy of the first point so the
                            ' point sequence closes on itself. For example, 4 vertices give 5
                            ' points with point 4 equal to point 0.
                            stPtList = planeFace.Triangulate.Vertices
                            Dim pointArr(stPtList.Count) As CadLib.PointDouble
                            For i As Integer = 0 To stPtList.Count - 1
                                pointArr(i) = RevitCXConversionLib.TransformGraphy.YZToPointDouble(stPtList(i))
                            Next
                            pointArr(pointArr.Length - 1) = pointArr(0)
                            ' Only the first matching face is turned into a block. The method
                            ' returns immediately, so later solids are not examined.
                            Dim girder As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pointArr)
                            Return girder
                        End If
                    End While

                End If

            ElseIf (TypeOf geomObj Is GeometryInstance) Then
                ' Same face search and block construction as above, applied to each solid inside
                ' the instance's symbol geometry.
                Dim geomIntance As GeometryInstance = geomObj
                For Each geomSymbol As GeometryObject In geomIntance.SymbolGeometry
                    Dim geomSolid As Solid = TryCast(geomSymbol, Solid)
                    If geomSolid IsNot Nothing Then
                        Dim planeFace As PlanarFace

                        Dim ite As FaceArrayIterator = geomSolid.Faces.ForwardIterator()
                        While ite.MoveNext
                            planeFace = TryCast(ite.Current, PlanarFace)
                            If planeFace Is Nothing Then Continue While
                            Dim v As Autodesk.Revit.DB.XYZ = planeFace.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                            If Math.Abs(v.X - 1) < PRECISION Then
                                rightPf = planeFace
                                stPtList = planeFace.Triangulate.Vertices
                                Dim pointArr(stPtList.Count) As CadLib.PointDouble
                                For i As Integer = 0 To stPtList.Count - 1
                                    pointArr(i) = RevitCXConversionLib.TransformGraphy.YZToPointDouble(stPtList(i))
                                Next
                                pointArr(pointArr.Length - 1) = pointArr(0)
                                Dim girder As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pointArr)
                                Return girder
                            End If
                        End While

                    End If
                Next
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Mirror of GetGirderRightObj for the face whose normal X is -1 (within PRECISION), returned through leftPf.
    ''' </summary>
    Public Shared Function GetGirderLeftObj(ByVal doc As Document, ByVal elm As Element, ByRef leftPf As PlanarFace) As CadLib.GraphicsBlock
        Dim coll As New Collection

        Dim op As New Options
        ' Same geometry options as GetGirderRightObj. The face geometry is read from whichever
        ' element is passed in, and IsRectangleGirder passes the type element.
        op.ComputeReferences = True '设置生成选项，这才能获取面
        Dim elemGeo As GeometryElement
        If TypeOf (elm) Is FamilyInstance Then
            elemGeo = TryCast(elm, FamilyInstance).Geometry(op)
        Else
            elemGeo = elm.Geometry(op)
        End If

        Dim geomObj As GeometryObject = Nothing
        For Each geomObj In elemGeo
            If TypeOf geomObj Is GeometryInstance Then '是实体3D模型
                Dim geomIntance As GeometryInstance = geomObj
                Exit For
            End If
        Next
        Dim stPtList As New List(Of XYZ)
        stPtList.Add(New XYZ(Integer.MaxValue, 0, 0))

        geomObj = Nothing
        For Each geomObj In elemGeo
            If TypeOf geomObj Is Solid Then

                Dim geomSolid As Solid = TryCast(geomObj, Solid)
                If geomSolid IsNot Nothing Then
                    Dim planeFace As PlanarFace

                    Dim ite As FaceArrayIterator = geomSolid.Faces.ForwardIterator()
                    While ite.MoveNext
                        planeFace = TryCast(ite.Current, PlanarFace)
                        If planeFace Is Nothing Then Continue While
                        Dim v As Autodesk.Revit.DB.XYZ = planeFace.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                        ' Left-side match: normal X within PRECISION of -1. The rest of the block
                        ' construction mirrors the right-side builder.
                        If Math.Abs(v.X + 1) < PRECISION Then
                            leftPf = planeFace
                            stPtList = planeFace.Triangulate.Vertices
                            Dim pointArr(stPtList.Count) As CadLib.PointDouble
                            For i As Integer = 0 To stPtList.Count - 1
                                pointArr(i) = RevitCXConversionLib.TransformGraphy.YZToPointDouble(stPtList(i))
                            Next
                            pointArr(pointArr.Length - 1) = pointArr(0)
                            Dim girder As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pointArr)
                            Return girder
                        End If
                    End While

                End If

            ElseIf (TypeOf geomObj Is GeometryInstance) Then
                ' Nested instance geometry is searched the same way, through its untransformed
                ' symbol geometry.
                Dim geomIntance As GeometryInstance = geomObj
                For Each geomSymbol As GeometryObject In geomIntance.SymbolGeometry
                    Dim geomSolid As Solid = TryCast(geomSymbol, Solid)
                    If geomSolid IsNot Nothing Then
                        Dim planeFace As PlanarFace

                        Dim ite As FaceArrayIterator = geomSolid.Faces.ForwardIterator()
                        While ite.MoveNext
                            planeFace = TryCast(ite.Current, PlanarFace)
                            If planeFace Is Nothing Then Continue While
                            Dim v As Autodesk.Revit.DB.XYZ = planeFace.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5))
                            If Math.Abs(v.X + 1) < PRECISION Then
                                leftPf = planeFace
                                stPtList = planeFace.Triangulate.Vertices
                                Dim pointArr(stPtList.Count) As CadLib.PointDouble
                                For i As Integer = 0 To stPtList.Count - 1
                                    pointArr(i) = RevitCXConversionLib.TransformGraphy.YZToPointDouble(stPtList(i))
                                Next
                                pointArr(pointArr.Length - 1) = pointArr(0)
                                Dim girder As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pointArr)
                                Return girder
                            End If
                        End While

                    End If
                Next
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取梁实例的第一个向下平面
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elm"></param>
    Public Shared Function GetGirderInstanceDownPlanarFace(ByVal doc As Document, ByVal elm As Element) As Autodesk.Revit.DB.PlanarFace
        Dim coll As New Collection

        Dim op As New Options
        op.ComputeReferences = True '设置生成选项，这才能获取面
        Dim elemGeo As GeometryElement
        If TypeOf (elm) Is FamilyInstance Then
            elemGeo = TryCast(elm, FamilyInstance).Geometry(op)
        Else
            elemGeo = elm.Geometry(op)
        End If

        Dim geomObj As GeometryObject = Nothing
        For Each geomObj In elemGeo
            If TypeOf geomObj Is GeometryInstance Then '是实体3D模型
                Dim geomIntance As GeometryInstance = geomObj
                Exit For
            End If
        Next
        Dim stPtList As New List(Of XYZ)
        stPtList.Add(New XYZ(Integer.MaxValue, 0, 0))

        geomObj = Nothing

        For Each geomObj In elemGeo
            ' Direct solids and the symbol solids of instances are checked in enumeration order,
            ' and the first downward face found ends the search.
            If TypeOf geomObj Is Solid Then

                Dim geomSolid As Solid = TryCast(geomObj, Solid)
                If Not geomSolid Is Nothing Then

                    Dim ite As FaceArrayIterator = geomSolid.Faces.ForwardIterator()
                    While ite.MoveNext()
                        If TypeOf (ite.Current) Is PlanarFace Then
                            Dim pf As PlanarFace = TryCast(ite.Current, PlanarFace)
                            Dim gv As XYZ = pf.ComputeNormal(New UV(0.5, 0.5))
                            If gv.Z < 0 Then
                                Return pf
                            End If
                        End If
                    End While

                End If

            ElseIf (TypeOf geomObj Is GeometryInstance) Then
                Dim geomIntance As GeometryInstance = geomObj
                For Each geomSymbol As GeometryObject In geomIntance.SymbolGeometry
                    Dim geomSolid As Solid = TryCast(geomSymbol, Solid)
                    If Not geomSolid Is Nothing Then

                        Dim ite As FaceArrayIterator = geomSolid.Faces.ForwardIterator
                        While ite.MoveNext()
                            If TypeOf (ite.Current) Is PlanarFace Then
                                Dim pf As PlanarFace = TryCast(ite.Current, PlanarFace)
                                Dim gv As XYZ = pf.ComputeNormal(New UV(0.5, 0.5))
                                ' Faces from symbol geometry are returned in symbol coordinates,
                                ' without the instance transform applied.
                                If gv.Z < 0 Then
                                    Return pf
                                End If
                            End If
                        End While

                    End If
                Next
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' 判断当前曲线是否在目标面loop里面
    ''' </summary>
    ''' <param name="destCurve"></param>
    ''' <param name="destFace"></param>
    Public Shared Function IsCurveOnFacePath(ByVal destCurve As Curve, ByVal destFace As Face) As Boolean
        If destCurve Is Nothing OrElse destFace Is Nothing Then Return False
        Dim stPt As XYZ = destCurve.GetEndPoint(0)
        Dim edPt As XYZ = destCurve.GetEndPoint(1)

        Dim curveLoopIterator As EdgeArrayArrayIterator = destFace.EdgeLoops.ForwardIterator()
        While curveLoopIterator.MoveNext()
            If TypeOf (curveLoopIterator.Current) Is EdgeArray Then
                Dim addEdgeArray As EdgeArray = curveLoopIterator.Current
                If Not addEdgeArray Is Nothing Then
                    For Each curEdge As Edge In addEdgeArray
                        Dim cu As Curve = curEdge.AsCurve
                        Dim stPt2 As XYZ = cu.GetEndPoint(0)
                        Dim edPt2 As XYZ = cu.GetEndPoint(1)
                        ' The forward case pairs start with start and end with end. For example,
                        ' curve (0,0,0)-(1,0,0) matches edge (0,0,0)-(1,0,0.002).
                        If stPt.DistanceTo(stPt2) < 0.003 AndAlso edPt.DistanceTo(edPt2) < 0.003 Then
                            Return True
                        ElseIf stPt.DistanceTo(edPt2) < 0.003 AndAlso edPt.DistanceTo(stPt2) < 0.003 Then
                            Return True
                        End If
                    Next
                End If
            End If
        End While
        Return False
    End Function
    ''' <summary>
    ''' Overload for a CurveLoop that uses the same either-direction endpoint test, with
    ''' IsAlmostEqualTo at tolerance 0.0001 instead of a 0.003 distance, so it is much stricter.
    ''' Null input returns False.
    ''' </summary>
    Public Shared Function IsCurveOnFacePath(ByVal destCurve As Curve, ByVal curveLoop As CurveLoop) As Boolean
        If destCurve Is Nothing OrElse curveLoop Is Nothing Then Return False

        Dim stPt As XYZ = destCurve.GetEndPoint(0)
        Dim edPt As XYZ = destCurve.GetEndPoint(1)

        Dim ite As CurveLoopIterator = curveLoop.GetCurveLoopIterator()
        While ite.MoveNext
            If (TypeOf (ite.Current) Is Curve) Then
                Dim loopCurve As Curve = ite.Current
                Dim stPt2 As XYZ = loopCurve.GetEndPoint(0)
                Dim edPt2 As XYZ = loopCurve.GetEndPoint(1)
                ' Both endpoint orders are tried, so loop curves reversed relative to destCurve
                ' still count as a match.
                If stPt.IsAlmostEqualTo(stPt2, 0.0001) AndAlso edPt.IsAlmostEqualTo(edPt2, 0.0001) Then
                    Return True
                ElseIf stPt.IsAlmostEqualTo(edPt2, 0.0001) AndAlso edPt.IsAlmostEqualTo(stPt2, 0.0001) Then
                    Return True
                End If
            End If
        End While
        Return False
    End Function
#End Region

End Class
