' Chamfers a corner between two pipes in a Revit model, and also serves as the WinForms dialog
' that collects the chamfer distance in millimetres. IsConnFine first uses IsConnElemet to check
' that the two pipes meet at a single elbow-type fitting. It then has GetWTSize measure each end's
' elbow take-up by making a trial chamfer and undoing it, and stores the result in Len.
' ChamferPipe does the real edit: it removes the fitting and joins the two pipes with a diagonal
' copy of p1 and two new elbows. ChamferPipe needs the fitting, the saved diameter text and the
' pipe number that IsConnElemet returns when called with IsSetZJ True. The shared fields Dic,
' IsReturn and IsOnly carry the dialog's result to callers, and each model change runs in its own
' Transaction on m_doc.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports PeltaTia.RevitCommonClass
Imports PeltaTia.PipeElemCommonClass
Imports FuncIxreVik.PubModule

Public Class AZChamferForm
    ''' <summary>
    ''' Starts as True, and only the OK button sets it to False; Button1 and Init set it back to
    ''' True, so after the dialog closes a caller can tell a confirmed distance from a cancel.
    ''' </summary>
    Public Shared IsReturn As Boolean = True
    ''' <summary>
    ''' Text put back into TextBox1 when it loses focus holding an invalid value; TextBox1_Enter
    ''' refreshes it, and IsConnFine overwrites it with the minimum distance it computes.
    ''' </summary>
    Public OldValue As String = "500"
    ''' <summary>
    ''' Set by the two radio buttons: True while RadioButton2 is checked and False for RadioButton1;
    ''' Init selects RadioButton2.
    ''' </summary>
    Public Shared IsOnly As Boolean = True
    ''' <summary>
    ''' Chamfer distance in millimetres, shared by all instances; it is written from TextBox1 on OK
    ''' and read by ChamferPipe, GetWTSize and IsConnFine.
    ''' </summary>
    Public Shared Dic As Double = 500.0
    Dim _exEvent As Autodesk.Revit.UI.ExternalEvent
    Dim _pipeConnectionCommon As RaldaZa.AzRevitBase.Common.PipeConnectionCommon
    ''' <summary>
    ''' Elbow take-up per end in millimetres, measured by GetWTSize through IsConnFine; ChamferPipe
    ''' subtracts it from Dic, and zero means the measurement failed.
    ''' </summary>
    Public Len As Double = 0

    ''' <summary>
    ''' Restores the defaults before the form is shown: a 500 mm distance, the not-confirmed state
    ''' and RadioButton2 selected.
    ''' </summary>
    Public Sub Init()

        Dic = 500.0
        TextBox1.Text = Dic
        IsReturn = True
        IsOnly = True
        RadioButton2.Checked = True
    End Sub
    ''' <summary>
    ''' Looks for one fitting that joins pipes p1 and p2. The fitting must appear in both pipes'
    ''' connection walks, have category id -2008049, carry a nominal radius parameter, and be an
    ''' elbow when it has a MechanicalFitting model. Returns True only when such a fitting is found
    ''' and its transaction commits. The found fitting goes out through connEle, which is left
    ''' unassigned when nothing matches, and messages appear only when IsShow is set.
    ''' </summary>
    Public Function IsConnElemet(ByRef p1 As Autodesk.Revit.DB.Element, ByRef p2 As Autodesk.Revit.DB.Element, ByRef connEle As Autodesk.Revit.DB.Element, ByRef minZJ As String, ByRef pipeMinZJ As Integer, Optional IsShow As Boolean = True, Optional IsSetZJ As Boolean = False) As Boolean
        Dim IsSuccess As Boolean = False
        Dim pipeConnEleList As New List(Of Element)
        pipeConnEleList = GetConneElemList(p1)
        Dim p1ZJ As Parameter = p1.Parameter(BuiltInParameter.RBS_PIPE_DIAMETER_PARAM)
        Dim p2ZJ As Parameter = p2.Parameter(BuiltInParameter.RBS_PIPE_DIAMETER_PARAM)
        Dim p1Dia As Double = p1ZJ.AsDouble
        Dim p2Dia As Double = p2ZJ.AsDouble

        Dim lcurve As MEPCurve = TryCast(p1, MEPCurve)
        Dim lc1 As LocationCurve = TryCast(lcurve.Location, LocationCurve)
        Dim lcurve2 As MEPCurve = TryCast(p2, MEPCurve)
        Dim lc2 As LocationCurve = TryCast(lcurve2.Location, LocationCurve)

        Dim c1 = lc1.Curve
        Dim c2 = lc2.Curve
        c1.MakeUnbound()
        c2.MakeUnbound()
        ' The unbounded lines are intersected so that collinear pipes give
        ' SetComparisonResult.Equal, which is checked near the end to refuse a chamfer on a
        ' straight run.
        Dim m1 = c1.Intersect(c2)
#Region "过滤第一个"
        ' Each list holds the elements up to three connection hops from one pipe, walked without
        ' passing through the other pipe, so an element found in both lists lies between them.
        Dim p1Filter As List(Of Element) = PipeToPipe(p1, p2)
        Dim p2Filter As List(Of Element) = PipeToPipe(p2, p1)
        Dim IsSel As Boolean = False
        For Each e1 As Element In p1Filter
            For Each e2 As Element In p2Filter
                If e1.Id = e2.Id Then
                    IsSel = True
                    ' The first pass accepts only fittings that expose a single '公称半径' (nominal
                    ' radius) parameter.
                    If e1.Category.Id.IntegerValue = -2008049 Then
                        If GetElemParameter(e1, "公称半径") IsNot Nothing Then
                            Dim fam As FamilyInstance = CType(e1, FamilyInstance)
                            Dim mechanical As MechanicalFitting = TryCast(fam.MEPModel, MechanicalFitting)
                            If mechanical IsNot Nothing Then
                                ' Continue For moves on to the next e2 only, so a matching
                                ' non-elbow such as a tee is skipped and the search goes on.
                                If Not mechanical.PartType = PartType.Elbow Then
                                    Continue For
                                End If
                            End If
                            connEle = e1
                            Exit For
                        End If
                    End If
                End If
            Next
            If connEle IsNot Nothing Then
                Exit For
            End If
        Next
#End Region
#Region "过滤第二个"
        ' The second pass runs only when the first found nothing, and it accepts fittings that
        ' have both '公称半径 1' and '公称半径 2'.
        If connEle Is Nothing Then
            For Each e1 As Element In p1Filter
                For Each e2 As Element In p2Filter
                    If e1.Id = e2.Id Then
                        IsSel = True
                        If e1.Category.Id.IntegerValue = -2008049 Then
                            If Not GetElemParameter(e1, "公称半径 1") Is Nothing AndAlso Not GetElemParameter(e1, "公称半径 2") Is Nothing Then

                                Dim mechanical As MechanicalFitting = TryCast((CType(e1, FamilyInstance)).MEPModel, MechanicalFitting)
                                If mechanical IsNot Nothing Then
                                    If Not mechanical.PartType = PartType.Elbow Then
                                        Continue For
                                    End If
                                End If
                                connEle = e1
                                Exit For
                            End If
                        End If
                    End If
                Next
                If connEle IsNot Nothing Then
                    Exit For
                End If
            Next
        End If
        If connEle IsNot Nothing Then
            ' The transaction name matters: with IsSetZJ False it is named '倒角2' and makes no
            ' edits, and IsConnFine undoes the newest undo entry when it carries that name.
            Using tx As New Transaction(m_doc)
                If IsSetZJ Then
                    tx.Start("倒角")
                Else
                    tx.Start("倒角2")
                End If
                If IsSetZJ Then
                    If Not (GetElemParameter(connEle, "公称半径") Is Nothing) Then
                        Dim minParam As Parameter = GetElemParameter(connEle, "公称半径")
                        ' The smaller pipe takes the larger diameter, and the fitting radius
                        ' becomes half the larger diameter. For example, p1 at 100 mm and p2 at 50
                        ' mm gives pipeMinZJ = 2, minZJ = p2's old text, and p2 becomes 100 mm.
                        ' With equal diameters the Else branch runs and sets pipeMinZJ = 1 with no
                        ' size change.
                        If p1Dia > p2Dia Then
                            pipeMinZJ = 2
                            minZJ = p2ZJ.AsValueString
                            p2ZJ.SetValueString(p1ZJ.AsValueString)
                            If Not minParam.IsReadOnly Then
                                minParam.Set(p1Dia / 2)
                            End If

                        Else
                            pipeMinZJ = 1
                            minZJ = p1ZJ.AsValueString
                            p1ZJ.SetValueString(p2ZJ.AsValueString)
                            If Not minParam.IsReadOnly Then
                                minParam.Set(p2Dia / 2)
                            End If

                        End If
                    Else
                        ' Two-radius fittings get both radii set to the same half diameter, with
                        ' the larger pipe chosen as in the single-radius branch.
                        Dim parzj1 As Parameter = GetElemParameter(connEle, "公称半径 1")
                        Dim parzj2 As Parameter = GetElemParameter(connEle, "公称半径 2")
                        If p1Dia > p2Dia Then
                            pipeMinZJ = 2
                            minZJ = p2ZJ.AsValueString
                            p2ZJ.SetValueString(p1ZJ.AsValueString)
                            If Not parzj1.IsReadOnly Then
                                parzj1.Set(p1Dia / 2)
                            End If
                            If Not parzj2.IsReadOnly Then
                                parzj2.Set(p1Dia / 2)
                            End If
                        Else
                            pipeMinZJ = 1
                            minZJ = p1ZJ.AsValueString
                            p1ZJ.SetValueString(p2ZJ.AsValueString)
                            If Not parzj1.IsReadOnly Then
                                parzj1.Set(p2Dia / 2)
                            End If
                            If Not parzj2.IsReadOnly Then
                                parzj2.Set(p2Dia / 2)
                            End If

                        End If
                    End If
                End If
                Dim status As TransactionStatus = tx.Commit()
                IsSuccess = status = TransactionStatus.Committed
            End Using
        End If
#End Region
        ' The messages have an order. With no shared element the pipes are reported as not
        ' connected. With a shared element, collinear pipes fail before the missing-elbow check,
        ' and either failure makes the result False even if the transaction above committed.
        If Not IsSel Then
            If connEle Is Nothing Then
                If IsShow Then
                    TaskDialog.Show("提示", "两根管没有相连")
                End If
                IsSuccess = False
            End If
        Else
            If m1 = SetComparisonResult.Equal Then
                If IsShow Then
                    TaskDialog.Show("提示", "两根管在同一线上无法倒角")
                End If
                IsSuccess = False
            Else
                If connEle Is Nothing Then
                    If IsShow Then
                        TaskDialog.Show("提示", "三通或四通无法倒角")
                    End If
                    IsSuccess = False
                End If
            End If
        End If
        Return IsSuccess
    End Function
    ''' <summary>
    ''' Replaces the fitting connEle with a diagonal pipe copied from p1 and two new elbows. minZJ
    ''' and pi are the saved diameter text and pipe number from IsConnElemet with IsSetZJ True, and
    ''' that size is written back inside the same transaction after the elbows exist. Returns False
    ''' with no edits when either connection point is missing or a pipe is too short.
    ''' </summary>
    Public Function ChamferPipe(p1 As Autodesk.Revit.DB.Element, p2 As Autodesk.Revit.DB.Element, connEle As Autodesk.Revit.DB.Element, minZJ As String, pi As Integer, Optional IsShow As Boolean = True) As Boolean
        Dim IsSuccess As Boolean = False
        Dim pt1 As XYZ = Nothing
        Dim pt2 As XYZ = Nothing
        Dim ipt1 As XYZ = Nothing
        Dim ipt2 As XYZ = Nothing
        ' pt1 and pt2 are the origins of the pipe connectors attached to the fitting, that is,
        ' where each pipe now ends at the fitting.
        GetConneElemPt(connEle, p1, pt1)
        GetConneElemPt(connEle, p2, pt2)
        Dim p1Id As ElementId = p1.Id
        If pt1 Is Nothing Or pt2 Is Nothing Then
            Return IsSuccess
        End If
        _pipeConnectionCommon = New RaldaZa.AzRevitBase.Common.PipeConnectionCommon(m_doc)
        Dim lcurve As MEPCurve = TryCast(p1, MEPCurve)
        Dim lc1 As LocationCurve = TryCast(lcurve.Location, LocationCurve)
        Dim lcurve2 As MEPCurve = TryCast(p2, MEPCurve)
        Dim lc2 As LocationCurve = TryCast(lcurve2.Location, LocationCurve)


        Dim c1 As Line = TryCast(lc1.Curve, Line)
        Dim c2 As Line = TryCast(lc2.Curve, Line)
        ' pt3, from XYZTwoLinePoint on the two pipe lines, is the point from which both setbacks
        ' are measured.
        Dim pt3 As XYZ = XYZTwoLinePoint(c1, c2)

        ' Along with each line, this returns ipt1 and ipt2, which are used below as the kept end
        ' of each trimmed pipe.
        Dim line1 As Line = GetLineModelByIdenticalPT(p1, pt1, ipt1, True)
        Dim line2 As Line = GetLineModelByIdenticalPT(p2, pt2, ipt2, True)
        Dim len1 As Double = line1.Length
        Dim len2 As Double = line2.Length
        ' Setback along each pipe from its fitting end, in feet: the millimetre distance is
        ' divided by 304.8, since Revit's internal unit is the foot. For example, Dic 500, Len 20
        ' and pt3 0.3 ft from pt1 give 480 / 304.8 − 0.3 ≈ 1.275 ft.
        Dim l1 As Double = (Dic - Len) / 304.8 - pt3.DistanceTo(pt1)
        Dim l2 As Double = (Dic - Len) / 304.8 - pt3.DistanceTo(pt2)
        If len1 < l1 Or len2 < l2 Then
            If IsShow Then
                TaskDialog.Show("提示", "选择的管长度太短无法倒角")
            End If
            Return IsSuccess
        End If

        ' Evaluate with True takes a normalized parameter, so dividing by the line length places
        ' each point l1 or l2 feet along its line; with len1 = 5 ft the example above gives d1 ≈
        ' 0.255.
        Dim d1 As Double = l1 / len1
        Dim d2 As Double = l2 / len2
        Dim linePt1 As XYZ = line1.Evaluate(d1, True)
        Dim linePt2 As XYZ = line2.Evaluate(d2, True)

        Using tx As New Transaction(m_doc)
            Dim status As TransactionStatus
            tx.Start("倒角1")
            ' The fitting is deleted before p1 is copied, and the copy, placed with a zero offset,
            ' becomes the diagonal segment between the two new points.
            m_doc.Delete(connEle.Id)
            Dim newElem As Element = m_doc.GetElement(ElementTransformUtils.CopyElement(m_doc, p1Id, New XYZ(0, 0, 0)).ElementAt(0))
            Dim newe As MEPCurve = TryCast(newElem, MEPCurve)
            Dim lc As LocationCurve = TryCast(newe.Location, LocationCurve)
            lc.Curve = Line.CreateBound(linePt1, linePt2)
            ' Each trimmed pipe keeps its original direction: if ipt1 was the start of the curve
            ' it stays the start, and otherwise the new point comes first.
            If IsIdenticalXYZ(ipt1, lc1.Curve.GetEndPoint(0), 0.0001) Then
                lc1.Curve = Line.CreateBound(ipt1, linePt1)
            Else
                lc1.Curve = Line.CreateBound(linePt1, ipt1)
            End If
            If IsIdenticalXYZ(ipt2, lc2.Curve.GetEndPoint(0), 0.0001) Then
                lc2.Curve = Line.CreateBound(ipt2, linePt2)
            Else
                lc2.Curve = Line.CreateBound(linePt2, ipt2)
            End If

            ' Elbows are placed only after all three curves are set, joining the diagonal copy to
            ' each original pipe.
            _pipeConnectionCommon.MEPCurveElbow(newe, lcurve)
            _pipeConnectionCommon.MEPCurveElbow(newe, lcurve2)
            ' pi = 1 means p1 was the smaller pipe in IsConnElemet; its original size is restored
            ' after the elbows were made at the enlarged size.
            If pi = 1 Then
                Me.SetPipeZj(p1, minZJ)
            Else
                Me.SetPipeZj(p2, minZJ)
            End If
            status = tx.Commit()
            IsSuccess = status = TransactionStatus.Committed
        End Using
        Return IsSuccess
    End Function
    ''' <summary>
    ''' Runs before chamfering. It confirms that the pipes meet at one elbow, measures the elbow
    ''' take-up into Len, and checks Dic against the minimum that take-up allows. b and ii are
    ''' discarded outputs, since IsConnElemet runs here with IsSetZJ False.
    ''' </summary>
    Public Function IsConnFine(ByVal elem1 As Autodesk.Revit.DB.Element, ByVal elem2 As Autodesk.Revit.DB.Element, Optional IsShow As Boolean = True) As Boolean
        Dim b As String = ""
        Dim ii As Integer = 1
        Dim connEle As Element = Nothing

        If IsConnElemet(elem1, elem2, connEle, b, ii, IsShow, False) Then
            ' GetWTSize commits a trial chamfer and undoes it, so the '倒角2' entry left by
            ' IsConnElemet is checked only after that.
            Me.Len = Me.GetWTSize(elem1, elem2, connEle)

            ' If the newest undo item is the empty '倒角2' transaction, it is undone so that the
            ' check leaves no step in the undo list.
            Dim col As ObservableCollection(Of String) = UIFrameworkServices.QuickAccessToolBarService.collectUndoRedoItems(True)
            If Not col.Count = 0 Then
                If col.Last = "倒角2" Then
                    UIFrameworkServices.QuickAccessToolBarService.performMultipleUndoRedoOperations(True, 1)
                End If
            End If
            If Len = 0 Then
                If IsShow Then
                    TaskDialog.Show("提示", "选择的管长度太短，因此无法倒角")
                End If
                Return False
            Else
                ' The minimum distance is Len·2/√2 + 1 + Len = Len·(√2+1) + 1, rounded by CInt.
                ' For Len = 20 mm this is 28.28 + 1 + 20 = 49.28, giving 49. A Dic below the
                ' minimum is rejected, and the minimum is kept in OldValue.
                Dim aa As Integer = CInt(Len * 2 / Math.Sqrt(2) + 1 + Len)
                If aa > Dic Then
                    If IsShow Then
                        TaskDialog.Show("提示", "填写的倒角距离过小(请大于" & aa & "mm)，因此无法倒角")
                    End If
                    OldValue = aa
                    Return False
                End If
            End If
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Measures in millimetres how much each end of a chamfer loses to an elbow. It makes a trial
    ''' chamfer with equal setbacks wtLen, measures the resulting diagonal, then undoes the trial.
    ''' Returns 0 when a pipe is too short, when any step throws, or when the trial does not commit.
    ''' </summary>
    Public Function GetWTSize(p1 As Autodesk.Revit.DB.Element, p2 As Autodesk.Revit.DB.Element, connEle As Autodesk.Revit.DB.Element) As Double
        Dim wtLen As Integer = 550
        Dim Succ As Boolean
        Dim ll As Double
        ' The loop runs once unless a pipe is shorter than wtLen. In that case wtLen drops by 50
        ' mm and the attempt repeats, through 550, 500 and so on down to 200. A pipe still too
        ' short at 200 returns 0.
        While True
            Succ = False
            ll = 0
            Dim pt1 As XYZ = Nothing
            Dim pt2 As XYZ = Nothing
            Dim ipt1 As XYZ = Nothing
            Dim ipt2 As XYZ = Nothing
            Dim p1Id As ElementId
            Try
                GetConneElemPt(connEle, p1, pt1)
                GetConneElemPt(connEle, p2, pt2)
                p1Id = p1.Id
                _pipeConnectionCommon = New RaldaZa.AzRevitBase.Common.PipeConnectionCommon(m_doc)
                Dim lcurve As MEPCurve = TryCast(p1, MEPCurve)
                Dim lc1 As LocationCurve = TryCast(lcurve.Location, LocationCurve)
                Dim lcurve2 As MEPCurve = TryCast(p2, MEPCurve)
                Dim lc2 As LocationCurve = TryCast(lcurve2.Location, LocationCurve)

                Dim c1 As Line = TryCast(lc1.Curve, Line)
                Dim c2 As Line = TryCast(lc2.Curve, Line)
                Dim pt3 As XYZ = XYZTwoLinePoint(c1, c2)

                Dim line1 As Line = GetLineModelByIdenticalPT(p1, pt1, ipt1, True)
                Dim line2 As Line = GetLineModelByIdenticalPT(p2, pt2, ipt2, True)
                Dim len1 As Double = line1.Length
                Dim len2 As Double = line2.Length
                ' If either pipe is shorter than Dic/√2 (converted to feet), 0 is returned before
                ' any trial is made.
                If len1 < Dic / 304.8 / Math.Sqrt(2) OrElse len2 < Dic / 304.8 / Math.Sqrt(2) Then
                    Return ll
                End If
                If len1 < wtLen / 304.8 OrElse len2 < wtLen / 304.8 Then
                    If wtLen > 200 Then
                        wtLen = wtLen - 50
                        Continue While
                    Else
                        Return ll
                    End If
                End If
                ' Same setback formula as in ChamferPipe, with wtLen in place of Dic − Len.
                Dim l1 As Double = wtLen / 304.8 - pt3.DistanceTo(pt1)
                Dim l2 As Double = wtLen / 304.8 - pt3.DistanceTo(pt2)
                If len1 < l1 Or len2 < l2 Then
                    Return ll
                End If
                Dim d1 As Double = l1 / len1
                Dim d2 As Double = l2 / len2
                Dim linePt1 As XYZ = line1.Evaluate(d1, True)
                Dim linePt2 As XYZ = line2.Evaluate(d2, True)
                Dim tx As New Transaction(m_doc)
                ProhibitShowErrorOrWarning(tx, doc, False)
                Try
                    Dim status As TransactionStatus
                    tx.Start("倒角1")
                    ' Same edit sequence as ChamferPipe: delete the fitting, copy p1 as the
                    ' diagonal, trim both pipes, then add two elbows.
                    m_doc.Delete(connEle.Id)
                    Dim newElem As Element = m_doc.GetElement(ElementTransformUtils.CopyElement(m_doc, p1Id, New XYZ(0, 0, 0)).ElementAt(0))
                    Dim newe As MEPCurve = TryCast(newElem, MEPCurve)
                    Dim lc As LocationCurve = TryCast(newe.Location, LocationCurve)
                    lc.Curve = Line.CreateBound(linePt1, linePt2)
                    If IsIdenticalXYZ(ipt1, lc1.Curve.GetEndPoint(0), 0.0001) Then
                        lc1.Curve = Line.CreateBound(ipt1, linePt1)
                    Else
                        lc1.Curve = Line.CreateBound(linePt1, ipt1)
                    End If
                    If IsIdenticalXYZ(ipt2, lc2.Curve.GetEndPoint(0), 0.0001) Then
                        lc2.Curve = Line.CreateBound(ipt2, linePt2)
                    Else
                        lc2.Curve = Line.CreateBound(linePt2, ipt2)
                    End If

                    _pipeConnectionCommon.MEPCurveElbow(newe, lcurve)
                    _pipeConnectionCommon.MEPCurveElbow(newe, lcurve2)

                    status = tx.Commit()
                    Succ = status = TransactionStatus.Committed
                    If status = TransactionStatus.Committed Then
                        Dim lc5 As LocationCurve = TryCast(newe.Location, LocationCurve)
                        Dim le = lc5.Curve.Length
                        ' wtLen·√2 is the diagonal for two equal legs of wtLen at a right angle.
                        ' Half the shortfall of the real segment is the take-up per end. For
                        ' example, wtLen 550 gives 777.8 mm, and a segment of 737.8 mm gives t =
                        ' 40 and ll = 20.
                        Dim t = wtLen * Math.Sqrt(2) - le * 304.8
                        ll = t / 2
                    End If
                Catch ex As Exception
                    ' A failure inside the trial rolls it back, leaving Succ False and ll at 0.
                    tx.RollBack()
                End Try
                ' Only a committed trial is undone, through the undo list, which puts the model
                ' back as it was before the measurement.
                If Succ Then
                    UIFrameworkServices.QuickAccessToolBarService.performMultipleUndoRedoOperations(True, 1)
                End If
            Catch ex As Exception

            End Try
            ' The loop exits after the first attempt that is not shrunk, including one that threw;
            ' only Continue While repeats it.
            Exit While
        End While
        Return ll
    End Function
    ''' <summary>
    ''' Writes the diameter as display text, so val is expected in the format AsValueString produced
    ''' in IsConnElemet.
    ''' </summary>
    Private Sub SetPipeZj(elem As Element, val As String)
        Dim parzj As Parameter = elem.Parameter(BuiltInParameter.RBS_PIPE_DIAMETER_PARAM)
        parzj.SetValueString(val)
    End Sub
    ''' <summary>
    ''' Lists the elements attached through the connectors of a fitting or a pipe, leaving out the
    ''' element itself. For a fitting, owners that are MEPSystem objects are skipped. Any other kind
    ''' of element, or an invalid one, gives an empty list.
    ''' </summary>
    Private Function GetConneElemList(ele As Element) As List(Of Element)
        Dim list As New List(Of Element)
        If Not ele.IsValidObject Then Return list
        Dim ele2 As FamilyInstance = TryCast(ele, FamilyInstance)
        If ele2 IsNot Nothing Then
            Dim ie = ele2.MEPModel.ConnectorManager.Connectors.ForwardIterator
            While ie.MoveNext
                Dim conn1 As Connector = TryCast(ie.Current, Connector)
                If conn1.IsConnected Then
                    Dim allrefs1 As ConnectorSet = conn1.AllRefs
                    Dim ie1 = allrefs1.ForwardIterator
                    While ie1.MoveNext
                        Dim conn2 As Connector = TryCast(ie1.Current, Connector)
                        If conn2 IsNot Nothing AndAlso Not conn2.Owner.UniqueId = conn1.Owner.UniqueId Then
                            Dim pipe As MEPSystem = TryCast(conn2.Owner, MEPSystem)
                            If pipe IsNot Nothing Then
                                Continue While
                            Else
                                list.Add(conn2.Owner)
                            End If
                        End If
                    End While
                End If
            End While
        ElseIf TypeOf ele Is Pipe Then
            Dim ele1 As Pipe = TryCast(ele, Pipe)
            If ele1 IsNot Nothing Then
                Dim ie = CType(ele1, MEPCurve).ConnectorManager.Connectors.ForwardIterator
                While ie.MoveNext
                    Dim conn1 As Connector = TryCast(ie.Current, Connector)
                    If conn1.IsConnected Then
                        Dim allrefs1 As ConnectorSet = conn1.AllRefs
                        Dim ie1 = allrefs1.ForwardIterator
                        While ie1.MoveNext
                            Dim conn2 As Connector = TryCast(ie1.Current, Connector)
                            If conn2 IsNot Nothing AndAlso Not conn2.Owner.UniqueId = conn1.Owner.UniqueId Then
                                list.Add(conn2.Owner)
                            End If
                        End While
                    End If
                End While
            End If
        End If
        Return list
    End Function
    ''' <summary>
    ''' Appends to AllElem each Pipe in the piping network of elem's system and skips family
    ''' instances. It adds nothing for non-pipes and does not clear the list first.
    ''' </summary>
    Public Sub GetAllConneElemList(elem As Element, ByRef AllElem As List(Of Element))
        If TypeOf elem Is Pipe Then
            Dim ele1 As Pipe = TryCast(elem, Pipe)
            If ele1 IsNot Nothing Then
                Dim v11 = CType(ele1, MEPCurve).MEPSystem
                Dim ie0 = CType(v11, PipingSystem).PipingNetwork.ForwardIterator
                While ie0.MoveNext
                    If TypeOf ie0.Current Is FamilyInstance Then
                        Continue While
                    ElseIf TypeOf ie0.Current Is Pipe Then
                        Dim pip As Pipe = CType(ie0.Current, Pipe)
                        AllElem.Add(pip)
                    End If

                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets pt1 to the origin of p1's connector that is attached to fitting ele, or leaves it
    ''' Nothing when p1 is not attached; if several connectors match, the last one found is kept.
    ''' </summary>
    Private Sub GetConneElemPt(ele As Element, p1 As Element, ByRef pt1 As XYZ)
        pt1 = Nothing
        Dim ele2 As FamilyInstance = TryCast(ele, FamilyInstance)
        If ele2 IsNot Nothing Then
            Dim ie = ele2.MEPModel.ConnectorManager.Connectors.ForwardIterator
            While ie.MoveNext
                Dim conn1 As Connector = TryCast(ie.Current, Connector)
                If conn1.IsConnected Then
                    Dim allrefs1 As ConnectorSet = conn1.AllRefs
                    Dim ie1 = allrefs1.ForwardIterator
                    While ie1.MoveNext
                        Dim conn2 As Connector = TryCast(ie1.Current, Connector)
                        Dim pipe As MEPSystem = TryCast(conn2.Owner, MEPSystem)
                        If pipe IsNot Nothing Then
                            Continue While
                        End If
                        If conn2 IsNot Nothing AndAlso Not conn2.Owner.UniqueId = conn1.Owner.UniqueId Then
                            If conn2.Owner.Id = p1.Id Then
                                pt1 = conn2.Origin
                            End If
                        End If
                    End While
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' Walks connections outward from p1 for up to three hops, collecting each element reached
    ''' other than p2. Meeting p2 in a list stops the scan of that list's remaining entries.
    ''' </summary>
    Private Function PipeToPipe(p1 As Element, p2 As Element) As List(Of Element)
        Dim plist As New List(Of Element)
        Dim ls As List(Of Element) = GetConneElemList(p1)
        Dim i As Integer = 1
        For Each ele As Element In ls
            If ele.Id = p2.Id Then
                Exit For
            Else
                plist.Add(ele)
                PipeToPipeChilad(p1.Id, ele, p2, i, plist)
            End If
        Next
        Return plist
    End Function

    ''' <summary>
    ''' i is passed by value, so each depth level has its own counter, and a call with i = 3 returns
    ''' at once. For example, PipeToPipe lists hop 1 and calls with 1; that call lists hop 2 and
    ''' calls with 2; that one lists hop 3 and calls with 3, which stops.
    ''' </summary>
    Private Sub PipeToPipeChilad(linkID As ElementId, p1 As Element, p2 As Element, i As Integer, ByRef list As List(Of Element))
        If i = 3 Then
            Return
        End If
        i = i + 1
        Dim ls As List(Of Element) = GetConneElemList(p1)
        For Each ele As Element In ls
            ' linkID is the element just come from; it is skipped so the walk does not step
            ' straight back.
            If ele.Id = linkID Then
                Continue For
            End If
            If ele.Id = p2.Id Then
                Exit For
            Else
                list.Add(ele)
                PipeToPipeChilad(p1.Id, ele, p2, i, list)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Cancel: sets IsReturn to True so that callers see no distance was confirmed.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        IsReturn = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' OK: stores the text as the shared distance Dic and marks the dialog as confirmed by setting
    ''' IsReturn to False.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dic = CDbl(TextBox1.Text)
        IsReturn = False
        Me.Close()
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then IsOnly = True
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then IsOnly = False
    End Sub

    ''' <summary>
    ''' Only digits, backspace (Chr(8)) and '.' reach the box; the Leave handler then checks that
    ''' the resulting text is a number.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If Not Char.IsNumber(e.KeyChar) And e.KeyChar <> Chr(8) Then
            If Not e.KeyChar = "." Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave
        ' Text that is not numeric, is empty, or is not above zero is replaced with OldValue,
        ' which holds the value captured on Enter or the minimum set by IsConnFine.
        If Not IsNumeric(TextBox1.Text) OrElse Not TextBox1.Text <> "" OrElse Not CDbl(TextBox1.Text) > 0 Then
            MsgBox("请输入正数！", vbInformation, "错误")
            TextBox1.Text = OldValue
        End If
    End Sub

    ''' <summary>
    ''' Saves the current text so that the Leave check can put it back.
    ''' </summary>
    Private Sub TextBox1_Enter(sender As Object, e As EventArgs) Handles TextBox1.Enter
        OldValue = TextBox1.Text
    End Sub
End Class
