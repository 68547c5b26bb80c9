' Connects a plumbing fixture's outlet to a chosen drain pipe in a Revit document in one of three
' ways: with plain pipes and elbows, through a P-shaped trap family, or through an S-shaped trap
' family. Each public Add method finds the fixture's outflow connector and locates the drain point
' for it. It rejects drains that lie above the outlet or less than 0.5 below it, and wraps all
' edits in a TransactionGroup that is assimilated into one undo step. The trap variants first call
' their Create…FaInst helper, which loads the trap family if needed, places it above the drain,
' pipes the fixture to its inlet and turns it about a vertical axis. The Add method then runs
' pipes from the trap outlet to the drain, joining through PipeConnectionCommon and falling back
' to an extra elbowed run or a split of the drain with a tee.
Imports System.Diagnostics.Tracing
Imports System.IO

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Plumbing
Imports RaldaZa.AzRevitBase.Common
Imports Comm = RaldaZa.AzRevitBase.Common
Imports Autodesk.Revit.UI


Public Class WYClass
    ''' <summary>
    ''' Builds a vertical pipe from the fixture outlet down to drain height and joins it to the
    ''' drain. When the drop does not land on the drain line, a horizontal leg and an elbow are
    ''' added first. Every change sits in one transaction that is committed only when the final
    ''' MEPCurveElbow join reports success.
    ''' </summary>
    Public Sub AddElbowFaInst(ByVal document As Document, ByVal pip As Pipe, ByVal faInst As FamilyInstance)
        ' TryCast to Line below gives Nothing if the drain's location curve is not a line.
        Dim curve As Curve = TryCast(pip.Location, LocationCurve).Curve
        Dim outConn As Connector = ConnOut(faInst)
        ' ConnOut returns Nothing when the fixture has no connector whose assigned flow direction
        ' is Out, so there is nothing to pipe from.
        If outConn Is Nothing Then
            TaskDialog.Show("提示", "卫浴设备没有出水口，无法连接")
            Return
        End If
        Dim sbPt As XYZ = outConn.Origin

        Dim nearPt As XYZ = Nothing
        ' LineNearbyPt fills nearPt through its last argument; from here on its Z is treated as
        ' the drain height.
        Comm.Common.LineNearbyPt(TryCast(curve, Line), sbPt, nearPt)
        ' Rejects the job when the outlet is below the drain or less than 0.5 above it; e.g.
        ' outlet Z 3.2 over drain Z 2.9 differs by 0.3 and stops here, while drain Z 2.0 gives 1.2
        ' and proceeds.
        If sbPt.Z < nearPt.Z OrElse (sbPt.Z - nearPt.Z) < 0.5 Then
            TaskDialog.Show("提示", "管道高度超出设备高度")
            Return
        End If

        Dim pConn As Connector = Comm.Common.ConnectorByNearbyXYZ(pip, nearPt)
        ' nPt lies straight below the outlet at drain height and is the foot of the vertical drop.
        Dim nPt As New XYZ(sbPt.X, sbPt.Y, nearPt.Z)
        ' The group gathers the inner transaction so that Assimilate turns the whole connection
        ' into one undo entry.
        Using tran As New TransactionGroup(document, "卫浴设备连接")
            tran.Start()
            Using ts As New Transaction(document, "创建管道连接")
                ts.Start()
                Try
                    ' Starts the new pipe at the fixture's outlet connector and ends it at nPt,
                    ' giving the vertical drop.
                    Dim newPip As Pipe = Pipe.Create(document, pip.GetTypeId(), pip.ReferenceLevel.Id, outConn, nPt)
                    ' The connector NoConnector returns serves as the drop's lower end, from which
                    ' the horizontal leg or the join starts.
                    Dim newPipConn As Connector = Comm.Common.NoConnector(newPip)
                    Dim nCureve As Curve = curve.Clone()
                    ' Projecting onto an unbound copy measures the distance from nPt to the
                    ' drain's infinite line, so a drop just past the drain's ends still counts as
                    ' on the line.
                    nCureve.MakeUnbound()
                    Dim cuntPt As IntersectionResult = nCureve.Project(nPt)

                    Dim conh As New PipeConnectionCommon(document)
                    Dim util, hasExpendFlag As Boolean
                    util = False

                    ' More than 0.01 off the line means the drop misses the drain, so a horizontal
                    ' leg is run to the point LineVerticalPt returns before joining.
                    If cuntPt.XYZPoint.DistanceTo(nPt) > 0.01 Then
                        Dim nResult = PointLineClass.LineVerticalPt(TryCast(curve, Line), nPt)
                        Dim newPip2 As Pipe = Pipe.Create(document, pip.GetTypeId(), pip.ReferenceLevel.Id, newPipConn, nResult.Item1)
                        Dim newPip2Conn As Connector = Comm.Common.ConnectorByNearbyXYZ(newPip2, newPipConn.Origin)
                        ' The elbow fitting joins the drop's lower connector to the horizontal
                        ' leg's connector at the same spot.
                        Dim elbow As FamilyInstance = document.Create.NewElbowFitting(newPipConn, newPip2Conn)
                        hasExpendFlag = False

                        ' Only this final join to the drain decides commit or rollback; on failure
                        ' the pipes and elbow created above are discarded with it.
                        util = conh.MEPCurveElbow(newPip2, pip)
                        If util Then
                            ts.Commit()
                        Else
                            ts.RollBack()
                        End If
                    Else
                        ' The drop already lands on the drain line, so it is joined to the drain
                        ' directly.
                        util = conh.MEPCurveElbow(newPip, pip)
                        If util Then ts.Commit() Else ts.RollBack()
                    End If


                Catch ex As Exception
                    ' Checks the status so that a transaction already committed or rolled back
                    ' before the throw is not rolled back again.
                    If ts.GetStatus() = TransactionStatus.Started Then ts.RollBack()
                    TaskDialog.Show("提示", ex.Message)
                End Try
                ' Assimilate runs even after a rollback, merging whatever the group holds into a
                ' single undo step.
                tran.Assimilate()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Connects the fixture through a P-trap, placed and piped first by CreatePFaInst, which
    ''' returns the trap's inlet and outlet connectors through ByRef arguments. Then a short
    ''' horizontal pipe leaves the trap outlet, an elbowed drop reaches drain height, and the drop
    ''' is joined to the drain with fallbacks.
    ''' </summary>
    Public Sub AddPFaInst(document As Document, pip As Pipe, faInst As FamilyInstance)
        Dim curve As Curve = TryCast(pip.Location, LocationCurve).Curve
        Dim outConn As Connector = ConnOut(faInst)
        If outConn Is Nothing Then
            TaskDialog.Show("提示", "卫浴设备没有出水口，无法连接")
            Return
        End If
        Dim sbPt As XYZ = outConn.Origin

        Dim nearPt As XYZ = Nothing
        Comm.Common.LineNearbyPt(TryCast(curve, Line), sbPt, nearPt)
        If sbPt.Z < nearPt.Z OrElse (sbPt.Z - nearPt.Z) < 0.5 Then
            TaskDialog.Show("提示", "管道高度超出设备高度")
            Return
        End If

        Dim pConn As Connector = Comm.Common.ConnectorByNearbyXYZ(pip, nearPt)
        Dim nPt As New XYZ(sbPt.X, sbPt.Y, nearPt.Z)
        Dim pFaInst As FamilyInstance
        Dim pinConn, pOutConn As Connector

        Using tran As New TransactionGroup(document, "卫浴设备连接")
            tran.Start()
            pFaInst = CreatePFaInst(document, nPt, pip, outConn, pinConn, pOutConn)
            ' Returning here skips Assimilate, so the group is disposed unfinished, which in the
            ' Revit API rolls back the family load and trap placement committed inside it.
            If pFaInst Is Nothing Then Return

            Using ts As New Transaction(document, "创建管道连接")
                ts.Start()
                Try
                    ' pxz is the horizontal direction from the trap's inlet axis toward its
                    ' outlet, found by lifting the inlet's X and Y to the outlet's Z before
                    ' subtracting.
                    Dim pxz As XYZ = pOutConn.Origin - New XYZ(pinConn.Origin.X, pinConn.Origin.Y, pOutConn.Origin.Z)
                    ' GetExpendPt receives the outlet origin, that direction and the length
                    ' 0.49212598425196846; the point it returns ends the short horizontal pipe
                    ' leaving the trap.
                    Dim sourcePt As XYZ = Comm.Common.GetExpendPt(pOutConn.Origin, pxz, 0.49212598425196846)
                    Dim newPip As Pipe = Pipe.Create(document, pip.GetTypeId(), pip.ReferenceLevel.Id, pOutConn, sourcePt)
                    Dim StartConn As Connector = Comm.Common.NoConnector(newPip)

                    Dim aConh As New PipeConnectionCommon(document)
                    ' The drop point keeps the horizontal pipe's free end in plan and takes the
                    ' drain's Z.
                    Dim nNearPt As New XYZ(StartConn.Origin.X, StartConn.Origin.Y, nearPt.Z)
                    Dim newPip2 = Pipe.Create(document, pip.GetTypeId(), pip.ReferenceLevel.Id, StartConn, nNearPt)
                    ' pConn2 is the drop's connector at the horizontal pipe's free end, matched by
                    ' location so that the elbow pairs the right ends.
                    Dim pConn2 As Connector = Comm.Common.ConnectorByXYZ(newPip2, StartConn.Origin)
                    Dim elbow2 As FamilyInstance = document.Create.NewElbowFitting(StartConn, pConn2)
                    ' First try: join the drop to the drain with MEPCurveElbow.
                    Dim drainJoined = aConh.MEPCurveElbow(newPip2, pip)
                    If Not drainJoined Then
                        ' Fallback: run from the drop's bottom to newnearPt (equal to nPt, since
                        ' nPt already carries the drain's Z), elbow that corner, and join the new
                        ' pipe to the drain.
                        Try
                            Dim newnearPt As New XYZ(nPt.X, nPt.Y, nearPt.Z)
                            Dim pConn3 As Connector = Comm.Common.ConnectorByNearbyXYZ(newPip2, nNearPt)
                            Dim newPip3 As Pipe = Pipe.Create(document, pip.GetTypeId(), pip.ReferenceLevel.Id, pConn3, newnearPt)
                            Dim pConn4 As Connector = Comm.Common.ConnectorByXYZ(newPip3, pConn3.Origin)
                            Dim elbow3 As FamilyInstance = document.Create.NewElbowFitting(pConn3, pConn4)
                            Dim runElbowed = aConh.MEPCurveElbow(pip, newPip3)
                            If Not runElbowed Then
                                ' If that join fails too, CopyElement with a zero vector
                                ' duplicates the drain in place. The two curves below then shorten
                                ' the original to end at newnearPt and make the copy start there,
                                ' and MEPCurveTee joins the halves and the new pipe.
                                Dim newPip4 As Pipe = CType(document.GetElement(ElementTransformUtils.CopyElement(document, pip.Id, New XYZ(0, 0, 0)).ElementAt(0)), Pipe)
                                Dim ocurve = CType(pip.Location, LocationCurve).Curve
                                Dim ocline = Line.CreateBound(ocurve.GetEndPoint(0), newnearPt)
                                Dim ocline2 = Line.CreateBound(newnearPt, ocurve.GetEndPoint(1))
                                CType(pip.Location, LocationCurve).Curve = ocline
                                CType(newPip4.Location, LocationCurve).Curve = ocline2
                                aConh.MEPCurveTee(pip, newPip4, newPip3)
                            End If
                            ' Reaching here without an exception counts as joined, since
                            ' MEPCurveTee's outcome is not tested; an exception skips this,
                            ' leaving drainJoined False and forcing the rollback below.
                            drainJoined = True
                        Catch ex As Exception
                        End Try
                    End If
                    If drainJoined Then
                        ts.Commit()
                    Else
                        ts.RollBack()
                    End If
                Catch ex As Exception
                    If ts.GetStatus() = TransactionStatus.Started Then ts.RollBack()
                    TaskDialog.Show("提示", ex.Message)
                End Try
            End Using
            tran.Assimilate()
        End Using
    End Sub

    ''' <summary>
    ''' Places the trap in two transactions. The first makes sure the family is loaded and puts an
    ''' instance 1.6404199475065617 above nPt. The second pipes the fixture outlet to the trap inlet
    ''' and rotates the trap about the vertical line through both. The inlet and the other trap
    ''' connector return through uInConn and uOutConn; if any step in the second transaction throws,
    ''' it is rolled back and Nothing is returned.
    ''' </summary>
    Private Function CreatePFaInst(document As Document, nPt As XYZ, p As Pipe, sbConnOut As Connector, ByRef uInConn As Connector, ByRef uOutConn As Connector) As FamilyInstance
        Dim faInst As FamilyInstance = Nothing
        uInConn = Nothing
        uOutConn = Nothing
        Dim symbol As FamilySymbol = Nothing
        Dim sbXZ As XYZ = Nothing
        Using t As New Transaction(document, "加载族")
            t.Start()
            ' The path is built before the lookup but only used when no family named P型管 is found
            ' in the document.
            Dim pPath As String = GetFamilyPPathFile(document)
            Dim pFamily As Family = Nothing
            symbol = LayoutFamily(document, "P型管")
            If symbol Is Nothing Then
                Dim loadOptions As New MyFamilyLoadOptions()
                Dim flag = document.LoadFamily(pPath, loadOptions, pFamily)
            End If
            ' Queried again so that a freshly loaded family is picked up; LayoutFamily also
            ' activates the symbol, which needs this open transaction.
            symbol = LayoutFamily(document, "P型管")
            Dim nz As Double = nPt.Z + 1.6404199475065617
            sbXZ = New XYZ(nPt.X, nPt.Y, nz)
            ' sbXZ, straight above nPt, is the trap's insertion point; UFamily later takes the
            ' connector sitting exactly there as the inlet.
            faInst = document.Create.NewFamilyInstance(sbXZ, symbol, Autodesk.Revit.DB.Structure.StructuralType.UnknownFraming)
            t.Commit()
        End Using

        Dim uconnLine As Line
        Dim uOtherConn As Connector
        Using t As New Transaction(document)
            t.Start("绘制P弯")
            Try
                ' Only a connector lying exactly at the insertion point counts as the inlet. If
                ' there is none, uInConn stays Nothing, Pipe.Create throws, the error is shown and the
                ' trap is left unrotated.
                uInConn = UFamily(faInst, sbXZ, uOutConn)
                Pipe.Create(document, p.GetTypeId(), p.ReferenceLevel.Id, sbConnOut, uInConn)
                uconnLine = Line.CreateBound(sbConnOut.Origin, uInConn.Origin)
                ' Calling UFamily again yields the inlet once more as uElbowConn and fills
                ' uOtherConn with the trap's non-inlet connector.
                Dim uElbowConn = UFamily(faInst, sbXZ, uOtherConn)

                Dim pcurve = TryCast(p.Location, LocationCurve)

                Dim pline = Line.CreateBound(pcurve.Curve.GetEndPoint(0), pcurve.Curve.GetEndPoint(1))
                ' vPt comes from LineVerticalPt on the drain line; hxz below points from it to
                ' nPt.
                Dim vPt As XYZ = Comm.Common.LineVerticalPt(pline, nPt)
                ' vPtxz is the trap's other connector lowered to nPt's height, so vxz compares
                ' only the plan direction of the trap outlet from its axis.
                Dim vPtxz As XYZ = New XYZ(uOtherConn.Origin.X, uOtherConn.Origin.Y, nPt.Z)
                Dim vline As Line = Line.CreateBound(nPt, vPtxz)
                Dim rotateA As Double = 0F
                ' When nPt coincides with vPt there is no plan direction toward the drain, so only
                ' the half-turn test is made.
                If (nPt.IsAlmostEqualTo(vPt, 0.001)) Then
                    Dim vaearptz As XYZ = Nothing
                    Comm.Common.LineNearbyPt(pline, uElbowConn.Origin, vaearptz)
                    ' A half turn is applied when the inlet is closer to the drain point than the
                    ' lowered outlet point is.
                    If vaearptz.DistanceTo(uElbowConn.Origin) < vaearptz.DistanceTo(vPtxz) Then
                        rotateA = Math.PI
                    End If
                Else
                    Dim hline = Line.CreateBound(nPt, vPt)
                    Dim vxz As XYZ = nPt - vPtxz
                    Dim hxz As XYZ = nPt - vPt
                    ' AngleTo gives 0 to π; a sine above 0.01 excludes near-parallel and
                    ' near-opposite directions.
                    Dim vhjijiao As Double = hxz.AngleTo(vxz)
                    If Math.Sin(vhjijiao) > 0.01 Then
                        If Math.Sin(vhjijiao) < 0 Then
                            rotateA = 2 * Math.PI - vhjijiao
                        Else
                            ' The trap is turned by π minus the angle; e.g. an angle of π/3 gives
                            ' 2π/3, and π/2 gives π/2.
                            rotateA = Math.PI - vhjijiao
                        End If

                        ' The trial rotation is checked by turning vline about the vertical at nPt
                        ' and taking the closest points between it and the fixture-to-inlet line.
                        Dim nvcurve = vline.CreateTransformed(Transform.CreateRotationAtPoint(New XYZ(0, 0, 1), rotateA, nPt))
                        Dim intersectPt1 As XYZ = Nothing
                        Dim intersectPt2 As XYZ = Nothing
                        Comm.Common.LineNearbyPt(TryCast(nvcurve, Line), uconnLine, False, intersectPt1, intersectPt2)

                        Dim vrxz As XYZ = intersectPt1 - intersectPt2
                        ' If the gap between those points does not point along hxz, the trial
                        ' turned the wrong way and the sign is flipped.
                        If hxz.AngleTo(vrxz) > 0.01 Then
                            rotateA = -rotateA
                        End If
                        ' intersectPt1 is reused for the drain point found for the inlet, feeding
                        ' the same half-turn test as above.
                        Comm.Common.LineNearbyPt(pline, uElbowConn.Origin, intersectPt1)
                        If intersectPt1.DistanceTo(uElbowConn.Origin) < intersectPt1.DistanceTo(vPtxz) Then
                            rotateA += Math.PI
                        End If
                    Else
                        ' Parallel or opposite directions get no partial turn, only the half-turn
                        ' test.
                        Dim vaearptz As XYZ = Nothing
                        Dim vaearpt As XYZ = Nothing
                        Comm.Common.LineNearbyPt(pline, uElbowConn.Origin, vaearptz)
                        If vaearptz.DistanceTo(uElbowConn.Origin) < vaearptz.DistanceTo(vPtxz) Then
                            rotateA += Math.PI
                        End If
                    End If
                End If
                ' The axis runs from the fixture outlet to the trap inlet; both share nPt's X and
                ' Y, so the turn is about a vertical line.
                ElementTransformUtils.RotateElement(document, faInst.Id, Line.CreateBound(sbConnOut.Origin, uInConn.Origin), rotateA)
            Catch ex As Exception
                t.RollBack()
                TaskDialog.Show("提示", ex.Message)
                Return Nothing
            End Try
            ' Commit runs only when the trap was piped and turned without an exception.
            t.Commit()
        End Using
        Return faInst
    End Function

    ''' <summary>
    ''' Connects the fixture through an S-trap built by CreateSFaInst. A vertical pipe drops from
    ''' the trap outlet to drain height, and a horizontal pipe to nearPt is added if that drop
    ''' misses the drain line. The run is then joined to the drain with the same elbow-then-tee
    ''' fallback as the P-trap path.
    ''' </summary>
    Public Sub AddSFaInst(document As Document, pip As Pipe, faInst As FamilyInstance)

        Dim curve As Curve = TryCast(pip.Location, LocationCurve).Curve
        Dim outConn As Connector = ConnOut(faInst)
        If outConn Is Nothing Then
            TaskDialog.Show("提示", "卫浴设备没有出水口，无法连接")
            Return
        End If
        Dim sbPt As XYZ = outConn.Origin

        Dim nearPt As XYZ = Nothing
        Comm.Common.LineNearbyPt(TryCast(curve, Line), sbPt, nearPt)
        If sbPt.Z < nearPt.Z OrElse (sbPt.Z - nearPt.Z) < 0.5 Then
            TaskDialog.Show("提示", "管道高度超出设备高度")
            Return
        End If

        Dim pConn As Connector = Comm.Common.ConnectorByNearbyXYZ(pip, nearPt)
        Dim nPt As New XYZ(sbPt.X, sbPt.Y, nearPt.Z)
        Dim sFaInst As FamilyInstance
        Dim sInConn, sOutConn As Connector

        Using tran As New TransactionGroup(document, "卫浴设备连接")
            tran.Start()
            sFaInst = CreateSFaInst(document, nPt, pip, outConn, sInConn, sOutConn)
            ' As in the P-trap path, a failed trap leaves the group unassimilated and disposing it
            ' discards the placement.
            If sFaInst Is Nothing Then Return

            Using ts As New Transaction(document, "创建管道连接")
                ts.Start()
                Try
                    ' The drop lands below the trap outlet rather than the fixture outlet, so it
                    ' may be off the drain line.
                    Dim newnearPt As New XYZ(sOutConn.Origin.X, sOutConn.Origin.Y, nearPt.Z)
                    Dim newPip As Pipe = Pipe.Create(document, pip.GetTypeId(), pip.ReferenceLevel.Id, sOutConn, newnearPt)
                    ' newPipConn is the drop's bottom connector, chosen as the one nearest
                    ' newnearPt.
                    Dim newPipConn As Connector = Comm.Common.ConnectorByNearbyXYZ(newPip, newnearPt)
                    Dim nCureve As Curve = curve.Clone()
                    nCureve.MakeUnbound()
                    Dim cuntPt As IntersectionResult = nCureve.Project(newnearPt)

                    Dim conh As New PipeConnectionCommon(document)
                    Dim util1, util2, hasExpendFlag As Boolean
                    util1 = False : util2 = False
                    ' A horizontal pipe is added only when the foot of the drop is off the unbound
                    ' drain line by more than 0.01.
                    If cuntPt.XYZPoint.DistanceTo(newnearPt) > 0.01 Then
                        ' The horizontal pipe runs to nearPt, the drain point found for the
                        ' fixture outlet.
                        Dim newPip2 As Pipe = Pipe.Create(document, pip.GetTypeId(), pip.ReferenceLevel.Id, newPipConn, nearPt)
                        ' util1 records the corner elbow between drop and horizontal pipe; util2
                        ' records the join to the drain.
                        util1 = conh.MEPCurveElbow(newPip, newPip2)

                        util2 = conh.MEPCurveElbow(newPip2, pip)
                        ' MEPCurveElbow is called a second time for the same pair, and that result
                        ' decides whether the fallback runs.
                        Dim util3 = conh.MEPCurveElbow(newPip2, pip)
                        If Not util3 Then
                            Try
                                ' newnearPt2 equals nPt, the point under the fixture outlet at
                                ' drain height; the fallback pipes to it, adds an elbow, and if
                                ' needed splits the drain there with a tee as in AddPFaInst.
                                Dim newnearPt2 As New XYZ(nPt.X, nPt.Y, nearPt.Z)
                                Dim pConn3 As Connector = Comm.Common.ConnectorByNearbyXYZ(newPip2, newnearPt)
                                Dim newPip3 As Pipe = Pipe.Create(document, pip.GetTypeId(), pip.ReferenceLevel.Id, pConn3, newnearPt2)
                                Dim pConn4 As Connector = Comm.Common.ConnectorByXYZ(newPip3, pConn3.Origin)
                                Dim elbow3 As FamilyInstance = document.Create.NewElbowFitting(pConn3, pConn4)
                                Dim runElbowed = conh.MEPCurveElbow(pip, newPip3)
                                If Not runElbowed Then
                                    Dim newPip4 As Pipe = CType(document.GetElement(ElementTransformUtils.CopyElement(document, pip.Id, New XYZ(0, 0, 0)).ElementAt(0)), Pipe)
                                    Dim ocurve = CType(pip.Location, LocationCurve).Curve
                                    Dim ocline = Line.CreateBound(ocurve.GetEndPoint(0), newnearPt2)
                                    Dim ocline2 = Line.CreateBound(newnearPt2, ocurve.GetEndPoint(1))
                                    CType(pip.Location, LocationCurve).Curve = ocline
                                    CType(newPip4.Location, LocationCurve).Curve = ocline2
                                    conh.MEPCurveTee(pip, newPip4, newPip3)
                                End If
                                ' Completing the fallback sets util2; if it throws, util2 keeps
                                ' the result of the first join call.
                                util2 = True
                            Catch ex As Exception
                            End Try
                        End If
                        ' Both the corner elbow and the drain join must hold for the commit.
                        If util1 AndAlso util2 Then
                            ts.Commit()
                        Else
                            ts.RollBack()
                        End If
                    Else
                        ' The drop lands on the drain line, so it is joined directly, and util1
                        ' alone decides the commit.
                        util1 = conh.MEPCurveElbow(newPip, pip)
                        Dim util3 = conh.MEPCurveElbow(newPip, pip)
                        If Not util3 Then
                            Try
                                Dim newnearPt2 As New XYZ(nPt.X, nPt.Y, nearPt.Z)
                                Dim pConn3 As Connector = Comm.Common.ConnectorByNearbyXYZ(newPip, newnearPt)
                                Dim newPip3 As Pipe = Pipe.Create(document, pip.GetTypeId(), pip.ReferenceLevel.Id, pConn3, newnearPt2)
                                Dim pConn4 As Connector = Comm.Common.ConnectorByXYZ(newPip3, pConn3.Origin)
                                Dim elbow3 As FamilyInstance = document.Create.NewElbowFitting(pConn3, pConn4)
                                Dim runElbowed = conh.MEPCurveElbow(pip, newPip3)
                                If Not runElbowed Then
                                    Dim newPip4 As Pipe = CType(document.GetElement(ElementTransformUtils.CopyElement(document, pip.Id, New XYZ(0, 0, 0)).ElementAt(0)), Pipe)
                                    Dim ocurve = CType(pip.Location, LocationCurve).Curve
                                    Dim ocline = Line.CreateBound(ocurve.GetEndPoint(0), newnearPt2)
                                    Dim ocline2 = Line.CreateBound(newnearPt2, ocurve.GetEndPoint(1))
                                    CType(pip.Location, LocationCurve).Curve = ocline
                                    CType(newPip4.Location, LocationCurve).Curve = ocline2
                                    conh.MEPCurveTee(pip, newPip4, newPip3)
                                End If
                                ' As above, completing the fallback without an exception counts as
                                ' joined.
                                util1 = True
                            Catch ex As Exception
                            End Try
                        End If
                        If util1 Then
                            ts.Commit()
                        Else
                            ts.RollBack()
                        End If
                    End If
                Catch ex As Exception
                    If ts.HasStarted Then
                        ts.RollBack()
                    End If
                    TaskDialog.Show("提示", ex.Message)
                End Try
            End Using

            tran.Assimilate()
        End Using
    End Sub

    ''' <summary>
    ''' Same steps as CreatePFaInst for the S-trap family. The only differences are in the rotation
    ''' test, which has no special case for nPt coinciding with vPt and compares the raw angle
    ''' rather than its sine.
    ''' </summary>
    Private Function CreateSFaInst(document As Document, nPt As XYZ, p As Pipe, sbConnOut As Connector, ByRef uInConn As Connector, ByRef uOutConn As Connector) As FamilyInstance
        Dim faInst As FamilyInstance = Nothing
        uInConn = Nothing
        uOutConn = Nothing
        Dim symbol As FamilySymbol = Nothing
        Dim sbXZ As XYZ = Nothing
        Using t As New Transaction(document, "加载族")
            t.Start()
            Dim pPath As String = GetFamilySPathFile(document)
            Dim pFamily As Family = Nothing
            symbol = LayoutFamily(document, "S型管")
            If symbol Is Nothing Then
                Dim loadOptions As New MyFamilyLoadOptions()
                Dim flag = document.LoadFamily(pPath, loadOptions, pFamily)
            End If
            symbol = LayoutFamily(document, "S型管")
            Dim nz As Double = nPt.Z + 1.6404199475065617
            sbXZ = New XYZ(nPt.X, nPt.Y, nz)
            faInst = document.Create.NewFamilyInstance(sbXZ, symbol, Autodesk.Revit.DB.Structure.StructuralType.UnknownFraming)
            t.Commit()
        End Using

        Dim uconnLine As Line
        Dim uOtherConn As Connector
        Using t As New Transaction(document)
            t.Start("绘制S弯")
            Try
                uInConn = UFamily(faInst, sbXZ, uOutConn)
                Pipe.Create(document, p.GetTypeId(), p.ReferenceLevel.Id, sbConnOut, uInConn)
                uconnLine = Line.CreateBound(sbConnOut.Origin, uInConn.Origin)
                Dim uElbowConn = UFamily(faInst, sbXZ, uOtherConn)

                Dim pcurve = TryCast(p.Location, LocationCurve)

                Dim pline = Line.CreateBound(pcurve.Curve.GetEndPoint(0), pcurve.Curve.GetEndPoint(1))
                Dim vPt As XYZ = Comm.Common.LineVerticalPt(pline, nPt)
                Dim vPtxz As XYZ = New XYZ(uOtherConn.Origin.X, uOtherConn.Origin.Y, nPt.Z)
                Dim vline As Line = Line.CreateBound(nPt, vPtxz)
                Dim hline = Line.CreateBound(nPt, vPt)
                Dim vxz As XYZ = nPt - vPtxz
                Dim hxz As XYZ = nPt - vPt
                Dim vhjijiao As Double = hxz.AngleTo(vxz)
                Dim rotateA As Double = 0F
                ' An angle above 0.01 means the trap outlet is not aligned with hxz; e.g. an angle
                ' of π/2 gives rotateA = π/2 before the sign and half-turn checks.
                If vhjijiao > 0.01 Then
                    If Math.Sin(vhjijiao) < 0 Then
                        rotateA = 2 * Math.PI - vhjijiao
                    Else
                        rotateA = Math.PI - vhjijiao
                    End If

                    Dim nvcurve = vline.CreateTransformed(Transform.CreateRotationAtPoint(New XYZ(0, 0, 1), rotateA, nPt))
                    Dim intersectPt1 As XYZ = Nothing
                    Dim intersectPt2 As XYZ = Nothing
                    Comm.Common.LineNearbyPt(TryCast(nvcurve, Line), uconnLine, False, intersectPt1, intersectPt2)

                    Dim vrxz As XYZ = intersectPt1 - intersectPt2
                    If hxz.AngleTo(vrxz) > 0.01 Then
                        rotateA = -rotateA
                    End If
                    Comm.Common.LineNearbyPt(pline, uElbowConn.Origin, intersectPt1)
                    If intersectPt1.DistanceTo(uElbowConn.Origin) < intersectPt1.DistanceTo(vPtxz) Then
                        rotateA += Math.PI
                    End If
                Else
                    ' Aligned within 0.01, so only the half-turn test applies.
                    Dim vaearptz As XYZ = Nothing
                    Dim vaearpt As XYZ = Nothing
                    Comm.Common.LineNearbyPt(pline, uElbowConn.Origin, vaearptz)
                    If vaearptz.DistanceTo(uElbowConn.Origin) < vaearptz.DistanceTo(vPtxz) Then
                        rotateA += Math.PI
                    End If
                End If
                ElementTransformUtils.RotateElement(document, faInst.Id, Line.CreateBound(sbConnOut.Origin, uInConn.Origin), rotateA)
            Catch ex As Exception
                t.RollBack()
                TaskDialog.Show("提示", ex.Message)
                Return Nothing
            End Try
            t.Commit()
        End Using
        Return faInst
    End Function

    ''' <summary>
    ''' Builds the P-trap family path from m_SysPath, the host application's version number and a
    ''' fixed folder and file name; plain concatenation needs m_SysPath to end in a separator.
    ''' </summary>
    Private Function GetFamilyPPathFile(doc As Document) As String
        Dim fPath As String
        fPath = m_SysPath + String.Format("RFA\{0}\管件\P型管.rfa", doc.Application.VersionNumber)
        Return fPath
    End Function

    ''' <summary>
    ''' Same as GetFamilyPPathFile, for the S-trap file.
    ''' </summary>
    Private Function GetFamilySPathFile(doc As Document) As String
        Dim fPath As String
        fPath = m_SysPath + String.Format("RFA\{0}\管件\S型管.rfa", doc.Application.VersionNumber)
        Return fPath
    End Function

    ''' <summary>
    ''' Returns the first connector whose assigned flow direction is Out, or Nothing without a
    ''' connector manager or such a connector; with several outflow connectors, iteration order
    ''' decides.
    ''' </summary>
    Private Function ConnOut(faInt As FamilyInstance) As Connector
        Dim connector As Connector = Nothing
        Dim mng As ConnectorManager = faInt.MEPModel.ConnectorManager
        If Not mng Is Nothing Then
            Dim tmp As ConnectorSetIterator = mng.Connectors.ForwardIterator
            While tmp.MoveNext
                Dim tmpconn As Connector = TryCast(tmp.Current, Connector)
                If tmpconn.AssignedFlowDirection = FlowDirectionType.Out Then
                    connector = tmpconn
                    Exit While
                End If
            End While
        End If
        Return connector
    End Function

    ''' <summary>
    ''' Mirror of ConnOut, returning the first connector whose assigned flow direction is In.
    ''' </summary>
    Private Function ConnIn(faInt As FamilyInstance) As Connector
        Dim connector As Connector = Nothing
        Dim mng As ConnectorManager = faInt.MEPModel.ConnectorManager
        If Not mng Is Nothing Then
            Dim tmp As ConnectorSetIterator = mng.Connectors.ForwardIterator
            While tmp.MoveNext
                Dim tmpconn As Connector = TryCast(tmp.Current, Connector)
                If tmpconn.AssignedFlowDirection = FlowDirectionType.In Then
                    connector = tmpconn
                    Exit While
                End If
            End While
        End If
        Return connector
    End Function

    ''' <summary>
    ''' Collects the types of every family whose name equals familName exactly (case-sensitive) and
    ''' returns the first one activated, or Nothing if none are found. Activate changes the
    ''' document, so callers must have a transaction open.
    ''' </summary>
    Public Function LayoutFamily(document As Document, familName As String) As FamilySymbol
        Dim fCollector As New FilteredElementCollector(document)
        Dim allFaFilyS As IList(Of Element) = fCollector.OfClass(GetType(Family)).ToElements()
        Dim allFaSymbols As New List(Of Element)
        Dim retSymbol As FamilySymbol = Nothing
        For Each ele As Element In allFaFilyS
            Dim tmpFaFamily As Family = CType(ele, Family)
            If tmpFaFamily.Name.Equals(familName) Then
                ' Errors while reading type ids are ignored, so that family simply adds no types.
                Try
                    Dim ids As ICollection(Of ElementId) = tmpFaFamily.GetFamilySymbolIds()
                    For Each id As ElementId In ids
                        Dim elementType As Element = tmpFaFamily.Document.GetElement(id)
                        allFaSymbols.Add(elementType)
                    Next
                Catch ex As Exception

                End Try
            End If
        Next
        If allFaSymbols.Count = 0 Then
            Return retSymbol
        End If
        retSymbol = TryCast(allFaSymbols.Item(0), FamilySymbol)
        retSymbol.Activate()
        Return retSymbol
    End Function

    ''' <summary>
    ''' Splits a fixture's connectors by position: the one whose origin is almost equal to pt is
    ''' returned, and any other is written to otherConn. With more than two connectors, the last one
    ''' visited of each kind wins; both stay Nothing without a connector manager.
    ''' </summary>
    Public Function UFamily(faInt As FamilyInstance, pt As XYZ, ByRef otherConn As Connector) As Connector
        Dim uConn As Connector = Nothing
        otherConn = Nothing
        Dim uMng As ConnectorManager = faInt.MEPModel.ConnectorManager
        If Not uMng Is Nothing Then
            Dim uTmp As ConnectorSetIterator = uMng.Connectors.ForwardIterator
            While uTmp.MoveNext
                Dim tmpconn As Connector = TryCast(uTmp.Current, Connector)
                If tmpconn.Origin.IsAlmostEqualTo(pt) Then
                    uConn = tmpconn
                Else
                    otherConn = tmpconn
                End If
            End While
        End If
        Return uConn
    End Function
End Class
