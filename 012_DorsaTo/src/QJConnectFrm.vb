' Joins two to four MEP runs picked by the user with fittings, inside one Revit transaction that
' is committed only when the chosen path reports success. OperationElement picks a path by the
' number of runs picked. Two collinear runs go to ConnectCollinearPipe. Two perpendicular runs are
' split, trimmed or extended and then joined by a tee, cross or elbow, and any other pair goes to
' PipeConnectionCommon.MEPCurveElbow. Three runs try PipeConnectionCommon.MEPCurveTee and then a
' collinear-pair fallback, and four runs go to MEPCurveCross. CreateTeeFitting splits a main run
' around a branch point and passes the pieces to this form's MEPCurveTee, which briefly sets all
' run sizes equal, builds the fitting and then writes the recorded sizes back through
' MEPCurveRollBackInfo.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports PeltaTia
Imports RaldaZa.AzRevitBase.Common
Imports RaldaZa.AzRevitBase.Info
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI.Selection

Public Class QJConnectFrm
    ''' <summary>
    ''' Stays False until FormClosing sets it. It is public so code outside the form can see that
    ''' the form has started closing.
    ''' </summary>
    Public isClose As Boolean = False
    ''' <summary>
    ''' This is the active document from the UIApplication constructor. Every transaction, element
    ''' copy, fitting creation and deletion in this form goes through it.
    ''' </summary>
    Private document As Document
    Private uiDocument As UIDocument
    Private uiApp As UIApplication
    ''' <summary>
    ''' This constructor leaves uiApp, uiDocument and document as Nothing. OperationElement and the
    ''' fitting helpers then have no document to work on, so they need the UIApplication
    ''' constructor.
    ''' </summary>
    Public Sub New()

        ' 此调用是必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub
    ''' <summary>
    ''' The active UI document and its document are captured once, here. Later calls keep using this
    ''' document even if another one becomes active in Revit.
    ''' </summary>
    Public Sub New(ByVal revit As UIApplication)

        ' 此调用是必需的。
        InitializeComponent()
        '' 在 InitializeComponent() 调用之后添加任何初始化。
        uiApp = revit
        uiDocument = revit.ActiveUIDocument
        document = uiDocument.Document
    End Sub
    Private _exEvent As ExternalEvent
    '执行桥架连接
    Public Sub OperationElement()

        ' Flow: box-select runs through QJPipeSelectionFilter, start one transaction, choose a
        ' joining path by how many runs were picked, then commit when isMakeSuccess is True or
        ' show the failure dialog and roll back. Every split, copy and fitting made along the way
        ' lives in that one transaction, so a failed attempt leaves the model as it was before the
        ' pick.
        Dim cableFilter As QJPipeSelectionFilter = New QJPipeSelectionFilter
        Dim uiSel As Autodesk.Revit.UI.Selection.Selection = uiDocument.Selection
        Dim firstElem As Element = Nothing
        Dim secondElem As Element = Nothing
        Dim thirdElem As Element = Nothing
        Dim fourElem As Element = Nothing
        Dim cableElemList As IList(Of Reference) = Nothing

        ' This helper is bound to the same document. It provides the elbow, tee and cross builders
        ' used for the simpler cases below.
        Dim mepCur_Comm As New PipeConnectionCommon(document)
        ' If the user cancels PickObjects, for example with Esc, Revit throws. The empty Catch
        ' then leaves cableElemList as Nothing, so the method ends without opening a transaction.
        Try
            cableElemList = Nothing
            cableElemList = uiSel.PickObjects(ObjectType.Element, cableFilter, "请框要连接的管")
        Catch ex As Exception

        End Try

        ' Nothing here means the pick was cancelled or failed. In that case no transaction is
        ' opened and no dialog is shown.
        If Not cableElemList Is Nothing Then
            Dim isMakeSuccess As Boolean
            ' Every change made below, by this method and by the helpers it calls, belongs to this
            ' one transaction.
            Using trans As Transaction = New Transaction(document, "桥架连接")
                Try
                    isMakeSuccess = False
                    ' If the transaction does not start, nothing is changed and no message is
                    ' shown.
                    If (trans.Start() = TransactionStatus.Started) Then
                        ' For two runs the tests are tried in this order: collinear first, then
                        ' perpendicular, and otherwise a general elbow. A pair that passes the
                        ' collinear test never reaches the perpendicular branch.
                        If cableElemList.Count = 2 Then
                            firstElem = uiDocument.Document.GetElement(cableElemList(0).ElementId)
                            secondElem = uiDocument.Document.GetElement(cableElemList(1).ElementId)

                            ' Each Element is narrowed to MEPCurve here. An element that is not an
                            ' MEPCurve throws, and the Catch at the end of the method shows the
                            ' failure dialog.
                            Dim fistPipe As MEPCurve = firstElem
                            Dim secondPipe As MEPCurve = secondElem
                            Dim fistPiceLine As Curve = CType(fistPipe.Location, LocationCurve).Curve
                            Dim secondLine As Curve = CType(secondPipe.Location, LocationCurve).Curve

                            If PointLineClass.IsLineCollinear(fistPipe, secondPipe, 0.001, 0.01) Then

                                Dim cablefistOnept As XYZ = CType(fistPipe.Location, LocationCurve).Curve.GetEndPoint(0)
                                Dim cablefistOneptOpposite As XYZ = CType(fistPipe.Location, LocationCurve).Curve.GetEndPoint(1)
                                Dim cablesecondOnept As XYZ = CType(secondPipe.Location, LocationCurve).Curve.GetEndPoint(0)
                                Dim cablesecondOnepoptOpposite As XYZ = CType(secondPipe.Location, LocationCurve).Curve.GetEndPoint(1)
                                Dim isfistOneptCloseHitOnept As Boolean
                                Dim tempFristPT1 As XYZ
                                Dim tempFristPT2 As XYZ
                                If cablefistOnept.DistanceTo(cablesecondOnept) < cablefistOneptOpposite.DistanceTo(cablesecondOnept) Then
                                    isfistOneptCloseHitOnept = True
                                    tempFristPT1 = cablefistOnept
                                    tempFristPT2 = cablefistOneptOpposite
                                Else
                                    tempFristPT1 = cablefistOneptOpposite
                                    tempFristPT2 = cablefistOnept
                                End If
                                Dim isSecondOneptCloseHitOnept As Boolean
                                Dim tempSecondPT1 As XYZ
                                Dim tempSecondPT2 As XYZ
                                If cablesecondOnept.DistanceTo(cablefistOnept) < cablesecondOnepoptOpposite.DistanceTo(cablefistOnept) Then
                                    isSecondOneptCloseHitOnept = True
                                    tempSecondPT1 = cablesecondOnept
                                    tempSecondPT2 = cablesecondOnepoptOpposite
                                Else
                                    tempSecondPT1 = cablesecondOnepoptOpposite
                                    tempSecondPT2 = cablesecondOnept
                                End If
                                Dim BasePt As XYZ
                                BasePt = New XYZ(0.5 * (tempFristPT1.X + tempSecondPT1.X),
                                                      0.5 * (tempFristPT1.Y + tempSecondPT1.Y),
                                                      0.5 * (tempFristPT1.Z + tempSecondPT1.Z))

                                ' ConnectCollinearPipe trims both runs to the midpoint of their
                                ' facing ends and joins them with a transition fitting, or merges
                                ' them into the first run. The literal True only fills its ByRef
                                ' slot, so whether the second run was deleted is not read here.
                                isMakeSuccess = ConnectCollinearPipe(fistPipe, secondPipe, BasePt, True)
                            ElseIf PointLineClass.IsLineVertical(fistPipe, secondPipe, 0.01) Then
                                ' For Disjoint, unbound copies give the point where the infinite
                                ' lines meet. The checks below then decide which run must be
                                ' split, extended or trimmed to reach that point.
                                Select Case fistPiceLine.Intersect(secondLine)
                                    Case SetComparisonResult.Disjoint
                                        ' Clones are made so that MakeUnbound never changes the
                                        ' curves stored in the elements' locations.
                                        Dim FitPipeLine As Curve = fistPiceLine.Clone
                                        Dim deletePiceLine As Curve = secondLine.Clone
                                        FitPipeLine.MakeUnbound()
                                        deletePiceLine.MakeUnbound()
                                        Dim Resultom As New IntersectionResultArray
                                        ' Disjoint unbound lines are perpendicular but skew, for
                                        ' example at different heights. No fitting can join them,
                                        ' so the attempt fails and the transaction is rolled back.
                                        Select Case FitPipeLine.Intersect(deletePiceLine, Resultom)
                                            Case SetComparisonResult.Disjoint
                                                isMakeSuccess = False
                                            Case SetComparisonResult.Overlap
                                                ' The single meeting point of the two lines is
                                                ' tested against each real segment. A point on one
                                                ' segment only makes that run the main run of a tee
                                                ' and the other run its branch.
                                                Dim IntersectionPt As XYZ = Resultom.Item(0).XYZPoint
                                                Dim IsFpipeInCutPt As Boolean = PointLineClass.IsXYZInLine(fistPiceLine, IntersectionPt, False)
                                                Dim IsSpipeInCutPt As Boolean = PointLineClass.IsXYZInLine(secondLine, IntersectionPt, False)
                                                If IsFpipeInCutPt = True AndAlso IsSpipeInCutPt = False Then
                                                    isMakeSuccess = CreateTeeFitting(firstElem, secondElem, IntersectionPt)
                                                ElseIf IsFpipeInCutPt = False AndAlso IsSpipeInCutPt = True Then
                                                    isMakeSuccess = CreateTeeFitting(secondElem, firstElem, IntersectionPt)
                                                ElseIf IsFpipeInCutPt = True AndAlso IsSpipeInCutPt = True Then

                                                    ' When the point lies on both segments, each run is
                                                    ' copied in place with zero offset. The original
                                                    ' then keeps the part before the point and the copy
                                                    ' keeps the part after it. Example: run
                                                    ' (0,0,0)-(10,0,0) and point (4,0,0) give
                                                    ' (0,0,0)-(4,0,0) and (4,0,0)-(10,0,0).
                                                    Dim CopyFpipe As Element = document.GetElement(ElementTransformUtils.CopyElement(document, fistPipe.Id, New XYZ(0, 0, 0)).ElementAt(0))
                                                    Dim CopySpipe As Element = document.GetElement(ElementTransformUtils.CopyElement(document, secondPipe.Id, New XYZ(0, 0, 0)).ElementAt(0))

                                                    Dim Line11 As Line = Line.CreateBound(fistPiceLine.GetEndPoint(0), IntersectionPt)
                                                    Dim Line12 As Line = Line.CreateBound(IntersectionPt, fistPiceLine.GetEndPoint(1))
                                                    Dim Line21 As Line = Line.CreateBound(secondLine.GetEndPoint(0), IntersectionPt)
                                                    Dim Line22 As Line = Line.CreateBound(IntersectionPt, secondLine.GetEndPoint(1))
                                                    CType(fistPipe.Location, LocationCurve).Curve = Line11
                                                    CType(CopyFpipe.Location, LocationCurve).Curve = Line12
                                                    CType(secondPipe.Location, LocationCurve).Curve = Line21
                                                    CType(CopySpipe.Location, LocationCurve).Curve = Line22
                                                    ' The cross is built from the two halves of the
                                                    ' first run followed by the two halves of the second
                                                    ' run. TryCast yields Nothing if a copy is not an
                                                    ' MEPCurve.
                                                    isMakeSuccess = mepCur_Comm.MEPCurveCross(fistPipe, TryCast(CopyFpipe, MEPCurve), secondPipe, TryCast(CopySpipe, MEPCurve))


                                                Else
                                                    ' The point lies on neither segment. Each run keeps
                                                    ' its end farther from the point, and its nearer end
                                                    ' moves onto the point. Example: run
                                                    ' (0,0,0)-(10,0,0) and corner (12,0,0): distances 12
                                                    ' and 2, so the run becomes (0,0,0)-(12,0,0).
                                                    Dim newFirstLine As Line
                                                    If IntersectionPt.DistanceTo(fistPiceLine.GetEndPoint(0)) < IntersectionPt.DistanceTo(fistPiceLine.GetEndPoint(1)) Then
                                                        newFirstLine = Line.CreateBound(IntersectionPt, fistPiceLine.GetEndPoint(1))
                                                    Else
                                                        newFirstLine = Line.CreateBound(fistPiceLine.GetEndPoint(0), IntersectionPt)
                                                    End If
                                                    Dim newSecondLine As Line
                                                    If IntersectionPt.DistanceTo(secondLine.GetEndPoint(0)) < IntersectionPt.DistanceTo(secondLine.GetEndPoint(1)) Then
                                                        newSecondLine = Line.CreateBound(IntersectionPt, secondLine.GetEndPoint(1))
                                                    Else
                                                        newSecondLine = Line.CreateBound(secondLine.GetEndPoint(0), IntersectionPt)
                                                    End If
                                                    CType(fistPipe.Location, LocationCurve).Curve = newFirstLine
                                                    CType(secondPipe.Location, LocationCurve).Curve = newSecondLine
                                                    ' With both runs now ending at the corner, the
                                                    ' connectors nearest the corner are passed to
                                                    ' NewElbowFitting.
                                                    Dim firstConnector As Connector = PointLineClass.GetMEPCurveConnectorByCloseXYZ(fistPipe, IntersectionPt, False)
                                                    Dim secondConnector As Connector = PointLineClass.GetMEPCurveConnectorByCloseXYZ(secondPipe, IntersectionPt, False)
                                                    document.Create.NewElbowFitting(firstConnector, secondConnector)
                                                    isMakeSuccess = True
                                                End If

                                        End Select

                                    ' The segments already cross at a point. A second Intersect
                                    ' call with a result array is needed to get that point.
                                    Case SetComparisonResult.Overlap
                                        Dim OverlapPlace As IntersectionResultArray = New IntersectionResultArray
                                        fistPiceLine.Intersect(secondLine, OverlapPlace)
                                        Dim CrossPT As XYZ = OverlapPlace.Item(0).XYZPoint
                                        ' The in-place copy of the first run is converted to
                                        ' CableTray, so this branch runs only when the first run
                                        ' is a cable tray. Any other type throws into the outer
                                        ' Catch.
                                        Dim CabletrayXZ As CableTray = document.GetElement(ElementTransformUtils.CopyElement(document, fistPipe.Id, New XYZ(0, 0, 0)).ElementAt(0))
                                        ' The original run keeps the end nearer the crossing point
                                        ' and the copy takes the rest. Example: run
                                        ' (0,0,0)-(10,0,0) and crossing (8,0,0): the original
                                        ' becomes (10,0,0)-(8,0,0) and the copy (8,0,0)-(0,0,0),
                                        ' so both pieces run in reverse.
                                        If CrossPT.DistanceTo(fistPiceLine.GetEndPoint(0)) < CrossPT.DistanceTo(fistPiceLine.GetEndPoint(1)) Then
                                            Dim fistNewLine As Line = Line.CreateBound(fistPiceLine.GetEndPoint(0), CrossPT)
                                            Dim fistNewLine1 As Line = Line.CreateBound(CrossPT, fistPiceLine.GetEndPoint(1))
                                            CType(fistPipe.Location, LocationCurve).Curve = fistNewLine
                                            CType(CabletrayXZ.Location, LocationCurve).Curve = fistNewLine1
                                        Else
                                            Dim fistNewLine As Line = Line.CreateBound(fistPiceLine.GetEndPoint(1), CrossPT)
                                            Dim fistNewLine1 As Line = Line.CreateBound(CrossPT, fistPiceLine.GetEndPoint(0))
                                            CType(fistPipe.Location, LocationCurve).Curve = fistNewLine
                                            CType(CabletrayXZ.Location, LocationCurve).Curve = fistNewLine1
                                        End If
                                        ' The second run is split the same way, with its own
                                        ' in-place copy. MEPCurveCross then receives the first
                                        ' run's copy, the second run's copy, the first original
                                        ' and the second original, in that order.
                                        If CrossPT.DistanceTo(secondLine.GetEndPoint(0)) < CrossPT.DistanceTo(secondLine.GetEndPoint(1)) Then
                                            Dim secondNewLine As Line = Line.CreateBound(secondLine.GetEndPoint(0), CrossPT)
                                            Dim secondNewLine1 As Line = Line.CreateBound(CrossPT, secondLine.GetEndPoint(1))


                                            Dim CabletrayXX As Element = document.GetElement(ElementTransformUtils.CopyElement(document, secondPipe.Id, New XYZ(0, 0, 0)).ElementAt(0))
                                            CType(secondPipe.Location, LocationCurve).Curve = secondNewLine
                                            CType(CabletrayXX.Location, LocationCurve).Curve = secondNewLine1
                                            isMakeSuccess = mepCur_Comm.MEPCurveCross(CabletrayXZ, TryCast(CabletrayXX, MEPCurve), fistPipe, secondPipe)
                                        Else
                                            Dim secondNewLine As Line = Line.CreateBound(secondLine.GetEndPoint(1), CrossPT)
                                            Dim secondNewLine1 As Line = Line.CreateBound(CrossPT, secondLine.GetEndPoint(0))


                                            Dim CabletrayXX As Element = document.GetElement(ElementTransformUtils.CopyElement(document, secondPipe.Id, New XYZ(0, 0, 0)).ElementAt(0))
                                            CType(secondPipe.Location, LocationCurve).Curve = secondNewLine
                                            CType(CabletrayXX.Location, LocationCurve).Curve = secondNewLine1
                                            isMakeSuccess = mepCur_Comm.MEPCurveCross(CabletrayXZ, TryCast(CabletrayXX, MEPCurve), fistPipe, secondPipe)

                                        End If


                                End Select
                            Else
                                ' The two runs are neither collinear nor perpendicular.
                                ' MEPCurveElbow receives them in the order they were picked.
                                isMakeSuccess = mepCur_Comm.MEPCurveElbow(TryCast(firstElem, MEPCurve), TryCast(secondElem, MEPCurve))
                            End If

                        ElseIf cableElemList.Count = 3 Then
                            ' For three runs, PipeConnectionCommon.MEPCurveTee is tried first.
                            ' Only if it returns False does the search below look for a collinear
                            ' pair to tee onto.
                            firstElem = uiDocument.Document.GetElement(cableElemList(0).ElementId)
                            secondElem = uiDocument.Document.GetElement(cableElemList(1).ElementId)
                            thirdElem = uiDocument.Document.GetElement(cableElemList(2).ElementId)
                            isMakeSuccess = mepCur_Comm.MEPCurveTee(TryCast(firstElem, MEPCurve), TryCast(secondElem, MEPCurve), TryCast(thirdElem, MEPCurve))

                            If isMakeSuccess = False Then
                                Dim tureExistCollinearElem As Boolean = False
                                Dim collinearElem1 As MEPCurve = Nothing
                                Dim collinearElem2 As MEPCurve = Nothing
                                Dim tempElem As MEPCurve = Nothing
                                ' The nested loops look at ordered pairs of distinct picks and
                                ' stop at the first pair whose curves are collinear. The innermost
                                ' loop sets tempElem to the pick that is in neither of that pair's
                                ' two runs; with three picks, that is exactly one run.
                                For Each elemId In cableElemList
                                    Dim tempMepCur As MEPCurve = uiDocument.Document.GetElement(elemId.ElementId)
                                    For Each elemId2 In cableElemList
                                        If elemId.ElementId = elemId2.ElementId Then Continue For
                                        Dim tempMepCur1 As MEPCurve = uiDocument.Document.GetElement(elemId2.ElementId)
                                        ' This overload of IsLineCollinear receives the location
                                        ' curves directly, where the two-run case passed the
                                        ' MEPCurves.
                                        If Not PointLineClass.IsLineCollinear(CType(tempMepCur.Location, LocationCurve).Curve, CType(tempMepCur1.Location, LocationCurve).Curve, 0.001, 0.01) Then Continue For

                                        tureExistCollinearElem = True
                                        collinearElem1 = tempMepCur
                                        collinearElem2 = tempMepCur1

                                        For Each elemId3 In cableElemList
                                            If elemId3.ElementId = elemId.ElementId OrElse elemId2.ElementId = elemId3.ElementId Then Continue For
                                            tempElem = uiDocument.Document.GetElement(elemId3.ElementId)
                                        Next

                                        Exit For
                                    Next
                                    If tureExistCollinearElem Then
                                        Exit For
                                    End If
                                Next

                                ' If no collinear pair exists, isMakeSuccess stays False. The
                                ' shared code after the branches then shows the failure dialog and
                                ' rolls back.
                                If tureExistCollinearElem Then
                                    Dim collinearElemCrv1 As Curve = CType(collinearElem1.Location, LocationCurve).Curve
                                    Dim collinearElemCrv2 As Curve = CType(collinearElem2.Location, LocationCurve).Curve

                                    Dim otherCrv As Curve = CType(tempElem.Location, LocationCurve).Curve

                                    ' Unbound clones of all three curves let the branch line meet
                                    ' the main line even when the branch stops short of it. The
                                    ' elements' own curves are not changed.
                                    Dim repCollinearElemCrv1 As Curve = collinearElemCrv1.Clone()
                                    Dim repCollinearElemCrv2 As Curve = collinearElemCrv2.Clone()
                                    Dim repOther As Curve = otherCrv.Clone()
                                    repCollinearElemCrv1.MakeUnbound()
                                    repCollinearElemCrv2.MakeUnbound()
                                    repOther.MakeUnbound()

                                    Dim resultm1 As New IntersectionResultArray
                                    Dim resultm2 As New IntersectionResultArray
                                    ' The branch line must meet both collinear lines. Since those
                                    ' two lines are the same line, the two meeting points must
                                    ' agree within 0.01 feet, Revit's internal length unit, before
                                    ' a tee is tried.
                                    If repCollinearElemCrv1.Intersect(repOther, resultm1) = SetComparisonResult.Overlap AndAlso repCollinearElemCrv2.Intersect(repOther, resultm2) = SetComparisonResult.Overlap Then
                                        Dim intsectPt1 As XYZ = resultm1(0).XYZPoint
                                        Dim intsectPt2 As XYZ = resultm2(0).XYZPoint

                                        Dim distance1 As Double = intsectPt1.DistanceTo(intsectPt2)
                                        If distance1 < 0.01 Then
                                            Dim boolCollinearResult As Boolean = True
                                            Dim boolExtend As Boolean = False
                                            ' boolExtend enters as False and is set through ByRef.
                                            ' It comes back True when ConnectCollinearPipe merged
                                            ' the second run into collinearElem1 and deleted it.
                                            Me.ConnectCollinearPipe(collinearElem1, collinearElem2, intsectPt1, boolExtend)
                                            ' After a merge only collinearElem1 remains. The tee
                                            ' is made on it only if the merged run contains the
                                            ' meeting point; otherwise isMakeSuccess stays False.
                                            If boolExtend Then
                                                Dim boolIsContainCross As Boolean = PointLineClass.IsXYZInLine(collinearElem1, intsectPt1, False)

                                                If boolIsContainCross Then
                                                    Dim tempDrawCrv1 As Line = Line.CreateBound(otherCrv.GetEndPoint(0), intsectPt1)
                                                    Dim tempDrawCrv2 As Line = Line.CreateBound(otherCrv.GetEndPoint(1), intsectPt1)

                                                    isMakeSuccess = Me.CreateTeeFitting(collinearElem1, tempElem, intsectPt1)
                                                End If
                                            Else
                                                ' No merge happened, so both collinear runs still
                                                ' exist and ConnectCollinearPipe has trimmed them to
                                                ' their shared midpoint. The checks below find which
                                                ' of them the branch line lands on.
                                                Dim boolIsContainCrv1Cross As Boolean = PointLineClass.IsXYZInLine(collinearElem1, intsectPt1, False)

                                                Dim boolIsContainOtherCross As Boolean = PointLineClass.IsXYZInLine(collinearElemCrv2, intsectPt1, False)

                                                ' If the point is on collinearElem1 only, that run
                                                ' is split with the third run as branch. If it is on
                                                ' the second curve only, collinearElem2 is split
                                                ' with the third run as branch.
                                                If boolIsContainCrv1Cross = True AndAlso boolIsContainOtherCross = False Then
                                                    isMakeSuccess = Me.CreateTeeFitting(collinearElem1, tempElem, intsectPt1)
                                                ElseIf boolIsContainCrv1Cross = False AndAlso boolIsContainOtherCross = True Then
                                                    isMakeSuccess = Me.CreateTeeFitting(collinearElem2, tempElem, intsectPt1)
                                                ElseIf boolIsContainCrv1Cross = True AndAlso boolIsContainOtherCross = True Then
                                                End If
                                            End If

                                        End If
                                    End If


                                End If
                            End If
                        ElseIf cableElemList.Count = 4 Then
                            ' For four runs, MEPCurveCross receives them in the order they were
                            ' picked. Any element that is not an MEPCurve reaches it as Nothing.
                            firstElem = uiDocument.Document.GetElement(cableElemList.Item(0).ElementId)
                            secondElem = uiDocument.Document.GetElement(cableElemList.Item(1).ElementId)
                            thirdElem = uiDocument.Document.GetElement(cableElemList.Item(2).ElementId)
                            fourElem = uiDocument.Document.GetElement(cableElemList.Item(3).ElementId)
                            isMakeSuccess = mepCur_Comm.MEPCurveCross(TryCast(firstElem, MEPCurve), TryCast(secondElem, MEPCurve), TryCast(thirdElem, MEPCurve), TryCast(fourElem, MEPCurve))

                        Else
                            ' Any other count shows only this hint. isMakeSuccess is still False,
                            ' so the "生成失败" dialog below also appears and the empty transaction is
                            ' rolled back.
                            TaskDialog.Show("提示", "请选择 2 至 4 根")
                        End If

                        ' Only a True result from the chosen path commits the transaction.
                        ' Otherwise every split, copy and deletion made by the attempt is rolled
                        ' back together.
                        If isMakeSuccess Then
                            trans.Commit()
                        Else
                            TaskDialog.Show("提示", "生成失败")
                            trans.RollBack()
                        End If

                    End If
                Catch ex As Exception
                    ' An exception from any step lands here. Commit is never reached, so the
                    ' transaction ends uncommitted when the Using block disposes it.
                    TaskDialog.Show("提示", "生成失败")
                End Try

            End Using
        End If
    End Sub


    ''' <summary>
    ''' 创建桥架三通
    ''' </summary>
    ''' <param name="cableTray1"></param>
    ''' <param name="cableTray2"></param>
    ''' <param name="incertPt"></param>
    ''' <returns></returns>
    Private Function CreateTeeFitting(ByVal cableTray1 As CableTray, ByVal cableTray2 As CableTray, ByVal incertPt As XYZ) As Boolean
        ' cableTray2 is the branch and cableTray1 the main run; both are converted to CableTray at
        ' the call. The branch is first reshaped to end exactly at incertPt. The main run is then
        ' split there, or trimmed, or left as it is, depending on how close incertPt lies to each
        ' of its ends.
        Dim cable1Curve As Curve = CType(cableTray1.Location, LocationCurve).Curve
        Dim cable2Curve As Curve = CType(cableTray2.Location, LocationCurve).Curve

        Dim extedCable2Line As Line
        ' The branch's end nearer incertPt moves onto it, and its other end stays. Example: branch
        ' (5,3,0)-(5,8,0) and point (5,0,0): distances 3 and 8, so the branch becomes
        ' (5,0,0)-(5,8,0).
        If cable2Curve.GetEndPoint(0).DistanceTo(incertPt) < cable2Curve.GetEndPoint(1).DistanceTo(incertPt) Then
            extedCable2Line = Line.CreateBound(incertPt, cable2Curve.GetEndPoint(1))
        Else
            extedCable2Line = Line.CreateBound(cable2Curve.GetEndPoint(0), incertPt)
        End If

        CType(cableTray2.Location, LocationCurve).Curve = extedCable2Line


        ' Both distances come from cable1Curve, which was read before any change. The main run's
        ' location has not been modified yet at this point.
        Dim cable1Curve_CurveEndDistance As Double = cable1Curve.GetEndPoint(0).DistanceTo(incertPt)
        Dim cable1Curve_CurveEndSDistance As Double = incertPt.DistanceTo(cable1Curve.GetEndPoint(1))

        Dim mepCur_Comm As New PipeConnectionCommon(document)

        ' A point closer than 0.2 feet to the main run's start leaves no room for a start piece.
        ' CreatStartPipe is then Nothing, meaning the run is not split on that side.
        Dim CreatStartPipe As Line
        If cable1Curve_CurveEndDistance < 0.2 Then
            CreatStartPipe = Nothing
        Else
            CreatStartPipe = Line.CreateBound(cable1Curve.GetEndPoint(0), incertPt)
        End If

        ' The four outcomes are as follows. Near both ends returns False. Near the end only
        ' returns an elbow with the main run unchanged. Near the start only trims the run to
        ' incertPt..end and makes an elbow. Near neither splits the run into two pieces for a tee.
        If cable1Curve_CurveEndSDistance < 0.2 Then
            If CreatStartPipe Is Nothing Then
                Return False   '生长管道长度超0.2
            Else
                Return mepCur_Comm.MEPCurveElbow(cableTray1, cableTray2)
            End If
        Else
            ' Example: run (0,0,0)-(10,0,0) and point (0.1,0,0): the start distance is 0.1, under
            ' 0.2, and the end distance is 9.9. The run is trimmed to (0.1,0,0)-(10,0,0) and
            ' joined to the branch by an elbow.
            Dim newReducingCable As Line = Line.CreateBound(incertPt, cable1Curve.GetEndPoint(1))
            If CreatStartPipe Is Nothing Then
                CType(cableTray1.Location, LocationCurve).Curve = newReducingCable
                Return mepCur_Comm.MEPCurveElbow(cableTray1, cableTray2)
            Else
                Dim newDrawCable As Line = Line.CreateBound(incertPt, cable1Curve.GetEndPoint(1))
                ' The in-place copy takes incertPt..end and the original keeps start..incertPt.
                ' Example: point (5,0,0) on run (0,0,0)-(10,0,0) gives (0,0,0)-(5,0,0) and
                ' (5,0,0)-(10,0,0).
                Dim newCableTray1 As CableTray = document.GetElement(ElementTransformUtils.CopyElement(document, cableTray1.Id, New XYZ(0, 0, 0)).ElementAt(0))
                CType(newCableTray1.Location, LocationCurve).Curve = newDrawCable
                CType(cableTray1.Location, LocationCurve).Curve = CreatStartPipe
                ' This calls this form's MEPCurveTee, not the PipeConnectionCommon version. The
                ' two main pieces and the branch are passed in.
                Return MEPCurveTee(cableTray1, newCableTray1, cableTray2)
            End If
        End If

    End Function

    ''' <summary>
    ''' 连接共线管道
    ''' </summary>
    ''' <param name="cableTray1"></param>
    ''' <param name="cableTray2"></param>
    Private Function ConnectCollinearPipe(ByVal cableTray1 As MEPCurve, ByVal cableTray2 As MEPCurve, ByVal incertPt As XYZ, ByRef isDeleltecableTray2 As Boolean)
        ' The "b" copies keep the original endpoints of the first run. The merge fallback at the
        ' end compares against them after the run's location has been replaced.
        Dim cableTrayLine1pt1a As XYZ = CType(cableTray1.Location, LocationCurve).Curve.GetEndPoint(0)
        Dim cableTrayLine1pt1b As XYZ = New XYZ(cableTrayLine1pt1a.X, cableTrayLine1pt1a.Y, cableTrayLine1pt1a.Z)
        Dim cableTrayLine1pt2a As XYZ = CType(cableTray1.Location, LocationCurve).Curve.GetEndPoint(1)
        Dim cableTrayLine1pt2b As XYZ = New XYZ(cableTrayLine1pt2a.X, cableTrayLine1pt2a.Y, cableTrayLine1pt2a.Z)
        Dim cableTrayLine2pt1 As XYZ = CType(cableTray2.Location, LocationCurve).Curve.GetEndPoint(0)
        Dim cableTrayLine2pt2 As XYZ = CType(cableTray2.Location, LocationCurve).Curve.GetEndPoint(1)

        Dim tempLine1pt1 As XYZ   '保存临时第一根线的第一个点
        Dim tempLine1pt2 As XYZ    '保存临时第一根线的第二个点
        Dim tempLine2pt1 As XYZ   '保存临时第二根线的第一个点
        Dim tempLine2pt2 As XYZ    '保存临时第二根线的第二个点

        Dim firstPipeApart As Boolean
        ' The first run's facing end is the one nearer the second run's start point. Example: run1
        ' (0,0,0)-(10,0,0) and run2 (12,0,0)-(20,0,0): distances 12 and 2, so the facing end is
        ' (10,0,0) and firstPipeApart stays False.
        If cableTrayLine1pt1a.DistanceTo(cableTrayLine2pt1) < cableTrayLine1pt2a.DistanceTo(cableTrayLine2pt1) Then
            firstPipeApart = True
            tempLine1pt1 = cableTrayLine1pt1a
            tempLine1pt2 = cableTrayLine1pt2a
        Else
            tempLine1pt1 = cableTrayLine1pt2a
            tempLine1pt2 = cableTrayLine1pt1a
        End If

        Dim SecondPipeApart As Boolean
        ' The second run's facing end is the one nearer the first run's original start. In the
        ' example, (12,0,0) is 12 from (0,0,0) and (20,0,0) is 20 from it, so the facing end is
        ' (12,0,0) and SecondPipeApart is True.
        If cableTrayLine2pt1.DistanceTo(cableTrayLine1pt1a) < cableTrayLine2pt2.DistanceTo(cableTrayLine1pt1a) Then
            SecondPipeApart = True
            tempLine2pt1 = cableTrayLine2pt1
            tempLine2pt2 = cableTrayLine2pt2
        Else
            tempLine2pt1 = cableTrayLine2pt2
            tempLine2pt2 = cableTrayLine2pt1
        End If
        ' The meeting point is the midpoint of the two facing ends. In the example that is
        ' (11,0,0), so run1 becomes (0,0,0)-(11,0,0) and run2 becomes (11,0,0)-(20,0,0).
        Dim newTeeTrayCenterPt As XYZ = New XYZ(0.5 * (tempLine1pt1.X + tempLine2pt1.X),
                                                    0.5 * (tempLine1pt1.Y + tempLine2pt1.Y),
                                                    0.5 * (tempLine1pt1.Z + tempLine2pt1.Z))
        ' The face flags decide whether a run's start or its end moves to the midpoint. Each run
        ' keeps its original direction; only the facing end changes.
        If firstPipeApart Then

            CType(cableTray1.Location, LocationCurve).Curve = Line.CreateBound(newTeeTrayCenterPt, tempLine1pt2)
        Else

            CType(cableTray1.Location, LocationCurve).Curve = Line.CreateBound(cableTrayLine1pt1a, newTeeTrayCenterPt)
        End If
        If SecondPipeApart Then
            CType(cableTray2.Location, LocationCurve).Curve = Line.CreateBound(newTeeTrayCenterPt, tempLine2pt2)
        Else
            CType(cableTray2.Location, LocationCurve).Curve = Line.CreateBound(cableTrayLine2pt1, newTeeTrayCenterPt)
        End If


        Dim FalseBoolean As Boolean = False
        ' Each run's connector nearest the shared midpoint is chosen. The two connectors are then
        ' given to NewTransitionFitting.
        Dim Fconnctor As Connector = PointLineClass.GetMEPCurveConnectorByCloseXYZ(cableTray1, newTeeTrayCenterPt, FalseBoolean)
        Dim Sconnctor As Connector = PointLineClass.GetMEPCurveConnectorByCloseXYZ(cableTray2, newTeeTrayCenterPt, FalseBoolean)
        Dim Elbow As FamilyInstance = document.Create.NewTransitionFitting(Fconnctor, Sconnctor)
        Dim boolresult As Boolean = False
        ' If no transition fitting came back, the first run is stretched across both outer ends
        ' and the second run is deleted. The exact-equality tests keep the first run's direction
        ' when its outer end is its original start or end. In the example, (0,0,0) equals the
        ' original start, so the run becomes (0,0,0)-(20,0,0).
        If Elbow Is Nothing Then
            If cableTrayLine1pt1b.DistanceTo(tempLine1pt2) = 0 Then
                CType(cableTray1.Location, LocationCurve).Curve = Line.CreateBound(tempLine1pt2, tempLine2pt2)
            ElseIf cableTrayLine1pt2b.DistanceTo(tempLine1pt2) = 0 Then
                CType(cableTray1.Location, LocationCurve).Curve = Line.CreateBound(tempLine2pt2, tempLine1pt2)
            Else
                If cableTrayLine1pt1b.DistanceTo(tempLine1pt2) < cableTrayLine1pt1b.DistanceTo(tempLine2pt2) Then
                    CType(cableTray1.Location, LocationCurve).Curve = Line.CreateBound(tempLine1pt2, tempLine2pt2)
                Else
                    CType(cableTray1.Location, LocationCurve).Curve = Line.CreateBound(tempLine2pt2, tempLine1pt2)
                End If
            End If

            document.Delete(cableTray2.Id)
            boolresult = True
            ' The caller reads this ByRef flag to know that cableTray2 no longer exists. Both
            ' outcomes return True.
            isDeleltecableTray2 = True
        Else
            boolresult = True
            isDeleltecableTray2 = False
        End If
        Return boolresult
    End Function
    ''' <summary>
    ''' 在两根风管的公共点处生成Tee型，要求两根水平管成直线，另一个在中央且与前面两根风管垂直。
    ''' </summary>
    ''' <param name="mepCur1">风管1</param>
    ''' <param name="mepCur2">风管2</param>
    ''' <param name="mepCur3">风管3</param>
    Public Function MEPCurveTee(ByVal mepCur1 As MEPCurve, ByVal mepCur2 As MEPCurve, ByVal mepCur3 As MEPCurve) As Boolean
        '定义变量
        Dim result As ResultMessage = Nothing
        ' Flow: pick the collinear pair as the main runs and the third run as the branch, record
        ' their sizes and set them equal, then find connectors and call NewTeeFitting. For a
        ' branch that is not perpendicular, the fitting is built against a temporary virtual run
        ' and then turned to the real angle. The recorded sizes are written back on every exit
        ' path after the size change, except the exits at the connector search and the missing
        ' angle parameter.
        Dim makeSuccess As Boolean = True '生成是否成功
        Dim boolIsCloseHitOnenpt1 As Boolean = False
        Dim boolIsCloseHitOnenpt2 As Boolean = False
        Dim boolIsCloseHitOnenpt3 As Boolean = False
        Dim closeHitOnept1 As XYZ = Nothing
        Dim closeHitOnept2 As XYZ = Nothing
        Dim closeHitOnept3 As XYZ = Nothing
        Dim closeHitOnept4 As XYZ = Nothing
        Dim closeHitOnept5 As XYZ = Nothing
        Dim closeHitOnept6 As XYZ = Nothing
        Dim fCon As Connector = Nothing
        Dim fCon1 As Connector = Nothing
        Dim fCon2 As Connector = Nothing
        Dim cableTrayLine1 As Line = Nothing
        Dim cableTrayLine2 As Line = Nothing
        Dim cableTrayLine3 As Line = Nothing
        Dim mepCur1PipeType As MEPCurve = Nothing
        Dim mepCur2PipeType As MEPCurve = Nothing
        Dim mepCur3PipeType As MEPCurve = Nothing
        Dim virtualMepCur As MEPCurve = Nothing

        Dim paramValueList As New List(Of MEPCurveParameter)
        Dim cableTrayList As New List(Of MEPCurve)
        Dim angValue As Double = 0

        Dim mepCur1Line As Line = PointLineClass.ToLineByMEPCurve(mepCur1)
        Dim mepCur2Line As Line = PointLineClass.ToLineByMEPCurve(mepCur2)
        Dim mepCur3Line As Line = PointLineClass.ToLineByMEPCurve(mepCur3)

        '获取三个风管中共线的两个get_type()
        If PointLineClass.IsLineCollinear(mepCur1Line, mepCur2Line, 1.745329, 0.01) Then
            Dim mepCur2AngMepCur1Value As Double = PointLineClass.GetLineRecentlyPtAngle(mepCur2Line, mepCur3Line)
            Dim mepCur1AngMepCur1Vlaue As Double = PointLineClass.GetLineRecentlyPtAngle(mepCur1Line, mepCur3Line)
            ' Within the main pair, the run with the larger value from GetLineRecentlyPtAngle
            ' against the branch becomes mepCur1PipeType. On a tie, the listed order is kept.
            If mepCur2AngMepCur1Value > mepCur1AngMepCur1Vlaue Then
                mepCur1PipeType = mepCur2
                mepCur2PipeType = mepCur1
            Else
                mepCur1PipeType = mepCur1
                mepCur2PipeType = mepCur2
            End If
            mepCur3PipeType = mepCur3
        ElseIf PointLineClass.IsLineCollinear(mepCur1Line, mepCur3Line, 1.745329, 0.01) Then
            Dim mepCur3AngMepCur1Value As Double = PointLineClass.GetLineRecentlyPtAngle(mepCur3Line, mepCur2Line)
            Dim mepCur1AngMepCur1Vlaue As Double = PointLineClass.GetLineRecentlyPtAngle(mepCur1Line, mepCur2Line)
            If mepCur3AngMepCur1Value > mepCur1AngMepCur1Vlaue Then
                mepCur1PipeType = mepCur3
                mepCur2PipeType = mepCur1
            Else
                mepCur1PipeType = mepCur1
                mepCur2PipeType = mepCur3
            End If
            mepCur3PipeType = mepCur2
        ElseIf PointLineClass.IsLineCollinear(mepCur2Line, mepCur3Line, 1.745329, 0.01) Then
            Dim mepCur3AngMepCur1Value As Double = PointLineClass.GetLineRecentlyPtAngle(mepCur3Line, mepCur1Line)
            Dim mepCur1AngMepCur1Vlaue As Double = PointLineClass.GetLineRecentlyPtAngle(mepCur2Line, mepCur1Line)
            If mepCur3AngMepCur1Value > mepCur1AngMepCur1Vlaue Then
                mepCur1PipeType = mepCur3
                mepCur2PipeType = mepCur2
            Else
                mepCur1PipeType = mepCur2
                mepCur2PipeType = mepCur3
            End If
            mepCur3PipeType = mepCur1
        Else
            result = ResultMessage.FitPipeTypeError
            Return False
        End If
        cableTrayLine1 = PointLineClass.ToLineByMEPCurve(mepCur1PipeType)
        cableTrayLine2 = PointLineClass.ToLineByMEPCurve(mepCur2PipeType)
        cableTrayLine3 = PointLineClass.ToLineByMEPCurve(mepCur3PipeType)

        cableTrayList.Add(mepCur1PipeType)
        cableTrayList.Add(mepCur2PipeType)
        cableTrayList.Add(mepCur3PipeType)

        '只有一根水平风管，保存风管的参数到partameterList中
        Dim PipeTypePatameterName As New List(Of String)
        ' Which size parameters are tracked depends on the first main run's type and, for ducts,
        ' on its section shape. Any other type leaves the list empty, so no sizes are recorded,
        ' changed or restored.
        If TypeOf mepCur1PipeType Is Pipe Then
            PipeTypePatameterName.Add("直径")
        ElseIf TypeOf mepCur1PipeType Is Duct Then
            If ElementCommon.GetElementSectionShape(document, mepCur1PipeType) = "圆形" Then
                PipeTypePatameterName.Add("直径")
            Else
                PipeTypePatameterName.Add("宽度")
                PipeTypePatameterName.Add("高度")
            End If
        ElseIf TypeOf mepCur1PipeType Is CableTray Then
            PipeTypePatameterName.Add("宽度")
            PipeTypePatameterName.Add("高度")
        ElseIf TypeOf mepCur1PipeType Is Conduit Then
            PipeTypePatameterName.Add("直径(公称尺寸)")
        End If
        '查找管道
        Dim tempPartameter As MEPCurveParameter = Nothing
        Dim tempFamiltyParamter As Autodesk.Revit.DB.Parameter = Nothing
        ' Each run's original size values are stored under its ElementId. A name is recorded only
        ' where LookupParameter finds that parameter, and the names are unique, so ParamDic.Add
        ' cannot see a duplicate key.
        For Each tempCableTray In cableTrayList
            tempPartameter = New MEPCurveParameter()
            tempPartameter.ElemId = tempCableTray.Id
            For Each paramName In PipeTypePatameterName
                tempFamiltyParamter = tempCableTray.LookupParameter(paramName)
                If tempFamiltyParamter Is Nothing Then Continue For
                tempPartameter.ParamDic.Add(paramName, tempFamiltyParamter.AsDouble)
            Next
            paramValueList.Add(tempPartameter)
        Next


        ' Unless the first run's category id is -2008000, each named size on all three runs is set
        ' to the largest value recorded for that name, so the tee is built from equal sizes.
        ' MEPCurveRollBackInfo later writes the recorded originals back. Example: widths 0.5, 0.3
        ' and 0.4 all become 0.5 for the fitting, then return to 0.5, 0.3 and 0.4. The maximum is
        ' reset to 0 for each name, so width and height are equalised separately.
        Dim resethorizontalDiameter As Double = 0
        If Not cableTrayList.Item(0).Category.Id.IntegerValue = -2008000 Then
            For Each tempCableTray In cableTrayList
                For Each paramName In PipeTypePatameterName
                    resethorizontalDiameter = 0
                    Dim tempResetNmaeAlongValue = From sa In paramValueList
                                                  Where sa.ParamDic.Keys.Contains(paramName)
                    tempResetNmaeAlongValue.ToList.ForEach(
                    Sub(u)
                        If u.ParamDic(paramName) > resethorizontalDiameter Then
                            resethorizontalDiameter = u.ParamDic(paramName)
                        End If

                    End Sub)
                    tempFamiltyParamter = tempCableTray.LookupParameter(paramName)
                    If tempFamiltyParamter Is Nothing Then Continue For

                    tempFamiltyParamter.Set(resethorizontalDiameter)
                Next
            Next
        End If

        '获取连线后管道的位置
        Try
            '水平管道
            PointLineClass.LineNearbyPt(cableTrayLine3, cableTrayLine1, False, closeHitOnept1, closeHitOnept2)
            ' On each main run, the connector at the point returned by LineNearbyPt against the
            ' branch line is chosen. Any exception during this search returns False at once.
            fCon = PointLineClass.GetMEPCurveConnectorByXYZ(mepCur1PipeType, closeHitOnept1, boolIsCloseHitOnenpt1)

            PointLineClass.LineNearbyPt(cableTrayLine3, cableTrayLine2, False, closeHitOnept3)
            fCon1 = PointLineClass.GetMEPCurveConnectorByXYZ(mepCur2PipeType, closeHitOnept3, boolIsCloseHitOnenpt2)
        Catch ex As Exception
            Return False
        End Try


        '垂直管道
        Dim intPtAngleValue As XYZ = Nothing
        ' A branch that is not perpendicular gets a temporary virtual run from
        ' CreateVirtualMEPCurve, which also sets angValue. A perpendicular branch uses its own
        ' connector nearest the main line, and angValue stays 0.
        If Not PointLineClass.IsLineVertical(cableTrayLine1, cableTrayLine3, 0.01) Then
            'MEPCurve:[EndPoint1]把虚拟管道的端点1在实管2中的最近点[EndPoint2]实管2上的管道端点2转化为[EndPoint2]最近点
            virtualMepCur = CreateVirtualMEPCurve(mepCur1PipeType, mepCur3PipeType, angValue, intPtAngleValue)
            fCon2 = PointLineClass.GetMEPCurveConnectorByXYZ(virtualMepCur, intPtAngleValue, boolIsCloseHitOnenpt3)
        Else

            Dim cableTrayLine3_2 As Line = PointLineClass.ToLineByMEPCurve(mepCur3PipeType)
            PointLineClass.LineNearbyPt(cableTrayLine1, cableTrayLine3_2, False, closeHitOnept4, closeHitOnept5)
            fCon2 = PointLineClass.GetMEPCurveConnectorByXYZ(mepCur3PipeType, closeHitOnept4, boolIsCloseHitOnenpt3)
        End If

        Dim cable As Element = Nothing
        Try
            ' Each Revit exception type listed here maps to a different result code. Any other
            ' exception type propagates to the caller, which is OperationElement or
            ' CreateTeeFitting.
            cable = document.Create.NewTeeFitting(fCon, fCon1, fCon2)
        Catch ex As Autodesk.Revit.Exceptions.ArgumentNullException
            result = ResultMessage.TransCreatTeeFittingError
            makeSuccess = False
        Catch ex As Autodesk.Revit.Exceptions.ArgumentException
            result = ResultMessage.NotNeedMakeTeeFitting
            makeSuccess = False
        Catch ex As Autodesk.Revit.Exceptions.InvalidOperationException

            result = ResultMessage.TransMakeTeeError
            makeSuccess = False
        End Try
        ' Both Nothing outcomes delete the virtual run and restore the recorded sizes before
        ' returning False.
        If cable Is Nothing AndAlso Not makeSuccess Then
            MEPCurveRollBackInfo(cableTrayList, paramValueList, PipeTypePatameterName, virtualMepCur)
            Return False
        ElseIf cable Is Nothing AndAlso makeSuccess Then

            MEPCurveRollBackInfo(cableTrayList, paramValueList, PipeTypePatameterName, virtualMepCur)
            result = ResultMessage.TransMakeTeeError
            Return False
        End If

        ' A non-zero angValue means the tee was built against the perpendicular virtual run. The
        ' fitting must now be turned to the real branch angle and joined to the real branch.
        If Not angValue = 0 Then
            Dim cableTrayFtConValueTypePts As List(Of Connector) = ElementCommon.GetElementsConnectorBunsenList(cable)
            Dim cableTrayFtConValueTypePtList As New List(Of Connector)
            cableTrayFtConValueTypePtList.Add(fCon)
            cableTrayFtConValueTypePtList.Add(fCon1)
            Dim conTypePtDict As New List(Of ContrastConnectorInfo)
            Dim tempContrastReulst As ContrastConnectorInfo
            ' Each fitting connector joined to fCon or fCon1 is stored as a pair. The exact joins
            ' to the main runs can then be broken and restored around the angle change.
            For Each fPt In cableTrayFtConValueTypePts
                For Each fPt1 In cableTrayFtConValueTypePtList
                    If fPt.IsConnectedTo(fPt1) Then
                        tempContrastReulst = New ContrastConnectorInfo()
                        tempContrastReulst.OriginalConnector = fPt
                        tempContrastReulst.ContrastConnector = fPt1
                        conTypePtDict.Add(tempContrastReulst)
                    End If
                Next
            Next
            ' The virtual run is deleted here. The fitting's branch connector is then left
            ' unconnected, which is why it is taken as the first connector GetElementsNoConnector
            ' returns.
            If Not virtualMepCur Is Nothing AndAlso virtualMepCur.IsValidObject Then
                document.Delete(virtualMepCur.Id)
            End If
            '弯头类型连接点
            Dim fPt3 As Connector = ElementCommon.GetElementsNoConnector(cable).Item(0)

            ' The main joins are broken before the angle parameter is set, and they are
            ' reconnected afterwards.
            For Each ptDi In conTypePtDict
                ptDi.OriginalConnector.DisconnectFrom(ptDi.ContrastConnector)
            Next
            Try

                Dim tempFtParamter As Autodesk.Revit.DB.Parameter = cable.LookupParameter("角度")
                If tempFtParamter Is Nothing Then
                    result = ResultMessage.TransBuildParameterError
                    Return False
                Else
                    tempFtParamter.Set(angValue)
                End If

                ' If the line from the main/branch intersection to the free connector does not
                ' follow the branch line, the fitting faces the wrong side. The angle is then
                ' replaced by its supplement, for example 60° becomes 120°.
                Dim tempCableTrayLineInsertZjPt As XYZ = PointLineClass.GetCurveExtendIntersectionPoint(cableTrayLine1, cableTrayLine3)
                Dim tempConnectPtLine As Line = Line.CreateBound(tempCableTrayLineInsertZjPt, fPt3.Origin)
                If Not PointLineClass.IsLineCollinearNoIntersection(tempConnectPtLine, cableTrayLine3, False) Then
                    tempFtParamter.Set(Math.PI - angValue)
                End If


                For Each ptDi In conTypePtDict
                    ptDi.OriginalConnector.ConnectTo(ptDi.ContrastConnector)
                Next

                ' The branch location is read again here. Its connector nearest the main line is
                ' joined to the fitting's branch connector.
                Dim tempCableTrayNewLine3 As Line = PointLineClass.ToLineByMEPCurve(mepCur3PipeType)

                PointLineClass.LineNearbyPt(cableTrayLine1, tempCableTrayNewLine3, False, closeHitOnept5, closeHitOnept6)

                Dim fPt4 As Connector = PointLineClass.GetMEPCurveConnectorByXYZ(mepCur3PipeType, closeHitOnept5, boolIsCloseHitOnenpt3)
                fPt4.ConnectTo(fPt3)
            Catch ex As Exception
                ' On failure the fitting is deleted if it still exists. The sizes are then
                ' restored, and the virtual run is removed if it is still valid.
                If Not cable Is Nothing AndAlso cable.IsValidObject Then
                    document.Delete(cable.Id)
                End If
                MEPCurveRollBackInfo(cableTrayList, paramValueList, PipeTypePatameterName, virtualMepCur)
                result = ResultMessage.TransCreatTeeFittingError
                Return False
            End Try
        End If

        ' On success the virtual run is already deleted, so the call only writes the recorded
        ' original sizes back onto the three runs.
        MEPCurveRollBackInfo(cableTrayList, paramValueList, PipeTypePatameterName, virtualMepCur)
        result = ResultMessage.OK
        Return True
    End Function
    ''' <summary>
    ''' Holds one run's ElementId and its original size values by parameter name.
    ''' MEPCurveRollBackInfo finds the entry by matching ElemId.
    ''' </summary>
    Private Class MEPCurveParameter
        Public Sub New()

        End Sub
        Public ElemId As ElementId = Nothing
        Public ParamDic As New Dictionary(Of String, Double)
    End Class
    ''' <summary>
    ''' Builds a temporary copy of the branch run that leaves the main line at its extended
    ''' intersection with the branch line. The copy is perpendicular to the main line, and angValue
    ''' returns the real branch angle. The end is pt3 = zjPt1 + (cable2Crossto1pt2 −
    ''' cableTheDrawPt2Horizin). Example: main line along X, zjPt1 (5,0,0), cable2Crossto1pt2
    ''' (8,4,0) and GetLineVerticalPt result (8,0,0) give pt3 = (5,4,0).
    ''' </summary>
    Private Function CreateVirtualMEPCurve(ByVal mepCur1 As MEPCurve, ByVal mepCur2 As MEPCurve, ByRef angValue As Double, ByRef zjPt As XYZ) As MEPCurve
        Dim cableTray1toCable2pt1 As XYZ = Nothing
        Dim cable2Crossto1pt1 As XYZ = Nothing
        Dim cableTray1toCable2pt2 As XYZ = Nothing
        Dim cable2Crossto1pt2 As XYZ = Nothing
        Dim tempCableTray1Line As Line = PointLineClass.ToLineByMEPCurve(mepCur1)
        Dim tempCableTray2Line As Line = PointLineClass.ToLineByMEPCurve(mepCur2)
        PointLineClass.LineNearbyPt(tempCableTray2Line, tempCableTray1Line, False, cableTray1toCable2pt1, cableTray1toCable2pt2)
        PointLineClass.LineNearbyPt(tempCableTray1Line, tempCableTray2Line, False, cable2Crossto1pt1, cable2Crossto1pt2)

        Dim zjPt1 As XYZ = PointLineClass.GetCurveExtendIntersectionPoint(tempCableTray1Line, tempCableTray2Line)
        Dim pt1toZjPt1 As XYZ = zjPt1 - cableTray1toCable2pt2
        Dim pt2toZjPt1 As XYZ = zjPt1 - cable2Crossto1pt2

        Dim cableTheDrawPt2Horizin As XYZ = PointLineClass.GetLineVerticalPt(tempCableTray1Line, cable2Crossto1pt2)
        Dim pt1toPt2Horizin As XYZ = zjPt1 - cableTheDrawPt2Horizin
        Dim pt2toPt2Horizin As XYZ = cable2Crossto1pt2 - cableTheDrawPt2Horizin
        Dim pt3 As XYZ = pt1toPt2Horizin.Add(pt2toPt2Horizin) + cableTheDrawPt2Horizin

        ' angValue is the angle at zjPt1 between the two points taken on the lines. MEPCurveTee
        ' later writes it to the fitting's angle parameter.
        angValue = pt1toZjPt1.AngleTo(pt2toZjPt1)
        ' The zero-offset copy of the branch keeps the branch's type and size. The caller owns it
        ' and must delete it, which MEPCurveTee does directly or through MEPCurveRollBackInfo.
        Dim tempCabetray As MEPCurve = TryCast(document.GetElement(ElementTransformUtils.CopyElement(document, mepCur2.Id, New XYZ(0, 0, 0)).ElementAt(0)), MEPCurve)
        Dim newLocationCurve As LocationCurve = TryCast(tempCabetray.Location, LocationCurve)
        newLocationCurve.Curve = Line.CreateBound(zjPt1, pt3)
        zjPt = zjPt1
        Return tempCabetray
    End Function

    ''' <summary>
    ''' 回滚管道 转换前的状态
    ''' </summary>
    ''' <param name="mepCurList"></param>
    ''' <param name="empCurParaList"></param>
    ''' <param name="paraNameList"></param>
    ''' <param name="delElem"></param>
    Private Sub MEPCurveRollBackInfo(ByVal mepCurList As List(Of MEPCurve),
                                     ByVal empCurParaList As List(Of MEPCurveParameter),
                                     ByVal paraNameList As List(Of String),
                                     ByVal delElem As Element)
        ' The temporary element may already have been deleted by MEPCurveTee, so IsValidObject is
        ' checked before deleting it.
        If Not delElem Is Nothing AndAlso delElem.IsValidObject Then
            document.Delete(delElem.Id)
        End If
        Dim tempParameter As MEPCurveParameter = Nothing
        Dim tempFamiltyParameter As Autodesk.Revit.DB.Parameter = Nothing
        Dim reSetMaxValue As Double = 0
        ' For every run and name, the value recorded before the size change is written back. A run
        ' with no record, or a name its element lacks, is skipped. Because a name was recorded
        ' exactly where the parameter was found, ParamDic.Item finds the key whenever
        ' LookupParameter succeeds here.
        For Each mepCur In mepCurList
            Dim tempMepCur As MEPCurve = mepCur
            For Each paraName In paraNameList
                tempParameter = (From sa In empCurParaList
                                Where sa.ElemId = tempMepCur.Id).FirstOrDefault()

                If tempParameter Is Nothing Then
                    Continue For
                End If

                tempFamiltyParameter = tempMepCur.LookupParameter(paraName)
                If tempFamiltyParameter Is Nothing Then Continue For
                reSetMaxValue = tempParameter.ParamDic.Item(paraName)
                tempFamiltyParameter.Set(reSetMaxValue)
            Next
        Next
    End Sub

    Private Sub GDConnectFrm_Load_1(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Besides setting isClose, an Esc keystroke is sent through SimulateKeyboard. If a PickObjects
    ''' prompt is active, Esc cancels it, and OperationElement's empty Catch absorbs the
    ''' cancellation.
    ''' </summary>
    Private Sub GDConnectFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        isClose = True
        SimulateKeyboard.SendESC()
    End Sub

    ''' <summary>
    ''' Pairs a tee fitting connector with the run connector it was joined to. MEPCurveTee uses
    ''' these pairs to disconnect and then reconnect the same joins around the angle change.
    ''' </summary>
    Public Class ContrastConnectorInfo
        Public Property OriginalConnector As Connector
        Public Property ContrastConnector As Connector
        Public Sub New()

        End Sub
    End Class
End Class
