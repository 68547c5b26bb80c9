' Shared Revit helpers for listing levels, converting between millimetres and feet, selecting and
' zooming to elements, and mapping world-space curves into a 2D view frame. The curve mapping
' builds a local frame from the curves themselves: the longest curve gives one axis and an arc or
' a second curve gives the plane normal. It then composes the inverse of that frame with a frame
' built from the view's right and up vectors. ConvertCurvesToTargetView_bak follows the same steps
' but takes the normal from a CurveLoop built over the list.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Reflection
Imports RevitDevHelper

Public Class PublicBLL
    Public Shared rvtLib As Assembly = Assembly.GetAssembly(GetType(Document))

    ''' <summary>
    ''' 获取所有标高
    ''' </summary>
    Public Shared Function GetLevelList(ByVal doc As Document) As List(Of Element)
        Dim levelCollector = New FilteredElementCollector(doc).OfClass(GetType(Level))
        ' Levels come back ordered by ascending elevation, lowest first, still typed as Element.
        Return levelCollector.OrderBy(Function(l) DirectCast(l, Level).Elevation).ToList
    End Function

    Private Shared Function ConvertCurvesToTargetView_bak(listCurve As List(Of Curve), rightDirection As XYZ, upDirection As XYZ) As List(Of Curve)
        Dim oldTrans As Transform = Transform.Identity
        Dim cl As CurveLoop = CurveLoop.Create(listCurve)
        Dim maxCurve = listCurve.OrderByDescending(Function(c) c.ApproximateLength).FirstOrDefault
        Dim normal As XYZ = (maxCurve.GetEndPoint(1) - maxCurve.GetEndPoint(0)).Normalize
        If Not cl.HasPlane Then
            Dim pln As Plane = VesionHelper.CreateByNormalAndOriginEx(normal, maxCurve.GetEndPoint(0))
            If Math.Abs(normal.Z) > 0.9 Then
                '法线为Z轴
                oldTrans.BasisX = pln.XVec
                oldTrans.BasisY = normal
                oldTrans.BasisZ = -pln.YVec
            Else
                '法线不是Z轴
                oldTrans.BasisX = normal
                oldTrans.BasisY = pln.YVec
                oldTrans.BasisZ = -pln.XVec
            End If
        Else
            '已有面
            Dim zDir = cl.GetPlane.Normal
            Dim xDir = normal.CrossProduct(zDir)
            If Math.Abs(normal.Z) > 0.9 Then
                '法线为Z轴
                '已有平面是XY平面,例如底梁,板，地面，楼梯等,新面法向量和已有平面法向量一致
                oldTrans.BasisX = xDir
                oldTrans.BasisY = normal
                oldTrans.BasisZ = zDir
            Else
                '法线不是Z轴
                '已有平面平行Z轴
                oldTrans.BasisX = normal
                oldTrans.BasisY = -xDir
                oldTrans.BasisZ = zDir
            End If
        End If
        Dim newTrainsfrom As Transform = Transform.Identity
        newTrainsfrom.BasisX = rightDirection
        newTrainsfrom.BasisY = upDirection
        newTrainsfrom.BasisZ = rightDirection.CrossProduct(upDirection)
        Dim listC As New List(Of Curve)
        For Each crv In listCurve
            Dim newCurve = crv.CreateTransformed(newTrainsfrom.Multiply(oldTrans.Inverse))
            listC.Add(newCurve)
        Next
        Return listC
    End Function
    ''' <summary>
    ''' 转化曲线到目标视图
    ''' </summary>
    ''' <param name="listCurve">世界坐标系的Curve</param>
    ''' <param name="rightDirection">目标视图右侧向量,相对世界坐标系</param>
    ''' <param name="upDirection">目标视图上向量,相对世界坐标系</param>
    ''' <returns></returns>
    Public Shared Function ConvertCurvesToTargetView(listCurve As List(Of Curve), rightDirection As XYZ, upDirection As XYZ) As List(Of Curve)
        Dim oldTrans As Transform = Transform.Identity

        ' An empty list leaves maxCurve Nothing, and the next line then throws.
        Dim maxCurve = listCurve.OrderByDescending(Function(c) c.ApproximateLength).FirstOrDefault
        ' The longest curve's start-to-end direction is the main local axis; e.g. a curve from
        ' (0,0,0) to (10,0,0) gives (1,0,0).
        Dim normal As XYZ = (maxCurve.GetEndPoint(1) - maxCurve.GetEndPoint(0)).Normalize
        ' A single straight line defines no plane, so the other two axes come from the XVec and
        ' YVec of the plane VesionHelper builds from normal at the line's start.
        If listCurve.Count = 1 AndAlso TypeOf listCurve(0) Is Line Then
            Dim pln As Plane = VesionHelper.CreateByNormalAndOriginEx(normal, maxCurve.GetEndPoint(0))
            ' An absolute Z above 0.9 puts the direction within about 26 degrees of vertical; it
            ' then becomes Y, mapping to view up, and otherwise X, mapping to view right.
            If Math.Abs(normal.Z) > 0.9 Then
                '法线为Z轴
                oldTrans.BasisX = pln.XVec
                oldTrans.BasisY = normal
                oldTrans.BasisZ = -pln.YVec
            Else
                '法线不是Z轴
                oldTrans.BasisX = normal
                oldTrans.BasisY = pln.YVec
                oldTrans.BasisZ = -pln.XVec
            End If
        Else
            Dim arcNormal As XYZ = Nothing
            ' For several curves, the plane normal comes from the first arc if there is one;
            ' otherwise it comes from the first curve whose midpoint, seen from the longest
            ' curve's start, is off the main axis.
            Dim firstArc = listCurve.FirstOrDefault(Function(c) TypeOf c Is Arc)
            If firstArc IsNot Nothing Then
                Dim a = DirectCast(firstArc, Arc)
                arcNormal = a.Normal
            Else
                For Each crv In listCurve
                    If crv = maxCurve Then Continue For
                    Dim newVec = (crv.Evaluate(0.5, True) - maxCurve.GetEndPoint(0)).Normalize
                    Dim angle = normal.AngleTo(newVec)
                    If angle <> 0 AndAlso Not angle = Math.PI Then
                        Dim crossVec = newVec.CrossProduct(normal).Normalize
                        If Not crossVec.IsAlmostEqualTo(XYZ.Zero) Then
                            arcNormal = crossVec
                            Exit For
                        End If
                    End If
                Next
            End If

            ' When every curve lies along the main axis, no normal is found, so the helper plane's
            ' XVec stands in.
            If arcNormal Is Nothing Then
                Dim pln As Plane = VesionHelper.CreateByNormalAndOriginEx(normal, maxCurve.GetEndPoint(0))
                arcNormal = pln.XVec
            End If
            ' xDir is perpendicular to both normal and arcNormal and serves as the frame's
            ' remaining axis.
            Dim xDir = normal.CrossProduct(arcNormal)
            If Math.Abs(normal.Z) > 0.9 Then
                '法线为Z轴
                '已有平面是XY平面,例如底梁,板，地面，楼梯等,新面法向量和已有平面法向量一致
                oldTrans.BasisX = xDir
                oldTrans.BasisY = normal
                oldTrans.BasisZ = arcNormal
            Else
                '法线不是Z轴
                '已有平面'平行Z轴
                If xDir.Z > 0.1 Then
                    oldTrans.BasisX = normal
                    oldTrans.BasisY = xDir
                    oldTrans.BasisZ = -arcNormal
                ElseIf xDir.Z < -0.1 Then
                    oldTrans.BasisX = normal
                    oldTrans.BasisY = -xDir
                    oldTrans.BasisZ = arcNormal
                Else
                    oldTrans.BasisX = normal
                    oldTrans.BasisY = -xDir
                    oldTrans.BasisZ = arcNormal
                End If

            End If

        End If

        Dim newTrainsfrom As Transform = Transform.Identity
        newTrainsfrom.BasisX = rightDirection
        newTrainsfrom.BasisY = upDirection
        newTrainsfrom.BasisZ = rightDirection.CrossProduct(upDirection)
        Dim listC As New List(Of Curve)
        For Each crv In listCurve
            ' The inverse takes world coordinates into the local frame, and newTrainsfrom places
            ' them in the view frame. Both origins stay at zero, so curves are rotated about the
            ' world origin, not moved. With X=normal, a point 10 ft along the longest curve from
            ' the origin lands at 10 × rightDirection.
            Dim newCurve = crv.CreateTransformed(newTrainsfrom.Multiply(oldTrans.Inverse))
            listC.Add(newCurve)
        Next
        Return listC
    End Function


    Public Shared Function ConvertMmToFeet(ByVal mm As Double) As Double
        ' 304.8 mm per foot, Revit's internal length unit; e.g. 1000 mm gives about 3.281 ft.
        Return mm / 304.8
    End Function
    Public Shared Function ConvertFeetToMm(ByVal feet As Double) As Double
        Return feet * 304.8
    End Function
    Public Shared Sub ShowElements(uiApp As UIApplication, listEleId As List(Of ElementId))
        ' An empty list does nothing; otherwise all ids are selected and the view zooms to the
        ' first one only.
        If listEleId.Count > 0 Then
            Dim sel = uiApp.ActiveUIDocument.Selection
            sel.SetElementIds(listEleId)
            uiApp.ActiveUIDocument.ShowElements(listEleId(0))
        End If

    End Sub
    Public Shared Sub ShowElements(uiApp As UIApplication, listEle As List(Of Element))
        Dim listEleId = New List(Of ElementId)
        For Each ele In listEle
            ' Null or invalid elements, such as deleted ones, are skipped, so the id overload gets
            ' only live ids.
            If ele IsNot Nothing AndAlso ele.IsValidObject Then
                listEleId.Add(ele.Id)
            End If
        Next
        ShowElements(uiApp, listEleId)
    End Sub

End Class
