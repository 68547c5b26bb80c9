' Derives outline curves from floors and walls in a Revit document. The floor functions take an
' element's upper or lower faces and turn each face edge loop into a CurveArray. Where a choice is
' needed they keep the loop with the longest total length as the boundary, and when UpOrDown is 0
' they pass the result to GeometryMath.CurveArrToPlane with a horizontal plane at the element's
' level elevation. IsStandardWall compares the height gap between a lower and an upper face with
' the wall width parameter. GetCurveArrFromWall finds a wall's profile sketch by deleting the wall
' inside a rolled-back transaction, or builds a four-sided outline from the location curve when no
' sketch is found.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports System.Math
Imports Autodesk
Imports System.Windows.Forms
Imports RevitLibIxreVik
Imports Autodesk.Revit.UI.Selection
Imports System.Exception
Imports CadLib
Imports System.Drawing
Imports CXSolidClass
Partial Public Class GeometryClass
    ''' <summary>
    ''' Returns the edge curves of a floor's top or bottom faces. When there are several loops, the
    ''' longest one goes to boundary and the rest go to oCurveArrArr. Both ByRef outputs are filled
    ''' only when the caller passes an existing object, because each assignment is guarded by IsNot
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetPmCurveArrFromFloor(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Autodesk.Revit.DB.Element, Optional ByRef boundary As CurveArray = Nothing, Optional ByRef oCurveArrArr As CurveArrArray = Nothing, Optional UpOrDown As Integer = 0, Optional bFirst As Boolean = False) As Autodesk.Revit.DB.CurveArray
        Dim level_z As Double = 0
        ' The level is read only for UpOrDown = 0, the one case that projects. If no level is
        ' found, level_z stays 0 and the projection plane sits at Z = 0.
        If UpOrDown = 0 Then
            Dim bottomlevel As Autodesk.Revit.DB.Level = RevitElemParamClass.GetElemFloorLevel(doc, elem)
            If bottomlevel IsNot Nothing Then
                level_z = bottomlevel.Elevation
            End If

        End If
        Dim FloorUfaces As List(Of Face) = GetUFaceFromInstance1(doc, app, elem)
        Dim FloorDfaces As List(Of Face) = GetDFaceFromInstance1(doc, app, elem)

        ' Both lists must be non-empty, otherwise the method shows a dialog reporting a curved
        ' slab. In that case it returns Nothing, not an empty array, so callers must handle both
        ' results.
        If FloorUfaces.Count = 0 OrElse FloorDfaces.Count = 0 Then
            TaskDialog.Show("提示：", "板（ID：" & elem.Id.ToString & "）为曲面板，无法获取对应数据。")
            Return Nothing
        End If

        Dim UfaceZ As Double = FloorUfaces(0).Evaluate(New UV(0.5, 0.5)).Z         '获取上表面的高程值
        Dim DfaceZ As Double = FloorDfaces(0).Evaluate(New UV(0.5, 0.5)).Z        '获取下表面的高程值
        Dim oCurveArr As CurveArray = New CurveArray
        Dim OcurveArr2 As CurveArray = New CurveArray
        Dim Facelist As List(Of Face)
        ' UpOrDown = 1 selects the upper faces; every other value, including the default 0,
        ' selects the lower faces.
        If UpOrDown = 1 Then
            Facelist = FloorUfaces
        Else
            Facelist = FloorDfaces
        End If
        If Facelist.Count = 0 Then
            Return oCurveArr
        End If
        Dim tempCurveArrArr As CurveArrArray = New CurveArrArray
        ' When bFirst is set, only the first edge loop of each face is read, and the edges of all
        ' faces are collected into the single array OcurveArr2. Otherwise each loop is kept apart.
        For Each oface As Face In Facelist
            If bFirst = True Then
                ' Only the first loop is read here, so any further loops of the face are left out.
                For Each eg As Edge In oface.EdgeLoops(0)
                    OcurveArr2.Append(eg.AsCurve)
                Next
            Else
                For Each ega As EdgeArray In oface.EdgeLoops
                    Dim oLoopArr As CurveArray = New CurveArray
                    For Each eg As Edge In ega
                        oLoopArr.Append(eg.AsCurve)
                    Next
                    tempCurveArrArr.Append(oLoopArr)
                Next
            End If

        Next
        ' With bFirst exactly one array is appended, even if it is empty. The Size = 1 branch
        ' therefore always handles that case.
        If bFirst = True Then
            tempCurveArrArr.Append(OcurveArr2)
        End If
        If tempCurveArrArr.Size = 0 Then
            Return oCurveArr
        ElseIf tempCurveArrArr.Size = 1 Then
            oCurveArr = tempCurveArrArr(0)
            If UpOrDown = 0 Then
                Dim oplane As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, level_z))
                oCurveArr = GeometryMath.CurveArrToPlane(tempCurveArrArr(0), oplane)
            End If
            ' With a single loop, the boundary and the returned array are the same loop, after
            ' projection when UpOrDown is 0.
            If boundary IsNot Nothing Then
                boundary = oCurveArr
            End If
            Return oCurveArr
        Else
            ' The returned array collects the curves of every loop, while ipole records the index
            ' of the loop with the largest total length. Example: an outer loop of 40 ft and an
            ' opening of 8 ft give ipole = 0, boundary = the outer loop, and 48 ft of curves
            ' returned. Because the test is a strict >, a tie keeps the earlier loop.
            Dim MaxLength As Double = 0
            Dim ipole As Integer = 0
            Dim IID As Integer = 0
            For Each oCA As CurveArray In tempCurveArrArr
                Dim tempLen As Double = 0
                For Each eg As Curve In oCA
                    oCurveArr.Append(eg)
                    tempLen = tempLen + eg.Length
                Next
                If tempLen > MaxLength Then
                    MaxLength = tempLen
                    If boundary IsNot Nothing Then
                        boundary = oCA
                    End If

                    ipole = IID

                End If
                IID = IID + 1
            Next
            ' Every loop except the one at ipole is appended to the caller's collection in order.
            ' Existing entries are kept.
            If oCurveArrArr IsNot Nothing Then
                IID = 0
                For Each oca As CurveArray In tempCurveArrArr
                    If IID = ipole Then
                        IID = IID + 1
                    Else
                        oCurveArrArr.Append(oca)
                        IID = IID + 1
                    End If
                Next
            End If
            ' Both the combined array and the boundary are projected onto the same level plane.
            If UpOrDown = 0 Then
                Dim Plan As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, level_z))
                oCurveArr = GeometryMath.CurveArrToPlane(oCurveArr, Plan)
                If boundary IsNot Nothing Then boundary = GeometryMath.CurveArrToPlane(boundary, Plan)
            End If

        End If
        Return oCurveArr
    End Function
    ''' <summary>
    ''' Like GetPmCurveArrFromFloor, but without ByRef outputs. When there are several loops, the
    ''' result is the first loop left after GetOpeningCurveArrArr has processed the collection.
    ''' </summary>
    Public Shared Function GetWBCurveArrFromFloor(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Autodesk.Revit.DB.Element, Optional UpOrDown As Integer = 0) As Autodesk.Revit.DB.CurveArray
        Dim level_z As Double = 0
        If UpOrDown = 0 Then
            Dim bottomlevel As Autodesk.Revit.DB.Level = RevitElemParamClass.GetElemFloorLevel(doc, elem)
            If bottomlevel IsNot Nothing Then
                level_z = bottomlevel.Elevation
            End If

        End If
        Dim FloorUfaces As List(Of PlanarFace) = GetUFaceFromInstance(doc, app, elem)
        Dim FloorDfaces As List(Of PlanarFace) = GetDFaceFromInstance(doc, app, elem)

        If FloorUfaces.Count = 0 OrElse FloorDfaces.Count = 0 Then
            TaskDialog.Show("提示：", "板（ID：" & elem.Id.ToString & "）为曲面板，无法获取对应数据。")
            Return Nothing
        End If

        Dim UfaceZ As Double = FloorUfaces(0).Evaluate(New UV(0.5, 0.5)).Z         '获取上表面的高程值
        Dim DfaceZ As Double = FloorDfaces(0).Evaluate(New UV(0.5, 0.5)).Z        '获取下表面的高程值
        Dim oCurveArr As CurveArray = New CurveArray
        Dim Facelist As List(Of PlanarFace)
        ' The faces are fetched again using doc.Application, so the app argument only serves the
        ' curved-slab check above.
        If UpOrDown = 1 Then
            Facelist = GetUFaceFromInstance(doc, doc.Application, elem)
        Else
            Facelist = GetDFaceFromInstance(doc, doc.Application, elem)
        End If
        If Facelist.Count = 0 Then
            Return oCurveArr
        End If
        Dim oCurveArrArr As CurveArrArray = New CurveArrArray
        For Each oface As PlanarFace In Facelist
            For Each ega As EdgeArray In oface.EdgeLoops
                Dim ota As CurveArray = New CurveArray
                For Each eg As Edge In ega
                    ota.Append(eg.AsCurve)
                Next
                ' Loops without edges are skipped, so Size counts only loops that carry curves.
                If ota.Size > 0 Then
                    oCurveArrArr.Append(ota)
                End If

            Next
        Next
        If oCurveArrArr.Size = 0 Then
            Return oCurveArr
        ElseIf oCurveArrArr.Size = 1 Then
            oCurveArr = oCurveArrArr(0)
            If UpOrDown = 0 Then
                Dim oplane As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, level_z))
                oCurveArr = GeometryMath.CurveArrToPlane(oCurveArrArr(0), oplane)
            End If
            Return oCurveArr
        ElseIf oCurveArrArr.Size > 1 Then
            Call GetOpeningCurveArrArr(oCurveArrArr)
            ' A Nothing or empty collection after processing yields the empty array, not Nothing.
            If oCurveArrArr Is Nothing OrElse oCurveArrArr.Size = 0 Then
                Return oCurveArr
            End If
            oCurveArr = oCurveArrArr(0)
            If UpOrDown = 0 Then
                Dim oplane As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, level_z))
                oCurveArr = GeometryMath.CurveArrToPlane(oCurveArrArr(0), oplane)
            End If
            Return oCurveArr
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the vertical gap between the first lower and first upper face matches
    ''' WALL_ATTR_WIDTH_PARAM and both faces have matching areas. Missing faces give False.
    ''' </summary>
    Public Shared Function IsStandardWall(ByVal doc As Document, elem As Element) As Boolean
        Dim FloorDfaces As List(Of PlanarFace) = GetDFaceFromInstance(doc, doc.Application, elem)
        Dim FloorUfaces As List(Of PlanarFace) = GetUFaceFromInstance(doc, doc.Application, elem)

        If FloorDfaces.Count = 0 OrElse FloorUfaces.Count = 0 Then Return False
        Dim DoFace As PlanarFace = FloorDfaces(0)
        Dim UpFace As PlanarFace = FloorUfaces(0)
        ' For a horizontal planar face every UV point has the same Z, so UV(0.5, 0.5) only serves
        ' to read the face height.
        Dim UpZ As Double = UpFace.Evaluate(New UV(0.5, 0.5)).Z
        Dim DoZ As Double = DoFace.Evaluate(New UV(0.5, 0.5)).Z
        Dim DValue As Double = Math.Abs(UpZ - DoZ)
        Dim Thick As Double = elem.get_Parameter(BuiltInParameter.WALL_ATTR_WIDTH_PARAM).AsDouble()
        ' Example: faces at Z = 10.5 and Z = 10.0 give DValue = 0.5, which passes when the width
        ' parameter is 0.5 ft and GeometryMath.double_equals also accepts the two areas.
        If GeometryMath.double_equals(DValue, Thick) AndAlso GeometryMath.double_equals(UpFace.Area, DoFace.Area) Then
            Return True
        End If
        Return False


    End Function

    ''' <summary>
    ''' 墙的获取上表面的轮廓线--用作于楼板
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elem"></param>
    ''' <param name="oCurveArrArr"></param>
    Public Shared Function GetCurveArrFromWall(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element, ByRef boundary As CurveArray, Optional ByRef oCurveArrArr As CurveArrArray = Nothing) As CurveArrArray
        ' Deleting the wall and rolling back leaves the model unchanged but returns the ids of the
        ' wall and the elements deleted with it, which is how its profile sketch is found. If a
        ' Transaction cannot be started, for example because one is already open, a SubTransaction
        ' is used instead.
        Dim Tempids As ICollection(Of ElementId) = Nothing
        Try
            Dim t As Transaction = New Transaction(doc, "Delete")
            t.Start()
            Tempids = doc.Delete(elem.Id)
            t.RollBack()
        Catch ex As Exception
            Dim st As SubTransaction = New SubTransaction(doc)
            st.Start()
            Tempids = doc.Delete(elem.Id)
            st.RollBack()
        End Try
        Dim Curvearr As New CurveArrArray
        Dim Ske As Sketch = Nothing
        ' After the rollback the ids resolve to live elements again. If several Sketch elements
        ' appear, the last one wins.
        For Each idd As ElementId In Tempids
            Dim tempelem As Element = doc.GetElement(idd)
            If TypeOf tempelem Is Sketch Then
                Ske = tempelem
            End If
        Next
        ' Without a sketch, a closed outline is built from the location curve and
        ' WALL_HEIGHT_PARAM. Here boundary must already exist, because curves are appended to it.
        If Ske Is Nothing Then
            Dim Locurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(elem)
            Dim HH As Double = elem.get_Parameter(BuiltInParameter.WALL_HEIGHT_PARAM).AsDouble
            Dim Pt1 As XYZ = New XYZ(0, 0, HH)
            Dim C1, C2 As Curve
            Dim Leftcurve As Curve = Nothing
            Dim Rightcurve As Curve = Nothing
            ' Example: a location line from (0,0,0) to (10,0,0) with height 3 gives C1
            ' (0,0,0)→(10,0,0), Leftcurve up to (10,0,3), C2 back to (0,0,3), and Rightcurve down
            ' to the start. This closes the loop.
            If Locurve.GetType Is GetType(Line) Then
                C1 = RevitGeometryLib.GeometryGraphy.CreateLine(Locurve.GetEndPoint(0), Locurve.GetEndPoint(1))
                C2 = RevitGeometryLib.GeometryGraphy.CreateLine(Locurve.GetEndPoint(1) + Pt1, Locurve.GetEndPoint(0) + Pt1)
                Leftcurve = RevitGeometryLib.GeometryGraphy.CreateLine(C1.GetEndPoint(1), C2.GetEndPoint(0))
                Rightcurve = RevitGeometryLib.GeometryGraphy.CreateLine(C2.GetEndPoint(1), C1.GetEndPoint(0))
            ElseIf Locurve.GetType Is GetType(Arc) Then
                Dim CenterPt As XYZ = RevitGeometryLib.GeometryGraphy.GetCenterPtForCurve(Locurve)
                C1 = RevitGeometryLib.GeometryGraphy.CreateArcWithVertex(Locurve.GetEndPoint(0), Locurve.GetEndPoint(1), CenterPt)
                C2 = RevitGeometryLib.GeometryGraphy.CreateArcWithVertex(Locurve.GetEndPoint(1) + Pt1, Locurve.GetEndPoint(0) + Pt1, CenterPt)
                Leftcurve = RevitGeometryLib.GeometryGraphy.CreateLine(C1.GetEndPoint(1), C2.GetEndPoint(0))
                Rightcurve = RevitGeometryLib.GeometryGraphy.CreateLine(C2.GetEndPoint(1), C1.GetEndPoint(0))
            Else
                ' Any other curve type is copied for the bottom edge and translated up by the
                ' height, then reversed for the top edge.
                C1 = Locurve.Clone()
                C2 = Locurve.CreateTransformed(Transform.CreateTranslation(Pt1)).CreateReversed()
                Leftcurve = RevitGeometryLib.GeometryGraphy.CreateLine(C1.GetEndPoint(1), C2.GetEndPoint(0))
                Rightcurve = RevitGeometryLib.GeometryGraphy.CreateLine(C2.GetEndPoint(1), C1.GetEndPoint(0))
            End If
            boundary.Append(C1)
            boundary.Append(Leftcurve)
            boundary.Append(C2)
            boundary.Append(Rightcurve)
            Curvearr.Append(boundary)
            Return Curvearr
        Else
            ' With a sketch, the profile loop with the largest total length becomes boundary.
            ' Curvearr is reset each time a longer loop is found, so it always starts with the
            ' current boundary.
            Dim presentprofileArr As CurveArrArray = Ske.Profile
            Dim tmaxlen As Double = 0
            Dim ipole As Integer = 0
            Dim II As Integer = 0
            For Each pca As CurveArray In presentprofileArr
                Dim tempLen As Double = 0
                For Each pc As Curve In pca
                    tempLen = tempLen + pc.Length
                Next
                If tempLen > tmaxlen Then
                    tmaxlen = tempLen
                    boundary = pca
                    Curvearr.Clear()
                    Curvearr.Append(boundary)
                    ipole = II

                End If
                II = II + 1
            Next
            II = 0
            ' A second pass appends every other loop, in profile order, after the boundary in the
            ' result and also to oCurveArrArr when the caller supplied one.
            For Each pca As CurveArray In presentprofileArr
                If II = ipole Then
                    II = II + 1
                Else
                    If oCurveArrArr IsNot Nothing Then
                        oCurveArrArr.Append(pca)
                    End If

                    Curvearr.Append(pca)
                    II = II + 1
                End If
            Next
            Return Curvearr
        End If
    End Function


End Class
