' Lets the user pick pipes in the active Revit document and joins them with transition, elbow, tee
' or cross fittings, all inside one transaction. OperationElement drives the process. It sorts the
' picked pipes by count (2, 3 or 4) and by how their location lines relate: collinear, meeting
' only when extended, or crossing. It then trims, extends or splits pipes by reassigning their
' LocationCurve, copying a pipe in place wherever one pipe must become two. CreateTeeFitting,
' ConnectCollinearPipe and MEPCurveTee do the fitting work, using the doc and uiDoc fields set by
' the UIApplication constructor. MEPCurveTee temporarily enlarges all three curves to the largest
' size and restores the recorded sizes through MEPCurveRollBackInfo.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.ComponentModel
Imports RaldaZa.AzRevitBase.Common
Imports RaldaZa.AzRevitBase.Common.PointLineClass
Imports RaldaZa.AzRevitBase.Info

Public Class GDConnectFrm
    ''' <summary>
    ''' Set to True only by the FormClosing handler, so outside code can poll it to see that the
    ''' form has gone away.
    ''' </summary>
    Public isClose As Boolean = False
    ''' <summary>
    ''' doc, uiDoc and uiApp are assigned only by the UIApplication constructor; with the
    ''' parameterless constructor they stay Nothing, and OperationElement then fails at
    ''' uiDoc.Selection before any transaction opens.
    ''' </summary>
    Dim doc As Document
    Dim uiDoc As UIDocument
    Dim uiApp As UIApplication

    Private _exEvent As ExternalEvent

    ''' <summary>
    ''' Builds only the designer controls and leaves every Revit field Nothing.
    ''' </summary>
    Public Sub New()
        ' 初始化窗体
        InitializeComponent()
    End Sub

    Public Sub New(revit As UIApplication)
        ' 初始化窗体
        InitializeComponent()
        ' The handles are captured once here, so the form keeps working on whichever document was
        ' active when it was created.
        Me.uiApp = revit
        ' 获取UiDocument对象，表示Revit UI当前激活的文档
        Me.uiDoc = revit.ActiveUIDocument
        ' 获取文档对象（Document）
        Me.doc = uiDoc.Document
    End Sub
    ''' <summary>
    ''' Prompts for a box or multi-pick of pipes and connects them according to how many were
    ''' picked. Two pipes are handled here by geometry: collinear pipes get a transition or merge,
    ''' and crossing or extended-meeting pipes get an elbow, tee or cross. Three pipes try a tee
    ''' first and then a collinear-pair fallback, while four pipes go straight to a cross. Every
    ''' edit happens in the single transaction "管连接". That transaction is committed even when no
    ''' fitting results and rolled back on any exception.
    ''' </summary>
    Public Sub OperationElement()
        ' The filter restricts what PickObjects accepts. The code below assumes each pick is a
        ' Pipe and converts implicitly, so any other element would throw inside the Try and roll
        ' the transaction back.
        Dim pipeSelect As New GDPipeSelectionFilter
        Dim pickSelection As Autodesk.Revit.UI.Selection.Selection = uiDoc.Selection
        Dim pipe1 As Element = Nothing
        Dim pipe2 As Element = Nothing
        Dim pipe3 As Element = Nothing
        Dim pipe4 As Element = Nothing
        Dim pickRefs As IList(Of Reference) = Nothing

        ' Shared helper whose MEPCurveElbow, MEPCurveTee and MEPCurveCross calls build fittings
        ' for the curves passed in.
        Dim pipeCon As PipeConnectionCommon = New PipeConnectionCommon(doc)
        Try
            pickRefs = Nothing
            ' In the Revit API, cancelling the pick (for example with Esc) throws, so the Catch
            ' below returns quietly without opening a transaction.
            pickRefs = pickSelection.PickObjects(ObjectType.Element, pipeSelect, "请框要连接的管")
        Catch ex As Exception
            Exit Sub
        End Try
        If pickRefs Is Nothing Then
            Exit Sub
        End If
        '开启了一个事务，生成管件
        Using ts As New Transaction(doc, "管连接")
            Try

                ' Records whether the chosen branch reported success; nothing below reads it to
                ' decide between commit and rollback.
                Dim pipeConnectResult As Boolean = False

                ' All geometry changes and fitting creation must happen between Start and Commit,
                ' because the document can only be modified inside a started transaction.
                If ts.Start = TransactionStatus.Started Then
                    '此处思路两根管，判断是否可以共线，共线处理方式，非共线处理方式，相交（十字和弯头）
                    If pickRefs.Count = 2 Then
                        pipe1 = uiDoc.Document.GetElement(pickRefs(0).ElementId)
                        pipe2 = uiDoc.Document.GetElement(pickRefs(1).ElementId)
                        If Not pipeConnectResult Then

                            ' Implicit narrowing from Element to Pipe; a non-pipe element throws
                            ' InvalidCastException here, which the outer Catch turns into a
                            ' rollback.
                            Dim mepCur1 As Pipe = pipe1
                            Dim mepCur2 As Pipe = pipe2
                            Dim mepCurLoc1 As Curve = CType(mepCur1.Location, LocationCurve).Curve
                            Dim mepCurLoc2 As Curve = CType(mepCur2.Location, LocationCurve).Curve


                            '检查是否共线（是否平行，是否共线）
                            If IsLineCollinear(mepCur1, mepCur2, 0.001, 0.01) Then
                                Dim ptfirst11, ptfirst12, ptfirst21, ptfirst22 As XYZ
                                Dim ispt11AsFirstPt, ispt21AsFirstPt As Boolean
                                Dim ptfirst1, ptfirst2, ptlast1, ptlast2 As XYZ
                                Dim incertPt As XYZ
                                ptfirst11 = CType(CType(mepCur1, Element).Location, LocationCurve).Curve.GetEndPoint(0)
                                ptfirst12 = CType(CType(mepCur1, Element).Location, LocationCurve).Curve.GetEndPoint(1)

                                ptfirst21 = CType(CType(mepCur2, Element).Location, LocationCurve).Curve.GetEndPoint(0)
                                ptfirst22 = CType(CType(mepCur2, Element).Location, LocationCurve).Curve.GetEndPoint(1)

                                ' The end of pipe 1 closest to pipe 2's start becomes ptfirst1.
                                ' Example: pipe 1 from (0,0,0) to (10,0,0) and pipe 2 from
                                ' (12,0,0) to (20,0,0) give distances 12 and 2, so ptfirst1 =
                                ' (10,0,0).
                                If ptfirst11.DistanceTo(ptfirst21) < ptfirst12.DistanceTo(ptfirst21) Then
                                    ispt11AsFirstPt = True
                                    ptfirst1 = ptfirst11
                                    ptfirst2 = ptfirst12
                                Else
                                    ptfirst1 = ptfirst12
                                    ptfirst2 = ptfirst11
                                End If
                                ' The same test is mirrored against pipe 1's start. In the example
                                ' the distances are 12 and 20, so ptlast1 = (12,0,0) and the two
                                ' facing ends are (10,0,0) and (12,0,0).
                                If ptfirst21.DistanceTo(ptfirst11) < ptfirst22.DistanceTo(ptfirst11) Then
                                    ispt21AsFirstPt = True
                                    ptlast1 = ptfirst21
                                    ptlast2 = ptfirst22
                                Else
                                    ptlast1 = ptfirst22
                                    ptlast2 = ptfirst21
                                End If

                                ' Midpoint of the two facing ends, which is (11,0,0) in the
                                ' example.
                                incertPt = New XYZ(0.5 * (ptfirst1.X + ptlast1.X), 0.5 * (ptfirst1.Y + ptlast1.Y), 0.5 * (ptfirst1.Z + ptlast1.Z))
                                ' ConnectCollinearPipe works out the same facing ends and midpoint
                                ' itself. It moves both facing ends onto that midpoint and then
                                ' either fits a transition or merges equal-diameter pipes.
                                pipeConnectResult = ConnectCollinearPipe(mepCur1, mepCur2, incertPt, True)

                            Else
                                Dim isMEPLocCurveIntersectResult As SetComparisonResult
                                ' Intersects the bounded location curves: Disjoint means the pipes
                                ' as drawn do not touch, and Overlap means they cross or touch at
                                ' a point.
                                isMEPLocCurveIntersectResult = mepCurLoc1.Intersect(mepCurLoc2)
                                Select Case isMEPLocCurveIntersectResult
                                    Case SetComparisonResult.Disjoint
                                        ' Clones are made unbound so that the pipes' real curves
                                        ' are untouched while the infinite lines are tested for a
                                        ' meeting point.
                                        Dim mepCurLoc1Unbound As Curve = mepCurLoc1.Clone
                                        Dim mepCurLoc2Unbound As Curve = mepCurLoc2.Clone
                                        mepCurLoc1Unbound.MakeUnbound()
                                        mepCurLoc2Unbound.MakeUnbound()
                                        Dim intersectResultArray As New IntersectionResultArray
                                        ' For the unbounded lines, Overlap yields a single meeting
                                        ' point in intersectResultArray. Disjoint, as with skew
                                        ' lines in 3D, leaves the pipes unchanged.
                                        Dim isExtendMepCurLoc1LineIntersectResult As SetComparisonResult = mepCurLoc1Unbound.Intersect(mepCurLoc2Unbound, intersectResultArray)
                                        Select Case isExtendMepCurLoc1LineIntersectResult
                                            Case SetComparisonResult.Disjoint
                                                pipeConnectResult = False
                                            Case SetComparisonResult.Overlap

                                                ' Point where the extensions of the two pipe lines
                                                ' meet.
                                                Dim pt As XYZ = intersectResultArray(0).XYZPoint
                                                ' The branches below read these flags as whether the
                                                ' meeting point falls within each pipe's drawn span.
                                                Dim isPtInCurvel1 = IsXYZInLine(mepCurLoc1, pt, False)
                                                Dim isPtInCurvel2 = IsXYZInLine(mepCurLoc2, pt, False)
                                                ' The point lies on pipe 1's body only, so pipe 1 is
                                                ' the run and pipe 2 is stretched to it as a branch.
                                                If isPtInCurvel1 AndAlso Not isPtInCurvel2 Then
                                                    pipeConnectResult = CreateTeeFitting(mepCur1, mepCur2, pt)
                                                ElseIf Not isPtInCurvel1 AndAlso isPtInCurvel2 Then
                                                    ' Mirror case: pipe 2 is the run and pipe 1 becomes
                                                    ' the branch.
                                                    pipeConnectResult = CreateTeeFitting(mepCur2, mepCur1, pt)
                                                ElseIf isPtInCurvel1 AndAlso isPtInCurvel2 Then
                                                    '直接连接

                                                    Dim mepCur11 As Element = doc.GetElement(System.Linq.Enumerable.ElementAt(Of ElementId)(ElementTransformUtils.CopyElement(
                                                    doc, mepCur1.Id, New XYZ(0, 0, 0)), 0))
                                                    Dim mepCur22 As Element = doc.GetElement(System.Linq.Enumerable.ElementAt(Of ElementId)(ElementTransformUtils.CopyElement(
                                                    doc, mepCur2.Id, New XYZ(0, 0, 0)), 0))

                                                    Dim newCurLine1, newCurLine2, newCurLine3, newCurLine4 As Line
                                                    ' Each pipe is split at pt: the original keeps
                                                    ' start→pt and its copy gets pt→end, giving the four
                                                    ' arms a cross fitting needs.
                                                    newCurLine1 = Line.CreateBound(mepCurLoc1.GetEndPoint(0), pt)
                                                    newCurLine2 = Line.CreateBound(pt, mepCurLoc1.GetEndPoint(1))
                                                    newCurLine3 = Line.CreateBound(mepCurLoc2.GetEndPoint(0), pt)
                                                    newCurLine4 = Line.CreateBound(pt, mepCurLoc2.GetEndPoint(1))

                                                    CType(mepCur1.Location, LocationCurve).Curve = newCurLine1
                                                    CType(mepCur11.Location, LocationCurve).Curve = newCurLine2
                                                    CType(mepCur2.Location, LocationCurve).Curve = newCurLine3
                                                    CType(mepCur22.Location, LocationCurve).Curve = newCurLine4

                                                    pipeConnectResult = pipeCon.MEPCurveCross(mepCur1, mepCur11, mepCur2, mepCur22)

                                                Else
                                                    '单点相交，可以创建管件
                                                    ' 获取单点相交的点
                                                    Dim newCurve As Line
                                                    ' The endpoint farther from pt is kept. Example: a
                                                    ' pipe from (0,0,0) to (5,0,0) with pt at (8,0,0)
                                                    ' gives distances 8 and 3, so the Else branch builds
                                                    ' (0,0,0)→(8,0,0) and the pipe is extended.
                                                    If pt.DistanceTo(mepCurLoc1.GetEndPoint(0)) < pt.DistanceTo(mepCurLoc1.GetEndPoint(1)) Then
                                                        'mepCurve1.0点在交点一侧
                                                        newCurve = Line.CreateBound(pt, mepCurLoc1.GetEndPoint(1))
                                                    Else
                                                        newCurve = Line.CreateBound(mepCurLoc1.GetEndPoint(0), pt)
                                                    End If
                                                    Dim newCurve2 As Line
                                                    If pt.DistanceTo(mepCurLoc2.GetEndPoint(0)) < pt.DistanceTo(mepCurLoc2.GetEndPoint(1)) Then
                                                        'mepCurve1.0点在交点一侧
                                                        newCurve2 = Line.CreateBound(pt, mepCurLoc2.GetEndPoint(1))
                                                    Else
                                                        newCurve2 = Line.CreateBound(mepCurLoc2.GetEndPoint(0), pt)
                                                    End If
                                                    CType(mepCur1.Location(), LocationCurve).Curve = newCurve
                                                    CType(mepCur2.Location(), LocationCurve).Curve = newCurve2
                                                    ' 生成弯头
                                                    Dim connector1 As Connector = GetMEPCurveConnectorByCloseXYZ(mepCur1, pt, False)
                                                    Dim connector2 As Connector = GetMEPCurveConnectorByCloseXYZ(mepCur2, pt, False)
                                                    doc.Create.NewElbowFitting(connector1, connector2)
                                                    pipeConnectResult = True
                                                End If
                                        End Select

                                    ' The drawn pipes actually cross or touch, so each may have
                                    ' usable arms on both sides of the crossing point.
                                    Case SetComparisonResult.Overlap
                                        Dim insertResults As IntersectionResultArray = New IntersectionResultArray()
                                        '求交点
                                        mepCurLoc1.Intersect(mepCurLoc2, insertResults)
                                        ' The first intersection result is taken as the crossing
                                        ' point; straight lines that cross share only one point.
                                        Dim intercnrt As XYZ = insertResults.Item(0).XYZPoint
                                        Dim oneptOfcurvel01 As XYZ = mepCurLoc1.GetEndPoint(0)
                                        Dim oneptOfcurvel02 As XYZ = mepCurLoc1.GetEndPoint(1)
                                        Dim oneptOfcurvel11 As XYZ = mepCurLoc2.GetEndPoint(0)
                                        Dim oneptOfcurvel12 As XYZ = mepCurLoc2.GetEndPoint(1)
                                        Dim newCurveL1, newCurveL2, newCurveL3, newCurveL4 As Line
                                        newCurveL1 = Nothing
                                        newCurveL2 = Nothing
                                        newCurveL3 = Nothing
                                        newCurveL4 = Nothing
                                        Dim radius1, radius2 As Double
                                        ' These hold the pipe Diameter, and the tests below
                                        ' compare arm lengths with half of it.
                                        radius1 = CType(mepCur1, MEPCurve).Diameter
                                        radius2 = CType(mepCur2, MEPCurve).Diameter

                                        ' 求交点同一侧的较大点
                                        If intercnrt.DistanceTo(oneptOfcurvel01) < intercnrt.DistanceTo(oneptOfcurvel02) Then
                                            '判断是否大于该直径的一小段
                                            If oneptOfcurvel01.DistanceTo(intercnrt) > 0.05 AndAlso oneptOfcurvel01.DistanceTo(intercnrt) > radius1 / 2 Then
                                                'mepCurve1的00点大于该直径的一小段
                                                newCurveL1 = Line.CreateBound(oneptOfcurvel01, intercnrt)
                                            End If
                                            If oneptOfcurvel02.DistanceTo(intercnrt) > 0.05 AndAlso oneptOfcurvel02.DistanceTo(intercnrt) > radius1 / 2 Then
                                                'mepCurve1的01点大于该直径的一小段
                                                newCurveL2 = Line.CreateBound(intercnrt, oneptOfcurvel02)
                                            End If
                                        Else
                                            If oneptOfcurvel02.DistanceTo(intercnrt) > 0.05 AndAlso oneptOfcurvel02.DistanceTo(intercnrt) > radius1 / 2 Then
                                                'mepCurve1的00点在交点一侧
                                                '大于该直径的一小段
                                                newCurveL1 = Line.CreateBound(oneptOfcurvel02, intercnrt)
                                            End If
                                            If oneptOfcurvel01.DistanceTo(intercnrt) > 0.05 AndAlso oneptOfcurvel01.DistanceTo(intercnrt) > radius1 / 2 Then
                                                'mepCurve1的00点在交点一侧
                                                '大于该直径的一小段
                                                newCurveL2 = Line.CreateBound(intercnrt, oneptOfcurvel01)
                                            End If
                                        End If
                                        '优先级，如果另一侧都在大于10倍的距离，都不存在大于10倍的距离，都有，只有另一侧有
                                        '求交点同一侧的较大点
                                        If intercnrt.DistanceTo(oneptOfcurvel11) < intercnrt.DistanceTo(mepCurLoc2.GetEndPoint(1)) Then

                                            If oneptOfcurvel11.DistanceTo(intercnrt) > 0.05 AndAlso oneptOfcurvel11.DistanceTo(intercnrt) > radius2 / 2 Then
                                                'mepCurve2的00点在交点一侧
                                                newCurveL3 = Line.CreateBound(oneptOfcurvel11, intercnrt)
                                            End If
                                            If oneptOfcurvel12.DistanceTo(intercnrt) > 0.05 AndAlso oneptOfcurvel12.DistanceTo(intercnrt) > radius2 / 2 Then
                                                'mepCurve2的01点在交点一侧
                                                newCurveL4 = Line.CreateBound(intercnrt, oneptOfcurvel12)
                                            End If
                                        Else

                                            If oneptOfcurvel12.DistanceTo(intercnrt) > 0.05 AndAlso oneptOfcurvel12.DistanceTo(intercnrt) > radius2 / 2 Then
                                                'mepCurve1的00点在交点一侧
                                                newCurveL3 = Line.CreateBound(mepCurLoc2.GetEndPoint(1), intercnrt)
                                            End If
                                            If oneptOfcurvel11.DistanceTo(intercnrt) > 0.05 AndAlso oneptOfcurvel11.DistanceTo(intercnrt) > radius2 / 2 Then
                                                'mepCurve1的00点在交点一侧
                                                newCurveL4 = Line.CreateBound(intercnrt, mepCurLoc2.GetEndPoint(0))
                                            End If
                                        End If

                                        ' Pipe 1 has no arm on its nearer side, so it ends at the
                                        ' crossing; the arms of pipe 2 that survive decide between
                                        ' an elbow and a tee.
                                        If newCurveL1 Is Nothing Then

                                            ' Both pipes end at the crossing, so their far arms
                                            ' are joined with an elbow.
                                            If newCurveL3 Is Nothing Then
                                                '0,0 包含一端
                                                CType(mepCur1.Location(), LocationCurve).Curve = newCurveL2
                                                CType(mepCur2.Location(), LocationCurve).Curve = newCurveL4
                                                pipeConnectResult = pipeCon.MEPCurveElbow(mepCur1, mepCur2)

                                            ElseIf newCurveL4 Is Nothing Then
                                                '0,1 包含一端
                                                CType(mepCur1.Location(), LocationCurve).Curve = newCurveL2
                                                CType(mepCur2.Location(), LocationCurve).Curve = newCurveL3
                                                pipeConnectResult = pipeCon.MEPCurveElbow(mepCur1, mepCur2)

                                            Else
                                                '00，01
                                                Dim copyMEPCur As Element = doc.GetElement(System.Linq.Enumerable.ElementAt(Of ElementId)(ElementTransformUtils.CopyElement(
                                                doc, mepCur2.Id, New XYZ(0, 0, 0)), 0))
                                                CType(mepCur1.Location(), LocationCurve).Curve = newCurveL2
                                                CType(mepCur2.Location(), LocationCurve).Curve = newCurveL3
                                                CType(copyMEPCur.Location(), LocationCurve).Curve = newCurveL4
                                                pipeConnectResult = pipeCon.MEPCurveTee(mepCur1, mepCur2, copyMEPCur)
                                            End If

                                        ElseIf newCurveL2 Is Nothing Then
                                            '0,0 ，00包含两端

                                            If newCurveL3 Is Nothing Then
                                                '0,0，20 ，00包含一端
                                                CType(mepCur1.Location(), LocationCurve).Curve = newCurveL1
                                                CType(mepCur2.Location(), LocationCurve).Curve = newCurveL4
                                                pipeConnectResult = pipeCon.MEPCurveElbow(mepCur1, mepCur2)

                                            ElseIf newCurveL4 Is Nothing Then
                                                '0,0 ，00包含一端
                                                CType(mepCur1.Location(), LocationCurve).Curve = newCurveL1
                                                CType(mepCur2.Location(), LocationCurve).Curve = newCurveL3
                                                pipeConnectResult = pipeCon.MEPCurveElbow(mepCur1, mepCur2)
                                            Else
                                                '00，01
                                                Dim copyMEPCur As Element = doc.GetElement(System.Linq.Enumerable.ElementAt(Of ElementId)(ElementTransformUtils.CopyElement(
                                                doc, mepCur2.Id, New XYZ(0, 0, 0)), 0))
                                                CType(mepCur1.Location(), LocationCurve).Curve = newCurveL1
                                                CType(mepCur2.Location(), LocationCurve).Curve = newCurveL3
                                                CType(copyMEPCur.Location(), LocationCurve).Curve = newCurveL4
                                                pipeConnectResult = pipeCon.MEPCurveTee(mepCur1, mepCur2, copyMEPCur)

                                            End If


                                        Else
                                            ' 10,11 ,01,10,,01，00,包含两端
                                            If newCurveL3 Is Nothing Then
                                                ' Pipe 2 ends at the crossing, so pipe 1 is split:
                                                ' the original keeps newCurveL1 and the copy takes
                                                ' newCurveL2.
                                                Dim copyMEPCur As Pipe = doc.GetElement(System.Linq.Enumerable.ElementAt(Of ElementId)(ElementTransformUtils.CopyElement(
                                                doc, mepCur1.Id, New XYZ(0, 0, 0)), 0))
                                                CType(mepCur1.Location(), LocationCurve).Curve = newCurveL1
                                                CType(copyMEPCur.Location(), LocationCurve).Curve = newCurveL2
                                                CType(mepCur2.Location(), LocationCurve).Curve = newCurveL4
                                                pipeConnectResult = pipeCon.MEPCurveTee(mepCur1, copyMEPCur, mepCur2)
                                            ElseIf newCurveL4 Is Nothing Then
                                                Dim copyMEPCur As Pipe = doc.GetElement(System.Linq.Enumerable.ElementAt(Of ElementId)(ElementTransformUtils.CopyElement(
                                                doc, mepCur1.Id, New XYZ(0, 0, 0)), 0))
                                                CType(mepCur1.Location(), LocationCurve).Curve = newCurveL1
                                                CType(copyMEPCur.Location(), LocationCurve).Curve = newCurveL2
                                                CType(mepCur2.Location(), LocationCurve).Curve = newCurveL3
                                                pipeConnectResult = pipeCon.MEPCurveTee(mepCur1, copyMEPCur, mepCur2)
                                            Else
                                                ' 10,11 ,01，10，01，00,包含两端
                                                Dim copyMEPCur1, copyMEPCur2, copyMEPCur3, copyMEPCur4 As Pipe
                                                copyMEPCur1 = doc.GetElement(System.Linq.Enumerable.ElementAt(Of ElementId)(ElementTransformUtils.CopyElement(
                                                doc, mepCur1.Id, New XYZ(0, 0, 0)), 0))
                                                copyMEPCur2 = doc.GetElement(System.Linq.Enumerable.ElementAt(Of ElementId)(ElementTransformUtils.CopyElement(
                                                doc, mepCur1.Id, New XYZ(0, 0, 0)), 0))
                                                copyMEPCur3 = doc.GetElement(System.Linq.Enumerable.ElementAt(Of ElementId)(ElementTransformUtils.CopyElement(
                                                doc, mepCur2.Id, New XYZ(0, 0, 0)), 0))
                                                copyMEPCur4 = doc.GetElement(System.Linq.Enumerable.ElementAt(Of ElementId)(ElementTransformUtils.CopyElement(
                                                doc, mepCur2.Id, New XYZ(0, 0, 0)), 0))
                                                CType(copyMEPCur1.Location(), LocationCurve).Curve = newCurveL1
                                                CType(copyMEPCur2.Location(), LocationCurve).Curve = newCurveL2
                                                CType(copyMEPCur3.Location(), LocationCurve).Curve = newCurveL3
                                                CType(copyMEPCur4.Location(), LocationCurve).Curve = newCurveL4
                                                ' After the curves are reassigned, each copy has a
                                                ' connector at intercnrt, which is why the arms were
                                                ' built to end or start exactly there.
                                                Dim connector1 As Connector = GetMEPCurveConnectorByXYZ(copyMEPCur1, intercnrt)
                                                Dim connector2 As Connector = GetMEPCurveConnectorByXYZ(copyMEPCur2, intercnrt)
                                                Dim connector3 As Connector = GetMEPCurveConnectorByXYZ(copyMEPCur3, intercnrt)
                                                Dim connector4 As Connector = GetMEPCurveConnectorByXYZ(copyMEPCur4, intercnrt)
                                                doc.Create.NewCrossFitting(connector1, connector2, connector3, connector4)
                                                pipeConnectResult = True

                                                doc.Delete(mepCur1.Id)
                                                doc.Delete(mepCur2.Id)
                                            End If
                                        End If

                                End Select
                            End If
                        End If

                    ElseIf pickRefs.Count = 3 Then
                        ' With three pipes the helper's tee is tried first, and the geometric
                        ' fallback below runs only when it reports failure.
                        pipe1 = uiDoc.Document.GetElement(pickRefs(0).ElementId)
                        pipe2 = uiDoc.Document.GetElement(pickRefs(1).ElementId)
                        pipe3 = uiDoc.Document.GetElement(pickRefs(2).ElementId)
                        pipeConnectResult = pipeCon.MEPCurveTee(pipe1, pipe2, pipe3)
                        If Not pipeConnectResult Then
                            ' 获取管道的 Location 属性
                            ' 检查其他管道需要的情况。
                            Dim isCheckAdd As Boolean = False
                            Dim pipe11, pipe22, pipe33 As Pipe
                            pipe11 = Nothing : pipe22 = Nothing : pipe33 = Nothing
                            ' Searches ordered pairs of picks for the first collinear pair, in
                            ' pick order. The remaining pick becomes pipe33, the branch. If no
                            ' pair is collinear, isCheckAdd stays False and nothing more is done.
                            For Each ref1 In pickRefs
                                Dim mepCur1 As Pipe = uiDoc.Document.GetElement(ref1.ElementId)
                                For Each ref2 In pickRefs
                                    ' A pipe is never paired with itself; this is detected by
                                    ' equal ElementIds.
                                    If ref1.ElementId = ref2.ElementId Then

                                    Else
                                        Dim mepCur2 As Pipe = uiDoc.Document.GetElement(ref2.ElementId)
                                        If Not IsLineCollinear(CType(mepCur1.Location, LocationCurve).Curve, CType(mepCur2.Location, LocationCurve).Curve, 0.001, 0.01) Then
                                            Continue For
                                        End If
                                        isCheckAdd = True
                                        pipe11 = mepCur1
                                        pipe22 = mepCur2
                                        For Each ref3 In pickRefs
                                            If ref3.ElementId = ref1.ElementId OrElse ref2.ElementId = ref3.ElementId Then

                                            Else
                                                pipe33 = uiDoc.Document.GetElement(ref3.ElementId)
                                            End If
                                        Next
                                        ' Leaves the inner loop once a pair is found; the outer
                                        ' loop then sees isCheckAdd and exits too.
                                        Exit For
                                    End If
                                Next
                                If Not isCheckAdd Then
                                    Continue For
                                Else
                                    Exit For
                                End If
                            Next
                            '满足条件，现将相交的都打断
                            If isCheckAdd Then
                                Dim mepcurve1, mepcurve2, mepcurve3 As Curve
                                mepcurve1 = CType(pipe11.Location, LocationCurve).Curve
                                mepcurve2 = CType(pipe22.Location, LocationCurve).Curve
                                mepcurve3 = CType(pipe33.Location, LocationCurve).Curve
                                Dim unmepcur1, unmepcur2, unmepcur3 As Curve
                                ' Unbounded clones let each run pipe's line be intersected with
                                ' the branch line even when the drawn pipes stop short of each
                                ' other.
                                unmepcur1 = mepcurve1.Clone
                                unmepcur2 = mepcurve2.Clone
                                unmepcur3 = mepcurve3.Clone
                                unmepcur1.MakeUnbound()
                                unmepcur2.MakeUnbound()
                                unmepcur3.MakeUnbound()
                                Dim results12, results13 As New IntersectionResultArray
                                ' results12 receives the meeting point of pipe11's line with
                                ' pipe33's, and results13 that of pipe22's line with pipe33's.
                                Dim isin12Curve As SetComparisonResult = unmepcur1.Intersect(unmepcur3, results12)

                                Dim insin23Curve As SetComparisonResult = unmepcur2.Intersect(unmepcur3, results13)
                                ' A result is found only when both run lines meet the branch line.
                                If isin12Curve = SetComparisonResult.Overlap AndAlso insin23Curve = SetComparisonResult.Overlap Then


                                    Dim pt12, pt23 As XYZ
                                    pt12 = results12.Item(0).XYZPoint
                                    pt23 = results13.Item(0).XYZPoint
                                    '小于0.01认为是同一点
                                    If pt12.DistanceTo(pt23) < 0.01 Then
                                        '判断直径是否一致
                                        If (CType(pipe11, MEPCurve).Diameter) = CType(pipe22, MEPCurve).Diameter Then
                                            ' 检测110是否满足相连条件
                                            Dim isConnect = False
                                            ' isConnect is passed ByRef and comes back True when
                                            ' pipe22 was merged into pipe11 and deleted. It comes
                                            ' back False when a transition fitting joined them.
                                            ' Either way, the geometry of both pipes has already
                                            ' changed.
                                            ConnectCollinearPipe(pipe11, pipe22, pt12, isConnect)
                                            If isConnect Then
                                                Dim isPtInPipe11 As Boolean
                                                isPtInPipe11 = IsXYZInLine(pipe11, pt12, False)
                                                ' The run is now a single pipe, so a tee is built on
                                                ' pipe11 at the meeting point, with pipe33 as the
                                                ' branch.
                                                If isPtInPipe11 Then
                                                    Dim breakCurve1 As Line = Line.CreateBound(mepcurve3.GetEndPoint(0), pt12)
                                                    Dim breakCurve2 As Line = Line.CreateBound(mepcurve3.GetEndPoint(1), pt12)
                                                    pipeConnectResult = CreateTeeFitting(pipe11, pipe33, pt12)
                                                End If
                                            Else
                                                Dim isPtInPipe11 As Boolean
                                                isPtInPipe11 = IsXYZInLine(pipe11, pt12, False)
                                                Dim isPtInPipe22 As Boolean
                                                isPtInPipe22 = IsXYZInLine(mepcurve2, pt12, False)

                                                ' 情形一：只有一个点在曲线上
                                                If isPtInPipe11 AndAlso Not isPtInPipe22 Then
                                                    pipeConnectResult = CreateTeeFitting(pipe11, pipe33, pt12)
                                                ElseIf Not isPtInPipe11 AndAlso isPtInPipe22 Then
                                                    pipeConnectResult = CreateTeeFitting(pipe33, pipe11, pt12)
                                                ElseIf isPtInPipe11 AndAlso isPtInPipe22 Then

                                                End If

                                            End If
                                        Else
                                            Dim isPtInPipe11 As Boolean
                                            isPtInPipe11 = IsXYZInLine(pipe11, pt12, False)
                                            Dim isPtInPipe22 As Boolean
                                            isPtInPipe22 = IsXYZInLine(mepcurve2, pt12, False)

                                            If isPtInPipe11 AndAlso Not isPtInPipe22 Then

                                            ElseIf isPtInPipe11 AndAlso isPtInPipe22 Then

                                            ElseIf Not isPtInPipe11 AndAlso isPtInPipe22 Then

                                            ElseIf Not isPtInPipe11 AndAlso Not isPtInPipe22 Then
                                                Dim pipen11, pipen12, pipen21, pipen22 As XYZ
                                                pipen11 = CType(CType(pipe11, Element).Location, LocationCurve).Curve.GetEndPoint(0)
                                                pipen12 = CType(CType(pipe11, Element).Location, LocationCurve).Curve.GetEndPoint(1)
                                                ' Each run pipe keeps the endpoint farther from
                                                ' pt12. Example: (0,0,0)→(5,0,0) with pt12 at
                                                ' (6,0,0) gives distances 6 and 1, so the pipe
                                                ' becomes (0,0,0)→(6,0,0).
                                                If pipen11.DistanceTo(pt12) < pipen12.DistanceTo(pt12) Then
                                                    CType(CType(pipe11, Element).Location, LocationCurve).Curve = Line.CreateBound(pt12, pipen12)
                                                Else
                                                    CType(CType(pipe11, Element).Location, LocationCurve).Curve = Line.CreateBound(pipen11, pt12)
                                                End If
                                                pipen21 = CType(CType(pipe22, Element).Location, LocationCurve).Curve.GetEndPoint(0)
                                                pipen22 = CType(CType(pipe22, Element).Location, LocationCurve).Curve.GetEndPoint(1)
                                                If pipen21.DistanceTo(pt12) < pipen22.DistanceTo(pt12) Then
                                                    CType(CType(pipe22, Element).Location, LocationCurve).Curve = Line.CreateBound(pt12, pipen22)
                                                Else
                                                    CType(CType(pipe22, Element).Location, LocationCurve).Curve = Line.CreateBound(pipen21, pt12)
                                                End If
                                                pipeConnectResult = pipeCon.MEPCurveTee(pipe11, pipe22, pipe33)

                                            End If
                                        End If
                                    End If

                                End If

                            End If

                        End If

                    ElseIf pickRefs.Count = 4 Then
                        ' Four picks are passed straight to the cross helper with no geometric
                        ' preparation here.
                        pipe1 = uiDoc.Document.GetElement(pickRefs(0).ElementId)
                        pipe2 = uiDoc.Document.GetElement(pickRefs(1).ElementId)
                        pipe3 = uiDoc.Document.GetElement(pickRefs(2).ElementId)
                        pipe4 = uiDoc.Document.GetElement(pickRefs(3).ElementId)
                        pipeConnectResult = pipeCon.MEPCurveCross(pipe1, pipe2, pipe3, pipe4)
                    Else
                        ' Any other count only shows a message; the transaction still commits with
                        ' no changes.
                        TaskDialog.Show("提示", "请选择 2 至 4 根")
                    End If
                End If
                ' Commit keeps every trim, copy, deletion and fitting made above as one undoable
                ' step.
                ts.Commit()

            Catch ex As Exception
                ' Any exception from the API calls above rolls back all partial edits, including
                ' copied and deleted pipes.
                TaskDialog.Show("提示", "生成失败")
                ts.RollBack()
            End Try
        End Using
    End Sub

    Private Sub BreakPipeConnetor(ByVal pipeObj As Pipe)
        Dim connectorSet As ConnectorSet = pipeObj.ConnectorManager.Connectors
        For Each con As Connector In connectorSet
            If con.IsConnected Then

            End If
        Next
    End Sub

    ''' <summary>
    ''' Joins a branch pipe (pipe2) to a run pipe (pipe1) at incertPt. pipe2 is first stretched or
    ''' trimmed so that its end nearer incertPt lands on it. The run is then split into a tee,
    ''' turned into an elbow, or rejected, depending on how far incertPt lies from each end of
    ''' pipe1. pipe2 stays modified even when the method returns False.
    ''' </summary>
    Private Function CreateTeeFitting(ByVal pipe1 As Pipe, pipe2 As Pipe, incertPt As XYZ) As Boolean

        Dim mepCurve1 As Curve = CType(pipe1.Location, LocationCurve).Curve
        Dim mepCurve2 As Curve = CType(pipe2.Location, LocationCurve).Curve
        Dim newCurve2 As Line
        ' The branch keeps its endpoint farther from incertPt, so the near end moves onto the run.
        If mepCurve2.GetEndPoint(0).DistanceTo(incertPt) < mepCurve2.GetEndPoint(1).DistanceTo(incertPt) Then
            newCurve2 = Line.CreateBound(incertPt, mepCurve2.GetEndPoint(1))
        Else
            newCurve2 = Line.CreateBound(mepCurve2.GetEndPoint(0), incertPt)
        End If
        CType(pipe2.Location(), LocationCurve).Curve = newCurve2

        '在pipe1上任选一点加管件，然后创建弯头连接
        Dim copyNewLength1 As Double = mepCurve1.GetEndPoint(0).DistanceTo(incertPt)
        Dim copyNewLength2 As Double = incertPt.DistanceTo(mepCurve1.GetEndPoint(1))


        Dim newCurve, newCurve3 As Line
        Dim pipeCon As PipeConnectionCommon = New PipeConnectionCommon(doc)

        ' Segments shorter than 0.2 (internal feet) are treated as absent. Example: run
        ' (0,0,0)→(10,0,0) with incertPt (4,0,0) gives 4 and 6, so the run is split and a tee is
        ' made. With incertPt (0.1,0,0) the start side is dropped, the run becomes
        ' (0.1,0,0)→(10,0,0) and an elbow is made.
        Dim dislimit As Double = 0.2
        If copyNewLength1 < dislimit Then
            newCurve = Nothing
        Else
            newCurve = Line.CreateBound(mepCurve1.GetEndPoint(0), incertPt)
        End If
        If copyNewLength2 < dislimit Then
            ' Both sides are shorter than the limit, so there is no run left to connect and False
            ' is returned.
            If newCurve Is Nothing Then
                Return False
            End If
            ' Only the start side is long enough; the run is used as it is and elbowed to the
            ' branch.
            Return pipeCon.MEPCurveElbow(pipe1, pipe2)

        Else
            If newCurve Is Nothing Then
                newCurve3 = Line.CreateBound(incertPt, mepCurve1.GetEndPoint(1))
                CType(pipe1.Location, LocationCurve).Curve = newCurve3
                Return pipeCon.MEPCurveElbow(pipe1, pipe2)
            Else
                newCurve3 = Line.CreateBound(incertPt, mepCurve1.GetEndPoint(1))

                ' Both sides are long enough: an in-place copy takes incertPt→end, the original
                ' keeps start→incertPt, and this form's own MEPCurveTee builds the tee.
                Dim pipe11 As Pipe = doc.GetElement(System.Linq.Enumerable.ElementAt(Of ElementId)(ElementTransformUtils.CopyElement(
                    doc, pipe1.Id, New XYZ(0, 0, 0)), 0))
                CType(pipe11.Location(), LocationCurve).Curve = newCurve3
                CType(pipe1.Location(), LocationCurve).Curve = newCurve

                Return MEPCurveTee(pipe1, pipe11, pipe2)
            End If

        End If

    End Function
    ''' <summary>
    ''' Joins two collinear MEP curves across their gap. The facing ends of both are moved to the
    ''' midpoint between them, and a transition fitting is tried on the connectors there. If no
    ''' fitting results and the diameters match, pipe1 is stretched over both far ends and pipe2 is
    ''' deleted, with isDeleltePipe2 set to True. Returns True when either happened.
    ''' </summary>
    Private Function ConnectCollinearPipe(ByVal pipe1 As MEPCurve, pipe2 As MEPCurve, incertPt As XYZ, ByRef isDeleltePipe2 As Boolean)
        Dim ptfirst11, ptfirst12, ptfirst21, ptfirst22 As XYZ
        ptfirst11 = CType(CType(pipe1, Element).Location, LocationCurve).Curve.GetEndPoint(0)
        Dim ptfirstcopy11 As XYZ
        ' Value copies of pipe1's original endpoints are taken before its curve is reassigned, so
        ' they can later fix the direction of the merged pipe.
        ptfirstcopy11 = New XYZ(ptfirst11.X, ptfirst11.Y, ptfirst11.Z)
        ptfirst12 = CType(CType(pipe1, Element).Location, LocationCurve).Curve.GetEndPoint(1)
        Dim ptfirstcopy12 As XYZ
        ptfirstcopy12 = New XYZ(ptfirst12.X, ptfirst12.Y, ptfirst12.Z)

        ptfirst21 = CType(CType(pipe2, Element).Location, LocationCurve).Curve.GetEndPoint(0)
        ptfirst22 = CType(CType(pipe2, Element).Location, LocationCurve).Curve.GetEndPoint(1)

        Dim iK1 As Boolean
        Dim iK2 As Boolean
        ' 选择最近的点作为连接点，并且延长延长线
        Dim ptfirst1, ptfirst2 As XYZ

        ' Same facing-end selection as in OperationElement. iK1 and iK2 record whether each pipe's
        ' start point is its facing end, which decides which end moves to the midpoint.
        If ptfirst11.DistanceTo(ptfirst21) < ptfirst12.DistanceTo(ptfirst21) Then
            iK1 = True
            ptfirst1 = ptfirst11
            ptfirst2 = ptfirst12
        Else
            ptfirst1 = ptfirst12
            ptfirst2 = ptfirst11
        End If
        Dim ptlast1, ptlast2 As XYZ

        If ptfirst21.DistanceTo(ptfirst11) < ptfirst22.DistanceTo(ptfirst11) Then
            iK2 = True
            ptlast1 = ptfirst21
            ptlast2 = ptfirst22
        Else
            ptlast1 = ptfirst22
            ptlast2 = ptfirst21
        End If

        Dim incertPtone As XYZ = New XYZ(0.5 * (ptfirst1.X + ptlast1.X), 0.5 * (ptfirst1.Y + ptlast1.Y), 0.5 * (ptfirst1.Z + ptlast1.Z))

        ' Example: pipe1 (0,0,0)→(10,0,0) and pipe2 (12,0,0)→(20,0,0) give iK1 False and iK2 True.
        ' pipe1 becomes (0,0,0)→(11,0,0) and pipe2 becomes (11,0,0)→(20,0,0).
        If iK1 Then
            CType(pipe1.Location(), LocationCurve).Curve = Line.CreateBound(incertPtone, ptfirst12)
        Else
            CType(pipe1.Location(), LocationCurve).Curve = Line.CreateBound(ptfirst11, incertPtone)
        End If
        If iK2 Then
            CType(pipe2.Location(), LocationCurve).Curve = Line.CreateBound(incertPtone, ptlast2)
        Else
            CType(pipe2.Location(), LocationCurve).Curve = Line.CreateBound(ptfirst21, incertPtone)
        End If


        Dim isMergeConnectorSuccess As Boolean = False
        ' After the moves, each pipe has a connector at the midpoint, and these are the ones the
        ' transition joins.
        Dim pipeCon1 As Connector = GetMEPCurveConnectorByCloseXYZ(pipe1, incertPtone, isMergeConnectorSuccess)
        Dim pipeCon2 As Connector = GetMEPCurveConnectorByCloseXYZ(pipe2, incertPtone, isMergeConnectorSuccess)

        Dim insertInstance As FamilyInstance = doc.Create.NewTransitionFitting(pipeCon1, pipeCon2)
        Dim isConnectSuccess As Boolean = False
        ' A Nothing result falls back to merging, but only for equal diameters; otherwise False is
        ' returned and both pipes stay trimmed to the midpoint.
        If insertInstance Is Nothing Then
            If pipe1.Diameter = pipe2.Diameter Then
                ' The merged line runs between the two far ends, ordered so that pipe1's original
                ' start stays its start. In the example ptfirst2 = (0,0,0) equals the saved start,
                ' so pipe1 becomes (0,0,0)→(20,0,0).
                If ptfirstcopy11.DistanceTo(ptfirst2) = 0 Then
                    CType(pipe1.Location(), LocationCurve).Curve = Line.CreateBound(ptfirst2, ptlast2)
                ElseIf ptfirstcopy12.DistanceTo(ptfirst2) = 0 Then
                    CType(pipe1.Location(), LocationCurve).Curve = Line.CreateBound(ptlast2, ptfirst2)
                Else
                    If ptfirstcopy11.DistanceTo(ptfirst2) < ptfirstcopy11.DistanceTo(ptlast2) Then
                        CType(pipe1.Location(), LocationCurve).Curve = Line.CreateBound(ptfirst2, ptlast2)
                    Else
                        CType(pipe1.Location(), LocationCurve).Curve = Line.CreateBound(ptlast2, ptfirst2)
                    End If
                End If
                ' pipe2 is removed only after pipe1 covers its span.
                doc.Delete(pipe2.Id)
                isConnectSuccess = True
                isDeleltePipe2 = True
            End If

        Else
            isConnectSuccess = True
            isDeleltePipe2 = False


        End If


        Return isConnectSuccess
    End Function

    Private Sub GDConnectFrm_Load_1(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Marks the form closed and then calls SimulateKeyboard.SendESC.
    ''' </summary>
    Private Sub GDConnectFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        isClose = True

        PeltaTia.SimulateKeyboard.SendESC()
    End Sub
    ''' <summary>
    ''' 三通链接，主管+主管+支管连接，不区分相邻管大小，如一根管被打断，则判定被打断的为主管，需保证被打断的管与链接管保持共线
    ''' </summary>
    ''' <param name="mepCur1">被打断的管</param>
    ''' <param name="mepCur2">连接的主管</param>
    ''' <param name="mepCur3">连接的支管</param>
    ''' <returns></returns>
    Public Function MEPCurveTee(mepCur1 As MEPCurve, mepCur2 As MEPCurve, mepCur3 As MEPCurve) As Boolean
        ' The body runs in four steps. It finds which two of the three curves are collinear,
        ' making them the run and the third one the branch. It raises all three to the largest
        ' size and connects a tee to the run connectors. For a non-perpendicular branch, a
        ' temporary virtual curve is used, and the fitting's angle is then set and reconnected. On
        ' success and on fitting failure, MEPCurveRollBackInfo restores the sizes and removes the
        ' virtual curve. resultMsg is only assigned locally.
        Dim resultMsg As ResultMessage = ResultMessage.UnknownError
        Dim functionResult As Boolean = True
        '定义共线的两个MEPCurve及偏线的MEPCurve
        Dim isConnector1 As Boolean = False '线一是否作为共线模式连接点
        Dim isConnector2 As Boolean = False '线二是否作为共线模式连接点
        Dim isTeeConnector As Boolean = False '支管是否作为共线模式连接点
        Dim vec2PipePt1 As XYZ = Nothing '存储共线首尾点靠近支管的线一的点
        Dim vec1PipePt1 As XYZ = Nothing '存储共线首尾点靠近支管的线二的点
        Dim vec2PipeVecPt_Reduce As XYZ = Nothing
        Dim vec1Pipe2Pt1 As XYZ = Nothing
        Dim vec2Pipe2Pt1 As XYZ = Nothing
        Dim newVec2PipePt As XYZ = Nothing
        Dim unconnectorCon1 As Connector = Nothing
        Dim unconnectorCon2 As Connector = Nothing
        Dim unconnectorTee2PipeVecCon As Connector = Nothing
        Dim mepCUrveLine1 As Line = Nothing
        Dim mepCUrveLine2 As Line = Nothing
        Dim mepCUrveLine3 As Line = Nothing
        Dim first2PipeMEPCur As MEPCurve = Nothing
        Dim first1PipeMEPCur As MEPCurve = Nothing
        Dim teeMEPCur As MEPCurve = Nothing
        Dim firstEmptyPipeMEPCur As MEPCurve = Nothing '偏线虚拟管

        Dim mepCurveParameters As New List(Of MEPCurveParameter)
        Dim curMEPCurveList As New List(Of MEPCurve)
        Dim newAngle As Double = 0


        Dim mepCurLine1 = ToLineByMEPCurve(mepCur1)
        Dim mepCurLine2 = ToLineByMEPCurve(mepCur2)
        Dim mepCurLine3 = ToLineByMEPCurve(mepCur3)

        ' The pairs (1,2), (1,3) and (2,3) are tested in that order with the tolerance arguments
        ' 1.745329 and 0.01. The first collinear pair is the run and the leftover curve is the
        ' branch. If no pair is collinear, the method returns False before changing anything.
        If IsLineCollinear(mepCurLine1, mepCurLine2, 1.745329, 0.01) Then
            ' Within the run pair, the curve with the larger GetLineRecentlyPtAngle against the
            ' branch becomes first2PipeMEPCur, which later anchors the branch test and the virtual
            ' curve.
            If GetLineRecentlyPtAngle(mepCurLine2, mepCurLine3) > GetLineRecentlyPtAngle(mepCurLine1, mepCurLine3) Then
                first2PipeMEPCur = mepCur2
                first1PipeMEPCur = mepCur1
            Else
                first2PipeMEPCur = mepCur1
                first1PipeMEPCur = mepCur2
            End If
            teeMEPCur = mepCur3
        ElseIf IsLineCollinear(mepCurLine1, mepCurLine3, 1.745329, 0.01) Then
            If GetLineRecentlyPtAngle(mepCurLine3, mepCurLine2) > GetLineRecentlyPtAngle(mepCurLine1, mepCurLine2) Then
                first2PipeMEPCur = mepCur3
                first1PipeMEPCur = mepCur1
            Else
                first2PipeMEPCur = mepCur1
                first1PipeMEPCur = mepCur3
            End If
            teeMEPCur = mepCur2
        ElseIf IsLineCollinear(mepCurLine2, mepCurLine3, 1.745329, 0.01) Then
            If GetLineRecentlyPtAngle(mepCurLine3, mepCurLine1) > GetLineRecentlyPtAngle(mepCurLine2, mepCurLine1) Then
                first2PipeMEPCur = mepCur3
                first1PipeMEPCur = mepCur2
            Else
                first2PipeMEPCur = mepCur2
                first1PipeMEPCur = mepCur3
            End If
            teeMEPCur = mepCur1
        Else
            resultMsg = ResultMessage.InvalidOperationExceptionTwo
            Return False
        End If

        ' mepCUrveLine1 is first2PipeMEPCur, mepCUrveLine2 is first1PipeMEPCur and mepCUrveLine3
        ' is the branch; later calls depend on this order.
        mepCUrveLine1 = ToLineByMEPCurve(first2PipeMEPCur)
        mepCUrveLine2 = ToLineByMEPCurve(first1PipeMEPCur)
        mepCUrveLine3 = ToLineByMEPCurve(teeMEPCur)

        curMEPCurveList.Add(first2PipeMEPCur)
        curMEPCurveList.Add(first1PipeMEPCur)
        curMEPCurveList.Add(teeMEPCur)

        Dim paraNameList As New List(Of String)

        ' Size parameters are looked up by their Chinese names: diameter for pipes and round
        ' ducts, width and height for rectangular ducts and cable trays, and the nominal-diameter
        ' name for conduits. Other curve types get an empty list, so no sizes are changed.
        If TypeOf first2PipeMEPCur Is Pipe Then
            paraNameList.Add("直径")
        ElseIf TypeOf first2PipeMEPCur Is Duct Then
            If ElementCommon.GetElementSectionShape(doc, first2PipeMEPCur) = "圆形" Then
                paraNameList.Add("直径")
            Else
                paraNameList.Add("宽度")
                paraNameList.Add("高度")
            End If
        ElseIf TypeOf first2PipeMEPCur Is CableTray Then
            paraNameList.Add("宽度")
            paraNameList.Add("高度")
        ElseIf TypeOf first2PipeMEPCur Is Conduit Then
            paraNameList.Add("直径(公称尺寸)")
        End If

        Dim mepCurParameter As MEPCurveParameter = Nothing
        Dim para As Parameter = Nothing
        ' Records each curve's current size values by element id before anything is changed, so
        ' they can be written back later; parameters the curve lacks are skipped.
        For Each mepCur As MEPCurve In curMEPCurveList
            mepCurParameter = New MEPCurveParameter
            mepCurParameter.ElemId = mepCur.Id
            For Each paraName As String In paraNameList
                para = mepCur.LookupParameter(paraName)
                If para Is Nothing Then
                    Continue For
                Else
                    mepCurParameter.ParamDic.Add(paraName, para.AsDouble)
                End If
            Next
            mepCurveParameters.Add(mepCurParameter)
        Next


        Dim outMaxParameterValue As Double = 0 '用于记录最大的管径/管宽
        ' Except for ducts, every size parameter on all three curves is set to the largest
        ' recorded value for that name. Example: pipe diameters 100, 100 and 50 become 100 on all
        ' three while the tee is made, and are restored afterwards.
        If first2PipeMEPCur.Category.Id.IntegerValue <> BuiltInCategory.OST_DuctCurves Then
            For Each mepCur As MEPCurve In curMEPCurveList
                For Each paraName As String In paraNameList
                    ' The maximum is taken over the snapshot rather than the live values, so it
                    ' stays the same even after the first curves have been raised.
                    mepCurveParameters.Where(Function(x) x.ParamDic.Keys.Contains(paraName)).ToList().ForEach(Function(x)
                                                                                                                  If x.ParamDic(paraName) > outMaxParameterValue Then
                                                                                                                      outMaxParameterValue = x.ParamDic(paraName)
                                                                                                                  End If
                                                                                                              End Function)
                    para = mepCur.LookupParameter(paraName)
                    If para Is Nothing Then
                        Continue For
                    Else
                        para.Set(outMaxParameterValue)
                        outMaxParameterValue = 0
                    End If
                Next
            Next
        End If

        '获取等效链接点和连接线

        Try
            ' vec2PipePt1 is the locator for the run connector of first2PipeMEPCur facing the
            ' branch, and vec1PipePt1 plays the same role for first1PipeMEPCur.
            LineNearbyPt(mepCUrveLine3, mepCUrveLine1, False, vec2PipePt1, vec1Pipe2Pt1)
            '获取firstpipe的连接间
            unconnectorCon1 = GetMEPCurveConnectorByXYZ(first2PipeMEPCur, vec2PipePt1, isConnector1)
            LineNearbyPt(mepCUrveLine3, mepCUrveLine2, False, vec1PipePt1)
            unconnectorCon2 = GetMEPCurveConnectorByXYZ(first1PipeMEPCur, vec1PipePt1, isConnector2)

        Catch ex As Exception
            Return False
        End Try

        Dim vec2PipePt1_zero As XYZ = Nothing
        ' A branch that is not perpendicular to the run (tolerance 0.01) cannot be fitted
        ' directly, so a temporary copy of the branch is laid out from the run/branch meeting
        ' point. That copy supplies the tee's third connector, and CreateVirtualMEPCurve sets
        ' newAngle.
        If Not IsLineVertical(mepCUrveLine1, mepCUrveLine3, 0.01) Then

            firstEmptyPipeMEPCur = CreateVirtualMEPCurve(first2PipeMEPCur, teeMEPCur, newAngle, vec2PipePt1_zero)
            unconnectorTee2PipeVecCon = GetMEPCurveConnectorByXYZ(firstEmptyPipeMEPCur, vec2PipePt1_zero, isTeeConnector)


        Else
            ' For a perpendicular branch, its own connector nearest the run line is used, and
            ' newAngle stays 0.
            Dim newLine As Line = ToLineByMEPCurve(teeMEPCur)
            LineNearbyPt(mepCUrveLine1, newLine, False, vec2PipeVecPt_Reduce, newVec2PipePt)
            unconnectorTee2PipeVecCon = GetMEPCurveConnectorByXYZ(teeMEPCur, vec2PipeVecPt_Reduce, isTeeConnector)
        End If
        '生成管件
        Dim teeFitting As Element = Nothing
        '创建三通件
        Try
            ' The three API exception types are caught and recorded so the code below can clean up
            ' instead of the exception reaching the caller's rollback.
            teeFitting = doc.Create.NewTeeFitting(unconnectorCon1, unconnectorCon2, unconnectorTee2PipeVecCon)
        Catch ex1 As ArgumentNullException
            resultMsg = ResultMessage.ArgumentNullException
            functionResult = False
        Catch ex2 As ArgumentException
            resultMsg = ResultMessage.ArgumentException
            functionResult = False
        Catch ex3 As InvalidOperationException
            resultMsg = ResultMessage.InvalidOperationExceptionOne
            functionResult = False
        End Try
        ' Either failure path deletes the virtual curve and restores the original sizes before
        ' returning False.
        If teeFitting Is Nothing AndAlso Not functionResult Then
            '三通创建失败去除虚拟件，还原属性方法
            MEPCurveRollBackInfo(curMEPCurveList, mepCurveParameters, paraNameList, firstEmptyPipeMEPCur)
            Return False
        ElseIf teeFitting Is Nothing AndAlso functionResult Then
            MEPCurveRollBackInfo(curMEPCurveList, mepCurveParameters, paraNameList, firstEmptyPipeMEPCur)
            resultMsg = ResultMessage.InvalidOperationExceptionOne
            Return False
        Else
            '判断两根主管是否存在角度，即七点占角度为零，只要两根主管是一个圆心角，即一根管只有始末一侧
            If newAngle <> 0 Then
                Dim teeConList As List(Of Connector) = ElementCommon.GetElementsConnectorBunsenList(teeFitting)
                Dim mepCurConList As New List(Of Connector)
                mepCurConList.Add(unconnectorCon1)
                mepCurConList.Add(unconnectorCon2)
                Dim contrastConInfoList As New List(Of ContrastConnectorInfo)
                ' Records which tee connector is joined to each run connector, so the same pairs
                ' can be reconnected after the angle changes.
                For Each teeCon As Connector In teeConList
                    For Each mepCurCon As Connector In mepCurConList
                        If teeCon.IsConnectedTo(mepCurCon) Then
                            Dim contrastConInfo As New ContrastConnectorInfo
                            contrastConInfo.OriginalConnector = teeCon
                            contrastConInfo.ContrastConnector = mepCurCon
                            contrastConInfoList.Add(contrastConInfo)
                        End If
                    Next
                Next
                If firstEmptyPipeMEPCur IsNot Nothing AndAlso firstEmptyPipeMEPCur.IsValidObject Then
                    ' The virtual curve is deleted before the free connector is looked up, so the
                    ' tee connector it occupied is the one reported as unconnected.
                    doc.Delete(firstEmptyPipeMEPCur.Id)
                End If
                Dim teeNoConnector As Connector = ElementCommon.GetElementsNoConnector(teeFitting)(0)
                For Each contrastItem As ContrastConnectorInfo In contrastConInfoList
                    ' The run connections are undone while the angle parameter changes and
                    ' restored right after.
                    contrastItem.OriginalConnector.DisconnectFrom(contrastItem.ContrastConnector)
                Next

                Try
                    ' A fitting family without an "角度" (angle) parameter cannot be set to the
                    ' branch angle, so the tee is deleted and the method fails.
                    Dim teeCheckAnglePara As Parameter = teeFitting.LookupParameter("角度")
                    If teeCheckAnglePara Is Nothing Then
                        doc.Delete(teeFitting.Id)
                        MEPCurveRollBackInfo(curMEPCurveList, mepCurveParameters, paraNameList, firstEmptyPipeMEPCur)
                        resultMsg = ResultMessage.NotFoundParameterFault
                        Return False
                    End If
                    teeCheckAnglePara.Set(newAngle)
                    '获取支管与共线管的垂点，判断连接点是主管，还是次管
                    Dim pipe1CheckPt As XYZ = GetCurveExtendIntersectionPoint(mepCUrveLine1, mepCUrveLine3)
                    Dim pipe1CheckLine As Line = Line.CreateBound(pipe1CheckPt, teeNoConnector.Origin)
                    If Not IsLineCollinearNoIntersection(pipe1CheckLine, mepCUrveLine3, False) Then
                        teeCheckAnglePara.Set(Math.PI - newAngle)
                    End If
                    For Each teeConnPt As ContrastConnectorInfo In contrastConInfoList
                        teeConnPt.OriginalConnector.ConnectTo(teeConnPt.ContrastConnector)
                    Next

                    ' The real branch connector nearest the run line is connected to the tee's
                    ' free connector, taking the place of the deleted virtual curve.
                    Dim teeMEPTwoLine As Line = ToLineByMEPCurve(teeMEPCur)
                    LineNearbyPt(mepCUrveLine1, teeMEPTwoLine, False, vec2PipeVecPt_Reduce, newVec2PipePt)
                    Dim teeMEPTwoCon As Connector = GetMEPCurveConnectorByXYZ(teeMEPCur, vec2PipeVecPt_Reduce, isTeeConnector)
                    teeMEPTwoCon.ConnectTo(teeNoConnector)
                Catch ex As Exception
                    ' On any failure in the angle step, the tee is removed if it still exists and
                    ' the sizes are restored.
                    If teeFitting IsNot Nothing AndAlso teeFitting.IsValidObject Then
                        doc.Delete(teeFitting.Id)
                    End If
                    MEPCurveRollBackInfo(curMEPCurveList, mepCurveParameters, paraNameList, firstEmptyPipeMEPCur)
                    resultMsg = ResultMessage.ArgumentNullException
                    Return False
                End Try
            End If
            ' Also runs on success: the recorded sizes are written back to all three curves, and a
            ' remaining virtual curve is removed.
            MEPCurveRollBackInfo(curMEPCurveList, mepCurveParameters, paraNameList, firstEmptyPipeMEPCur)
            resultMsg = ResultMessage.Success
            Return True
        End If
    End Function
    ''' <summary>
    ''' Snapshot of one curve's size values, keyed by parameter name, so they can be restored by
    ''' element id.
    ''' </summary>
    Private Class MEPCurveParameter
        Public Sub New()
            Me.ElemId = Nothing
            Me.ParamDic = New Dictionary(Of String, Double)
        End Sub
        Public ElemId As ElementId
        Public ParamDic As Dictionary(Of String, Double)
    End Class
    ''' <summary>
    ''' One recorded connection between a fitting connector (OriginalConnector) and the curve
    ''' connector it was joined to (ContrastConnector).
    ''' </summary>
    Public Class ContrastConnectorInfo
        Public Property OriginalConnector As Connector
        Public Property ContrastConnector As Connector
    End Class
    ''' <summary>
    ''' Deletes delElem if it is still a valid element, then writes each curve's recorded values
    ''' back to its parameters. Curves without a snapshot and parameters the curve lacks are
    ''' skipped.
    ''' </summary>
    Private Sub MEPCurveRollBackInfo(mepCurList As List(Of MEPCurve), empCurParaList As List(Of MEPCurveParameter), paraNameList As List(Of String), delElem As Element)
        If delElem IsNot Nothing AndAlso delElem.IsValidObject Then
            doc.Delete(delElem.Id)
        End If

        Dim mepCurParameter As MEPCurveParameter = Nothing
        Dim mepCurPara As Parameter = Nothing
        Dim value As Double = 0

        For Each mepCur As MEPCurve In mepCurList

            For Each paraName As String In paraNameList

                ' The snapshot is found by element id, which is why MEPCurveParameter stores
                ' ElemId.
                mepCurParameter = empCurParaList.Where(Function(x) x.ElemId = mepCur.Id).FirstOrDefault
                If mepCurParameter IsNot Nothing Then
                    mepCurPara = mepCur.LookupParameter(paraName)
                    If mepCurPara Is Nothing Then
                        Continue For
                    Else
                        value = mepCurParameter.ParamDic(paraName)
                        mepCurPara.Set(value)
                    End If

                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' 制作管件的虚拟管线作为连接远点
    ''' </summary>
    ''' <param name="mepCur1">第一根管线（偏线）</param>
    ''' <param name="mepCur2">第二根管线（支管）</param>
    ''' <param name="angValue">夹角</param>
    ''' <param name="zjPt">交点</param>
    ''' <returns></returns>
    Private Function CreateVirtualMEPCurve(mepCur1 As MEPCurve, mepCur2 As MEPCurve, ByRef angValue As Double, ByRef zjPt As XYZ) As MEPCurve
        ' Lays out the virtual curve from the nearby points between the run line (mepCur1) and the
        ' branch line (mepCur2).
        Dim copyMEPCUrvePipePt1 As XYZ = Nothing '复制管线靠近作为交点的一端
        Dim copyMEPCUrvePipePt2 As XYZ = Nothing '复制管件较远的一端
        Dim vecPipe1Pt As XYZ = Nothing '第一根管线较近的点
        Dim zjPipe1Pt As XYZ = Nothing '主管交点的的垂点
        Dim mepCurLine1 As Line = ToLineByMEPCurve(mepCur1)
        Dim mepCurLine2 As Line = ToLineByMEPCurve(mepCur2)
        LineNearbyPt(mepCurLine2, mepCurLine1, False, copyMEPCUrvePipePt1, vecPipe1Pt)
        LineNearbyPt(mepCurLine1, mepCurLine2, False, copyMEPCUrvePipePt2, zjPipe1Pt)

        '角度的求解
        Dim mepIntersectionPt As XYZ = GetCurveExtendIntersectionPoint(mepCurLine1, mepCurLine2)
        Dim pt1 As XYZ = mepIntersectionPt - vecPipe1Pt
        Dim pt2 As XYZ = mepIntersectionPt - zjPipe1Pt
        Dim pt3 As XYZ = GetLineVerticalPt(mepCurLine1, zjPipe1Pt)
        Dim mainPt1 As XYZ = mepIntersectionPt - pt3
        Dim mainPt2 As XYZ = zjPipe1Pt - pt3
        ' This simplifies to mepIntersectionPt + (zjPipe1Pt − pt3). Example: meeting point
        ' (0,0,0), zjPipe1Pt (3,4,0) and pt3 (3,0,0) give mainPt3 = (0,4,0).
        Dim mainPt3 As XYZ = mainPt1.Add(mainPt2) + pt3
        ' angValue is the angle at the meeting point between the directions toward vecPipe1Pt and
        ' toward zjPipe1Pt, in the range 0 to π.
        angValue = pt1.AngleTo(pt2)

        Dim newPipe As MEPCurve = Nothing

        ' The virtual curve is an in-place copy of the branch, so it has the branch's type and
        ' sizes. Its location becomes the line from the meeting point to mainPt3.
        newPipe = doc.GetElement(System.Linq.Enumerable.ElementAt(Of ElementId)(ElementTransformUtils.CopyElement(
        doc, mepCur2.Id, New XYZ(0, 0, 0)), 0))
        Dim newPipelc As LocationCurve = TryCast(newPipe.Location, LocationCurve)
        newPipelc.Curve = Line.CreateBound(mepIntersectionPt, mainPt3)
        zjPt = mepIntersectionPt

        Return newPipe
    End Function
End Class
