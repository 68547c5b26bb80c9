' Creates model curves and revision clouds in the active view of the shared doc, sketching on a
' plane taken from the active view's level. LineNewModelLine opens no transaction, so its caller
' must already have one running. DrawNewModelCurve and both DrawCloud overloads start and commit
' their own, so they must be called while no other transaction is open. DrawRevisionCloud places
' one small diamond cloud at each end of a curve through the private DrawCloud, and every cloud
' gets a newly created Revision.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Public Class RevitCommonClass

    ''' <summary>
    ''' 根据CurveArray队列生成线
    ''' </summary>
    ''' <param name="curveary"></param>
    ''' <returns></returns>
    Public Shared Function LineNewModelLine(ByVal curveary As CurveArray) As ModelCurveArray
        ' GenLevel is Nothing for views without an associated level, so the active view must be a
        ' plan view tied to a level.
        Dim level = doc.ActiveView.GenLevel
        Dim Model_Lin As ModelCurveArray = Nothing
        Dim skplane As SketchPlane = Nothing
        ' This implicit conversion throws at run time unless the active view is a ViewPlan.
        Dim actview As ViewPlan = doc.ActiveView
        skplane = SketchPlane.Create(doc, RevitLibIxreVik.RevitVersionClass.GetLevelPlaneReference(level))
        Model_Lin = doc.Create.NewModelCurveArray(curveary, skplane)
        If Model_Lin Is Nothing Then Return Nothing
        Return Model_Lin
    End Function

    Public Shared Function DrawNewModelCurve(curve As Curve) As Element
        Dim curveE As Element = Nothing
        Using tran As New Transaction(doc, "Create modelCurve")
            tran.Start()
            Dim level = doc.ActiveView.GenLevel
            Dim actview As ViewPlan = doc.ActiveView
            Dim skplane As SketchPlane = SketchPlane.Create(doc, RevitLibIxreVik.RevitVersionClass.GetLevelPlaneReference(level))
            curveE = doc.Create.NewModelCurve(curve, skplane)
            tran.Commit()
        End Using
        Return curveE
    End Function


    ''' <summary>
    ''' 绘制修订云线
    ''' </summary>
    ''' <param name="curve">曲线</param>
    ''' <param name="errName">云线批注</param>
    ''' <returns></returns>
    Public Shared Function DrawRevisionCloud(ByVal curve As Curve, Optional ByVal errName As String = Nothing, Optional size As Double = 500) As List(Of RevisionCloud)
        Dim revisionClouds As List(Of RevisionCloud) = New List(Of RevisionCloud)
        ' size is taken in millimetres and turned into Revit's internal feet: the default 500
        ' gives about 1.64 ft, the half-width of each diamond.
        Dim distance As Double = size / 304.8
        Dim level = doc.ActiveView.GenLevel
        Dim elevation As Double = level.Elevation
        Dim startXYZ As XYZ = curve.GetEndPoint(0)
        Dim endXYZ As XYZ = curve.GetEndPoint(1)
        ' The point moves left by distance and drops to the level elevation, because DrawCloud
        ' grows the diamond from its left vertex out to pt.X + 2 * distance. The cloud therefore
        ' ends up centred on the original endpoint: an endpoint at X = 10 ft yields a diamond from
        ' 8.36 to 11.64.
        startXYZ = New XYZ(startXYZ.X - distance, startXYZ.Y, elevation)
        Dim cloudE As RevisionCloud = DrawCloud(errName, distance, startXYZ)
        If (cloudE IsNot Nothing) Then
            revisionClouds.Add(cloudE)
        End If

        endXYZ = New XYZ(endXYZ.X - distance, endXYZ.Y, elevation)
        cloudE = DrawCloud(errName, distance, endXYZ)
        If (cloudE IsNot Nothing) Then
            revisionClouds.Add(cloudE)
        End If
        Return revisionClouds
    End Function
    Private Shared Function DrawCloud(errName As String, distance As Double, pt As XYZ) As Element
        Dim cloudE As Element = Nothing
        Using tan As New Transaction(doc, "create cloud")
            tan.Start()
            Dim line1 As Line = Line.CreateBound(pt, New XYZ(pt.X + distance, pt.Y + distance, pt.Z))
            Dim line2 As Line = Line.CreateBound(New XYZ(pt.X + distance, pt.Y + distance, pt.Z), New XYZ(pt.X + distance * 2, pt.Y, pt.Z))
            Dim line3 As Line = Line.CreateBound(New XYZ(pt.X + distance * 2, pt.Y, pt.Z), New XYZ(pt.X + distance, pt.Y - distance, pt.Z))
            Dim line4 As Line = Line.CreateBound(New XYZ(pt.X + distance, pt.Y - distance, pt.Z), New XYZ(pt.X, pt.Y, pt.Z))
            Dim newRevision As Revision = Revision.Create(doc)
            ' The cloud outline is a closed diamond with left, top, right and bottom vertices,
            ' each one distance from its centre at pt.X + distance.
            cloudE = RevisionCloud.Create(doc, doc.ActiveView, newRevision.Id, New List(Of Curve) From {Line.CreateBound(pt, New XYZ(pt.X + distance, pt.Y + distance, pt.Z)),
                                                               Line.CreateBound(New XYZ(pt.X + distance, pt.Y + distance, pt.Z), New XYZ(pt.X + distance * 2, pt.Y, pt.Z)),
                                                               Line.CreateBound(New XYZ(pt.X + distance * 2, pt.Y, pt.Z), New XYZ(pt.X + distance, pt.Y - distance, pt.Z)),
                                                               Line.CreateBound(New XYZ(pt.X + distance, pt.Y - distance, pt.Z), New XYZ(pt.X, pt.Y, pt.Z))})
            ' The message goes into the instance comments parameter only when one is given and the
            ' parameter exists and is writable; otherwise the cloud is kept without it.
            If cloudE IsNot Nothing AndAlso Not String.IsNullOrEmpty(errName) Then
                Dim commentParam As Parameter = cloudE.Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS)
                If commentParam IsNot Nothing AndAlso Not commentParam.IsReadOnly Then
                    commentParam.Set(errName)
                End If
            End If


            tan.Commit()
        End Using
        Return cloudE
    End Function


    ''' <summary>
    ''' 创建一片云线
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <returns></returns>
    Public Shared Function DrawCloud(curve As Curve) As Element
        Dim cloudE As Element
        Using tan As New Transaction(doc, "create cloud")
            tan.Start()
            Dim newRevision As Revision = Revision.Create(doc)
            ' The given curve alone forms the cloud's sketch, and a fresh Revision is created for
            ' every call.
            cloudE = RevisionCloud.Create(doc, doc.ActiveView, newRevision.Id, New List(Of Curve) From {curve})
            tan.Commit()
        End Using
        Return cloudE
    End Function
End Class
