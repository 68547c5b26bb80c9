' Builds Revit family geometry (lofts, sweeps, swept blends and blends) inside family documents,
' and loads the results into a project. The path-based methods flatten a CurveLoop into a point
' list without repeated points. They then sample that path for tangents and build profiles on
' planes perpendicular to it through RoadCommonClass.CreateProfileLoop. Geometry is created in a
' transaction on the family document. After that, a separate committed transaction on
' PublicModule.doc calls DeleteFamilyBySameName with the target name, and only then does
' RoadCommonClass.LoadFamily load the family under that name. CreateBlend opens no transaction of
' its own, so its caller must hold one on familyDoc.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports StructureUtility.Util
Imports System.IO
Imports RevitStation
Public Class CreateSolidClass
    '创建体量外壳并添加族类型
    Public Shared Function NewTL(app As Autodesk.Revit.ApplicationServices.Application, doc As Document, fDoc As Document) As Document
        Dim dtt As Transaction
        dtt = New Autodesk.Revit.DB.Transaction(fDoc, "Everything")
        dtt.Start()
        ' All three profile planes share this +Z normal and differ only in origin height, so each
        ' loop lies in its own sketch plane.
        Dim normalBase = XYZ.BasisZ
        Dim plane As Plane = RevitLibIxreVik.RevitVersionClass.NewPlane(normalBase, XYZ.Zero)
        Dim sketchPlane1 = SketchPlane.Create(fDoc, plane)

        '创建四边形'
        Dim lines1 As New List(Of Curve)
        lines1.Add(Line.CreateBound(New XYZ(0, 0, 0), New XYZ(0, 10, 0)))
        lines1.Add(Line.CreateBound(New XYZ(0, 10, 0), New XYZ(10, 10, 0)))
        lines1.Add(Line.CreateBound(New XYZ(10, 10, 0), New XYZ(10, 0, 0)))
        lines1.Add(Line.CreateBound(New XYZ(10, 0, 0), New XYZ(0, 0, 0)))
        Dim curveArray1 As New CurveArray
        curveArray1.Append(lines1.Item(0))
        curveArray1.Append(lines1.Item(1))
        curveArray1.Append(lines1.Item(2))
        curveArray1.Append(lines1.Item(3))
        ' Model curves must lie on their sketch plane, and these z=0 lines match sketchPlane1.
        ' NewLoftForm consumes their geometry references, not the Line objects.
        Dim moCurves1 As ModelCurveArray = fDoc.FamilyCreate.NewModelCurveArray(curveArray1, sketchPlane1)
        Dim refArr1 As New ReferenceArray
        For Each moCurve1 As ModelCurve In moCurves1
            refArr1.Append(moCurve1.GeometryCurve.Reference)
        Next
        ' refArrArr holds one ReferenceArray per profile, in loft order from bottom (z=0) to top
        ' (z=20).
        Dim refArrArr As New ReferenceArrayArray
        refArrArr.Append(refArr1)

        Dim lines2 As New List(Of Curve)
        lines2.Add(Line.CreateBound(New XYZ(0, 0, 10), New XYZ(0, 10, 10)))
        lines2.Add(Line.CreateBound(New XYZ(0, 10, 10), New XYZ(10, 10, 10)))
        lines2.Add(Line.CreateBound(New XYZ(10, 10, 10), New XYZ(10, 0, 10)))
        lines2.Add(Line.CreateBound(New XYZ(10, 0, 10), New XYZ(0, 0, 10)))
        Dim curveArray2 As New CurveArray
        curveArray2.Append(lines2.Item(0))
        curveArray2.Append(lines2.Item(1))
        curveArray2.Append(lines2.Item(2))
        curveArray2.Append(lines2.Item(3))
        Dim plane2 = RevitLibIxreVik.RevitVersionClass.NewPlane(normalBase, New XYZ(0, 0, 10))
        Dim sketchPlane2 = SketchPlane.Create(fDoc, plane2)
        Dim moCurves2 As ModelCurveArray = fDoc.FamilyCreate.NewModelCurveArray(curveArray2, sketchPlane2)
        Dim refArr2 As New ReferenceArray
        For Each moCurve2 As ModelCurve In moCurves2
            refArr2.Append(moCurve2.GeometryCurve.Reference)
        Next
        refArrArr.Append(refArr2)


        Dim lines3 As New List(Of Curve)
        lines3.Add(Line.CreateBound(New XYZ(0, 0, 20), New XYZ(0, 5, 20)))
        lines3.Add(Line.CreateBound(New XYZ(0, 5, 20), New XYZ(5, 5, 20)))
        lines3.Add(Line.CreateBound(New XYZ(5, 5, 20), New XYZ(5, 0, 20)))
        lines3.Add(Line.CreateBound(New XYZ(5, 0, 20), New XYZ(0, 0, 20)))
        Dim curveArray3 As New CurveArray
        curveArray3.Append(lines3.Item(0))
        curveArray3.Append(lines3.Item(1))
        curveArray3.Append(lines3.Item(2))
        curveArray3.Append(lines3.Item(3))
        Dim plane3 = RevitLibIxreVik.RevitVersionClass.NewPlane(normalBase, New XYZ(0, 0, 20))
        Dim sketchPlane3 = SketchPlane.Create(fDoc, plane3)
        Dim moCurves3 As ModelCurveArray = fDoc.FamilyCreate.NewModelCurveArray(curveArray3, sketchPlane3)
        Dim refArr3 As New ReferenceArray
        For Each moCurve3 As ModelCurve In moCurves3
            refArr3.Append(moCurve3.GeometryCurve.Reference)
        Next
        refArrArr.Append(refArr3)
        ' True makes the loft a solid rather than a void.
        fDoc.FamilyCreate.NewLoftForm(True, refArrArr)

        '创建族类型
        Dim famMag = fDoc.FamilyManager
        Dim fanTy As FamilyType = famMag.NewType("cs")

        ' Committed before LoadFamily, so the family is loaded with the loft and the "cs" type
        ' already in the document.
        dtt.Commit()

        '载入族
        RoadCommonClass.LoadFamily(fDoc, "体量")
        Return fDoc
    End Function
    ' Named by its base class GenericForm: in this build the Revit API stand-in has no class Form in Autodesk.Revit.DB,
    ' which would take the name Form from Windows Forms in every file that imports that namespace.
    Private Function CreateLoftForm(document As Document) As Autodesk.Revit.DB.GenericForm
        Dim loftForm As Autodesk.Revit.DB.GenericForm = Nothing

        ' Each of the three profiles is an open CurveByPoints through three reference points in a
        ' plane of constant x (0, 50 and 75). Each runs from y=0 to y=100, with its middle point
        ' at y=50 raised to z=10, 30 and 5 respectively.
        Dim referencesPtsArr As New ReferencePointArray
        Dim refArrArr As New ReferenceArrayArray
        Dim refs1 As New ReferenceArray
        Dim refPt As ReferencePoint = Nothing
        Dim pt As XYZ = Nothing
        Dim curve As CurveByPoints = Nothing

        '创建第一个轮廓'
        pt = document.Application.Create.NewXYZ(0, 0, 0)
        refPt = document.FamilyCreate.NewReferencePoint(pt)
        referencesPtsArr.Append(refPt)
        pt = document.Application.Create.NewXYZ(0, 50, 10)
        refPt = document.FamilyCreate.NewReferencePoint(pt)
        referencesPtsArr.Append(refPt)
        pt = document.Application.Create.NewXYZ(0, 100, 0)
        refPt = document.FamilyCreate.NewReferencePoint(pt)
        referencesPtsArr.Append(refPt)
        curve = document.FamilyCreate.NewCurveByPoints(referencesPtsArr)
        refs1.Append(curve.GeometryCurve.Reference)
        refArrArr.Append(refs1)
        ' Clearing the point array and creating a new refs1 lets the next profile start with no
        ' points and no references of its own.
        referencesPtsArr.Clear()
        refs1 = New ReferenceArray

        '创建第二个轮廓'
        pt = document.Application.Create.NewXYZ(50, 0, 0)
        refPt = document.FamilyCreate.NewReferencePoint(pt)
        referencesPtsArr.Append(refPt)
        pt = document.Application.Create.NewXYZ(50, 50, 30)
        refPt = document.FamilyCreate.NewReferencePoint(pt)
        referencesPtsArr.Append(refPt)
        pt = document.Application.Create.NewXYZ(50, 100, 0)
        refPt = document.FamilyCreate.NewReferencePoint(pt)
        referencesPtsArr.Append(refPt)
        curve = document.FamilyCreate.NewCurveByPoints(referencesPtsArr)
        refs1.Append(curve.GeometryCurve.Reference)
        refArrArr.Append(refs1)
        referencesPtsArr.Clear()
        refs1 = New ReferenceArray

        '创建第三个轮廓'
        pt = document.Application.Create.NewXYZ(75, 0, 0)
        refPt = document.FamilyCreate.NewReferencePoint(pt)
        referencesPtsArr.Append(refPt)
        pt = document.Application.Create.NewXYZ(75, 50, 5)
        refPt = document.FamilyCreate.NewReferencePoint(pt)
        referencesPtsArr.Append(refPt)
        pt = document.Application.Create.NewXYZ(75, 100, 0)
        refPt = document.FamilyCreate.NewReferencePoint(pt)
        referencesPtsArr.Append(refPt)
        curve = document.FamilyCreate.NewCurveByPoints(referencesPtsArr)
        refs1.Append(curve.GeometryCurve.Reference)
        refArrArr.Append(refs1)

        Return loftForm
    End Function
    '按照路径法向，偏移到起始点，创建放样族'
    '20230427修改支持自适应放样扭曲'
    Public Shared Sub CreateSweepFamily(familyDoc As Document, curveLoop As CurveLoop, name As String, newloops As List(Of CurveLoop), pathAttachmentParam As Double)
        Using tSolid As New Transaction(familyDoc, "放样")
            tSolid.Start()
            Dim solid As Solid = Nothing


            ' The 0 picks the first curve of curveLoop as the one the profiles attach to, and
            ' pathAttachmentParam is the position on that curve where they sit.
            solid = GeometryCreationUtilities.CreateSweptGeometry(curveLoop, 0, pathAttachmentParam, newloops)
            Dim fr As FreeFormElement = FreeFormElement.Create(familyDoc, solid)
            tSolid.Commit()
        End Using

        '载入族'
        Using dtn As New Autodesk.Revit.DB.Transaction(PublicModule.doc)
            RoadCommonClass.SetFailedHandlerBeforeTransaction(New BrivaLinFailureHandler, dtn)
            dtn.Start("delete family")
            RoadCommonClass.DeleteFamilyBySameName(name & "放样")
            dtn.Commit()
        End Using
        RoadCommonClass.LoadFamily(familyDoc, name & "放样")
    End Sub
    ''' <summary>
    ''' Builds a swept blend in familyDoc. Its path is a CurveByPoints through the deduplicated
    ''' tessellation points of curveLoop, and its single profile sits at the path start,
    ''' perpendicular to the tangent there. The family is then loaded the same way as in
    ''' CreateSweepFamily.
    ''' </summary>
    Private Sub CreateNewSweepFamily(familyDoc As Document, curveLoop As CurveLoop, name As String, Family As Autodesk.Revit.DB.Family, dataCurvesList As List(Of List(Of Curve)))
        Dim newCurves As New List(Of XYZ)
        For i = 0 To curveLoop.Count - 1
            Dim m_curve = curveLoop.ElementAt(i)
            Dim curvePtLst As IList(Of XYZ) = m_curve.Tessellate
            ' ToList evaluates the Where filter before AddRange runs, so each point is tested only
            ' against points from earlier curves. This drops the start point a curve shares with
            ' the previous curve's end. For example, A tessellating to p0,p1,p2 and B to p2,p3
            ' gives p0,p1,p2,p3.
            newCurves.AddRange(curvePtLst.Where(Function(m_xyz) newCurves.Exists(Function(x) RoadCommonClass.IsSameXYZ(x, m_xyz)) = False).ToList)
        Next
        Dim hermiteCurve As Curve = Nothing
        hermiteCurve = HermiteSpline.Create(newCurves, False)
        Using tSolid As New Transaction(familyDoc, "放样")
            tSolid.Start()

            Dim refArr As New ReferenceArray
            Dim pathPts As New ReferencePointArray
            For Each pathPt As XYZ In newCurves
                pathPts.Append(familyDoc.FamilyCreate.NewReferencePoint(pathPt))
            Next
            Dim pathCurve As CurveByPoints = familyDoc.FamilyCreate.NewCurveByPoints(pathPts)
            refArr.Append(pathCurve.GeometryCurve.Reference)
            Dim crv As Curve = pathCurve.GeometryCurve
            ' With True the parameter is normalized, so 0 is the path start. BasisX of the
            ' derivative transform is the first derivative, so the plane built next is
            ' perpendicular to the path there.
            Dim der As XYZ = crv.ComputeDerivatives(0, True).BasisX.Normalize '获取参考点切线方向'
            Dim plane As Plane = RevitLibIxreVik.RevitVersionClass.NewPlane(der, crv.GetEndPoint(0))

            Dim profiles As List(Of CurveLoop) = RoadCommonClass.CreateProfileLoop(plane, dataCurvesList)
            ' Exit Sub here leaves the Using block with the transaction started but not committed.
            ' Disposing it rolls back the reference points and path curve, and nothing is deleted
            ' or loaded.
            If profiles.Count = 0 Then
                Exit Sub
            End If
            Dim profileCurves As New CurveArray
            For Each curveLoop1 As CurveLoop In profiles
                For Each curve1 As Curve In curveLoop1
                    profileCurves.Append(curve1)
                Next
            Next
            ' Holds a single profile: every loop from CreateProfileLoop is flattened into one
            ' CurveArray and then into one ReferenceArray.
            Dim refArrArr1 As New ReferenceArrayArray '放样轮廓'
            Dim profileSketchPlane As SketchPlane = SketchPlane.Create(familyDoc, plane)
            Dim moCurves As ModelCurveArray = familyDoc.FamilyCreate.NewModelCurveArray(profileCurves, profileSketchPlane)

            Dim refArr2 As New ReferenceArray
            For Each moCurve2 As ModelCurve In moCurves
                refArr2.Append(moCurve2.GeometryCurve.Reference)
            Next
            refArrArr1.Append(refArr2)

            familyDoc.FamilyCreate.NewSweptBlendForm(True, refArr, refArrArr1)

            tSolid.Commit()
        End Using

        '载入族'
        Using dtn As New Autodesk.Revit.DB.Transaction(PublicModule.doc)
            RoadCommonClass.SetFailedHandlerBeforeTransaction(New BrivaLinFailureHandler, dtn)
            dtn.Start("delete family")
            RoadCommonClass.DeleteFamilyBySameName(name & "放样")
            dtn.Commit()
        End Using


        RoadCommonClass.LoadFamily(familyDoc, name & "放样")
    End Sub
    '根据origin与path创建平面'
    '创建放样族，path都是端点'
    Public Shared Sub CreateLoftFamily(curveLoop As CurveLoop, dataCurvesList As List(Of List(Of Curve)))
        Dim PlaneProfileDic As New Dictionary(Of Plane, CurveArray)
        Dim newCurves As New List(Of XYZ)
        For i = 0 To curveLoop.Count - 1
            Dim m_curve = curveLoop.ElementAt(i)
            Dim curvePtLst As IList(Of XYZ) = m_curve.Tessellate
            newCurves.AddRange(curvePtLst.Where(Function(m_xyz) newCurves.Exists(Function(x) RoadCommonClass.IsSameXYZ(x, m_xyz)) = False).ToList)
        Next

        Dim hermiteCurve As Curve = Nothing
        hermiteCurve = HermiteSpline.Create(newCurves, False)
        ' num=40 gives a step of 1/40 = 0.025, and since k runs from 0 to 40 inclusive there are
        ' 41 sample positions: 0, 0.025, 0.05 and onward to the end of the spline.
        Dim num As Integer = 40
        Dim piece_pathAttachmentParam = 1 / num '这个参数表示截面在路径中的位置，从0到1，于是我们要将路径等分成很多份，然后在每个等分点处作垂直路径的平面，保存下来避免重复创建。
        Dim current_pathAttachmentParam As Double = 0 '这个参数表示当前截面在路径中的位置，从0开始，然后每次加上piece_pathAttachmentParam，加到1时结束。 
        For k = 0 To num
            Dim crv As Curve = hermiteCurve
            Dim der As XYZ = crv.ComputeDerivatives(current_pathAttachmentParam, True).BasisX.Normalize '获取参考点切线方向'
            Dim ptt = crv.Evaluate(current_pathAttachmentParam, True)

            Dim plane As Plane = RoadCommonClass.CreatePlaneByOriginAndBasis(der, ptt)
            Dim profiles As List(Of CurveLoop) = RoadCommonClass.CreateProfileLoop(plane, dataCurvesList)
            ' For a section with no profiles, the sample is skipped but the parameter still
            ' advances, so later samples keep their even spacing.
            If profiles.Count = 0 Then
                current_pathAttachmentParam += piece_pathAttachmentParam
                Continue For
            End If
            Dim profileCurves As New CurveArray
            For Each curveLoop1 As CurveLoop In profiles
                For Each curve1 As Curve In curveLoop1
                    profileCurves.Append(curve1)
                Next
            Next
            If PlaneProfileDic.ContainsKey(plane) = False Then
                PlaneProfileDic.Add(plane, profileCurves)
            End If
            current_pathAttachmentParam += piece_pathAttachmentParam
        Next
        Dim newFamName As String = "放样"
        ' Starting at 1 pairs entry j-1 with entry j, so n kept sections yield n-1 families and
        ' fewer than two yield none. With all 41 sections kept, j runs from 1 to 40.
        For j = 1 To PlaneProfileDic.Count - 1
            Dim refArrArr As New ReferenceArrayArray '放样轮廓
            Dim preKeyValue As KeyValuePair(Of Plane, CurveArray) = PlaneProfileDic.ElementAt(j - 1)
            Dim prePlane As Plane = preKeyValue.Key

            Dim CurrentKeyValue As KeyValuePair(Of Plane, CurveArray) = PlaneProfileDic.ElementAt(j)
            Dim currentPlane As Plane = CurrentKeyValue.Key

            Dim famTemplateName As String = "自适应公制常规模型"
            ' Each pair gets a fresh document from the "自适应公制常规模型" template.
            Dim famDoc As Document = RoadCommonClass.GetFamilyDocument(famTemplateName)
            Using dtn As New Autodesk.Revit.DB.Transaction(famDoc)
                ' Despite its label, this transaction draws the two profiles on their own sketch
                ' planes in famDoc and lofts a solid between them.
                RoadCommonClass.SetFailedHandlerBeforeTransaction(New BrivaLinFailureHandler, dtn)
                dtn.Start("delete family")
                Dim sketchPlane1 As SketchPlane = SketchPlane.Create(famDoc, prePlane)
                Dim moCurves1 As ModelCurveArray = famDoc.FamilyCreate.NewModelCurveArray(preKeyValue.Value, sketchPlane1)
                Dim refArr1 As New ReferenceArray
                For Each moCurve1 As ModelCurve In moCurves1
                    refArr1.Append(moCurve1.GeometryCurve.Reference)
                Next
                refArrArr.Append(refArr1)

                Dim sketchPlane2 As SketchPlane = SketchPlane.Create(famDoc, currentPlane)
                Dim moCurves2 As ModelCurveArray = famDoc.FamilyCreate.NewModelCurveArray(CurrentKeyValue.Value, sketchPlane2)
                Dim refArr2 As New ReferenceArray
                For Each moCurve2 As ModelCurve In moCurves2
                    refArr2.Append(moCurve2.GeometryCurve.Reference)
                Next
                refArrArr.Append(refArr2)
                famDoc.FamilyCreate.NewLoftForm(True, refArrArr)
                dtn.Commit()
            End Using

            Using dtn As New Autodesk.Revit.DB.Transaction(PublicModule.doc)
                RoadCommonClass.SetFailedHandlerBeforeTransaction(New BrivaLinFailureHandler, dtn)
                dtn.Start("delete family")
                ' The family name is newFamName & "放样" & j; for example, j=3 gives "放样放样3".
                RoadCommonClass.DeleteFamilyBySameName(newFamName & "放样" & j.ToString)
                dtn.Commit()
            End Using
            RoadCommonClass.LoadFamily(famDoc, newFamName & "放样" & j.ToString)
        Next
    End Sub

    ''' <summary>
    ''' Makes a solid blend from baseProfile to topProfile on a sketch plane built from the given
    ''' normal and origin, and returns Nothing when no plane is produced. FamilyCreate calls need an
    ''' open transaction, and none is started here, so the caller must hold one on familyDoc.
    ''' </summary>
    Public Shared Function CreateBlend(familyDoc As Document, sketchPlaneNormal As XYZ, sketchPlaneorigin As XYZ, topProfile As CurveArray, baseProfile As CurveArray) As Blend
        Dim blendPlane As Plane
        blendPlane = Autodesk.Revit.DB.Plane.CreateByNormalAndOrigin(sketchPlaneNormal, sketchPlaneorigin)
        If blendPlane Is Nothing Then
            Return Nothing
        End If
        Dim skPlane As SketchPlane = SketchPlane.Create(familyDoc, blendPlane)
        Dim blend As Blend = familyDoc.FamilyCreate.NewBlend(True, topProfile, baseProfile, skPlane)
        Return blend
    End Function
End Class
