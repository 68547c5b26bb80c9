' Joins ducts picked in Revit by adding fittings, driven from a form whose buttons store a mode in
' the Shared iState and raise an external event; the ExecuteEventFGConnect handler behind that
' event can reach the form through its Shared CurrentFrm. OperationElement box-selects ducts and
' makes all edits of one run inside one transaction, committed only when the chosen path reports
' success. In connect mode the number and geometry of the picks choose the fitting: transition or
' merge for collinear pairs, tee, cross or elbow at a crossing, elbow otherwise, tee for three and
' cross for four. Ducts are split by copying them in place and giving each copy part of the
' original location curve. MEPCurveTee raises three curves to a common size, may build a temporary
' perpendicular curve for an angled branch, and restores the saved sizes through
' MEPCurveRollBackInfo.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Electrical
Imports RaldaZa.AzRevitBase.Common
Imports RaldaZa.AzRevitBase.Info

Public Class FGConnectFrm

    Private Sub FGConnectFrm_Load(sender As Object, e As EventArgs)


    End Sub


    ''' <summary>
    ''' 是否点击了关闭窗体
    ''' </summary>
    ''' <remarks></remarks>
    Public isClose As Boolean = False

    ''' <summary>
    ''' Filled only by the UIApplication constructor from the active document at that moment, so
    ''' every later run works on that document even if another becomes active.
    ''' </summary>
    Private document As Document
    Private uiDocument As UIDocument
    Private uiApp As UIApplication
    ''' <summary>
    ''' 加载族实现类
    ''' </summary>
    ''' <remarks></remarks>
    Private eveLoadFamily As ExecuteEventFGConnect

    ' 绑定事件：创建外部事件挂钩
    Private _exEvent As ExternalEvent
    ''' <summary>
    ''' 操作状态  1 为连接  2 为来回弯  3 为合并
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared iState As Integer = 1


    ''' <summary>
    ''' Only runs the designer setup: document, uiDocument, uiApp and _exEvent stay Nothing, so
    ''' OperationElement and the button handlers need a form built through New(UIApplication).
    ''' </summary>
    Public Sub New()
        ' 此调用选项卡设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub


    ''' <summary>
    ''' The handler instance is paired with the ExternalEvent hook here. iState is reset to 1
    ''' (connect) because it is Shared and would otherwise keep the mode left by an earlier form.
    ''' </summary>
    Public Sub New(ByVal revit As UIApplication)
        ' 此调用选项卡设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.uiApp = revit
        Me.uiDocument = revit.ActiveUIDocument
        Me.document = Me.uiDocument.Document
        Me.eveLoadFamily = New ExecuteEventFGConnect

        '对 调用实现类中，外部事件操作  
        ' 生成一个外部IExternalEventHandler接口的子类  
        ' 绑定事件
        Me._exEvent = ExternalEvent.Create(Me.eveLoadFamily)

        '外部事件操作中，使用实现类对象   
        iState = 1
        ' The handler class gets a Shared reference to this form and its close flag is cleared;
        ' FormClosing sets that flag back to True.
        ExecuteEventFGConnect.CurrentFrm = Me
        ExecuteEventFGConnect.isClose = False

    End Sub


    ''' <summary>
    ''' 操作元素
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OperationElement()
        Dim filter = New PipeSelectionFilter(PipeSelectionFilterCategory.Duct, True)
        Dim sel = Me.uiDocument.Selection
        Dim selPipe1 As Element = Nothing
        Dim selPipe2 As Element = Nothing
        Dim selPipe3 As Element = Nothing
        Dim selPipe4 As Element = Nothing
        Dim refSel As IList(Of Reference) = Nothing
        ' One PipeConnectionCommon on the same document serves every fitting call of this run, so
        ' its edits fall inside the transaction opened below.
        Dim pipeCon As New PipeConnectionCommon(Me.document)


        ' PickObjects throws when the prompt is cancelled, for example by the ESC keystrokes the
        ' buttons send; the exception is swallowed, refSel stays Nothing, and the method returns
        ' before any transaction starts.
        Try
            refSel = Nothing
            refSel = sel.PickObjects(ObjectType.Element, filter, "请框要连接的管")

        Catch ex As Exception

        End Try

        If refSel Is Nothing Then
            Return
        End If
        ' An exception jumps to the Catch without Commit or RollBack; leaving the Using block
        ' disposes the still-started transaction, and Revit rolls back a transaction disposed in
        ' that state.
        Using ts As New Transaction(Me.document, "风管连接")
            Try
                Dim isSucceedLink As Boolean = False

                If (ts.Start = TransactionStatus.Started) Then

                    ' Mode 1 (connect) branches on the pick count: 2, 3 or 4. Any other count
                    ' leaves isSucceedLink False, which ends in the failure message and a
                    ' rollback.
                    If iState = 1 Then
                        If refSel.Count = 2 Then
                            selPipe1 = Me.uiDocument.Document.GetElement(refSel(0).ElementId)
                            selPipe2 = Me.uiDocument.Document.GetElement(refSel(1).ElementId)
                            Dim duct1 As MEPCurve = TryCast(selPipe1, MEPCurve)
                            Dim duct2 As MEPCurve = TryCast(selPipe2, MEPCurve)
                            Dim duct1Curve As Curve = (TryCast(duct1.Location, LocationCurve)).Curve
                            Dim duct2Curve As Curve = (TryCast(duct2.Location, LocationCurve)).Curve
                            ' Test order decides the case: a collinear pair gets a transition or
                            ' merge, a perpendicular pair the crossing logic, and every other pair
                            ' an elbow from MEPCurveElbow.
                            If PointLineClass.IsLineCollinear(duct1, duct2, 0.001, 0.01) Then  '共线连接
                                Dim connectPt1 = (TryCast(duct1.Location, LocationCurve)).Curve.GetEndPoint(0)
                                Dim connectPt2 = (TryCast(duct1.Location, LocationCurve)).Curve.GetEndPoint(1)
                                Dim connectPt3 = (TryCast(duct2.Location, LocationCurve)).Curve.GetEndPoint(0)
                                Dim connectPt4 = (TryCast(duct2.Location, LocationCurve)).Curve.GetEndPoint(1)
                                Dim pp1 As XYZ, pp2 As XYZ
                                Dim nearbypt12 As Boolean
                                ' pp1 is duct1's end nearer duct2's first end, pp3 is duct2's end
                                ' nearer duct1's first end. Example: duct1 (0,0,0)-(10,0,0), duct2
                                ' (12,0,0)-(20,0,0): 12 is not below 2, so pp1=(10,0,0); 12 is
                                ' below 20, so pp3=(12,0,0); ptX=(11,0,0).
                                If connectPt1.DistanceTo(connectPt3) < connectPt2.DistanceTo(connectPt3) Then
                                    nearbypt12 = True
                                    pp1 = connectPt1
                                    pp2 = connectPt2
                                Else
                                    pp1 = connectPt2
                                    pp2 = connectPt1
                                End If
                                Dim pp3 As XYZ, pp4 As XYZ
                                Dim nearbypt34 As Boolean
                                If connectPt3.DistanceTo(connectPt1) < connectPt4.DistanceTo(connectPt1) Then
                                    nearbypt34 = True
                                    pp3 = connectPt3
                                    pp4 = connectPt4
                                Else
                                    pp3 = connectPt4
                                    pp4 = connectPt3
                                End If
                                Dim ptX = New XYZ(0.5 * (pp1.X + pp3.X), 0.5 * (pp1.Y + pp3.Y), 0.5 * (pp1.Z + pp3.Z))
                                ' ConnectCollinearPipe takes its meeting point from the pipes'
                                ' endpoints by the same nearest-end rule. The literal True goes to
                                ' a ByRef parameter, so VB passes a temporary and the merge flag
                                ' it sets is not seen here.
                                isSucceedLink = ConnectCollinearPipe(duct1, duct2, ptX, True)
                            ElseIf PointLineClass.IsLineVertical(duct1, duct2, 0.01) Then '垂直连接
                                ' The bounded test separates ducts that really cross (Overlap)
                                ' from ducts that meet only when extended (Disjoint). Equal,
                                ' Subset and Superset have empty bodies and VB cases never fall
                                ' through, so they leave isSucceedLink False.
                                Select Case duct1Curve.Intersect(duct2Curve)
                                    Case SetComparisonResult.Disjoint
                                        ' Unbound clones find where the infinite centre lines meet
                                        ' without altering the ducts' own curves.
                                        Dim ductCurveNoBound As Curve = duct1Curve.Clone()
                                        Dim duct2CurveNoBound As Curve = duct2Curve.Clone()
                                        ductCurveNoBound.MakeUnbound()
                                        duct2CurveNoBound.MakeUnbound()

                                        Dim ducrIntersectionRstArray = New IntersectionResultArray()
                                        Dim result As SetComparisonResult = ductCurveNoBound.Intersect(duct2CurveNoBound, ducrIntersectionRstArray)

                                        ' Only Overlap builds anything; Disjoint sets failure
                                        ' explicitly and the three empty cases leave it False.
                                        Select Case result
                                            Case SetComparisonResult.Disjoint
                                                isSucceedLink = False
                                            Case SetComparisonResult.Equal
                                            Case SetComparisonResult.Subset
                                            Case SetComparisonResult.Superset
                                            Case SetComparisonResult.Overlap
                                                ' pt is where the extended centre lines meet. The
                                                ' bounded duct that contains it is the main: on
                                                ' duct1 only makes duct2 the branch of a tee, on
                                                ' duct2 only makes duct1 the branch, on both gives a
                                                ' cross, on neither an elbow.
                                                Dim pt As XYZ = ducrIntersectionRstArray.Item(0).XYZPoint
                                                Dim isduct1Curve = PointLineClass.IsXYZInLine(duct1Curve, pt, False)
                                                Dim isDuct2Curve = PointLineClass.IsXYZInLine(duct2Curve, pt, False)
                                                If isduct1Curve AndAlso Not isDuct2Curve Then   '第二个为支管
                                                    isSucceedLink = CreateTeeFitting(duct1, duct2, pt)
                                                ElseIf Not isduct1Curve AndAlso isDuct2Curve Then  '第一个为支管
                                                    isSucceedLink = CreateTeeFitting(duct2, duct1, pt)
                                                ElseIf isduct1Curve AndAlso isDuct2Curve Then

                                                    ' CopyElement with a zero translation duplicates
                                                    ' each duct in place; each original and its copy
                                                    ' then take one half of the split at pt, giving four
                                                    ' ducts that meet at pt for MEPCurveCross.
                                                    Dim duct3 As Element = document.GetElement(ElementTransformUtils.CopyElement(document, duct1.Id, New XYZ(0, 0, 0)).ElementAt(0))
                                                    Dim duct4 As Element = document.GetElement(ElementTransformUtils.CopyElement(document, duct2.Id, New XYZ(0, 0, 0)).ElementAt(0))

                                                    Dim line1 As Line = Line.CreateBound(duct1Curve.GetEndPoint(0), pt)
                                                    Dim line2 As Line = Line.CreateBound(pt, duct1Curve.GetEndPoint(1))
                                                    Dim line3 As Line = Line.CreateBound(duct2Curve.GetEndPoint(0), pt)
                                                    Dim line4 As Line = Line.CreateBound(pt, duct2Curve.GetEndPoint(1))
                                                    CType(duct1.Location, LocationCurve).Curve = line1
                                                    CType(duct3.Location, LocationCurve).Curve = line2
                                                    CType(duct2.Location, LocationCurve).Curve = line3
                                                    CType(duct4.Location, LocationCurve).Curve = line4
                                                    isSucceedLink = pipeCon.MEPCurveCross(CType(duct1, MEPCurve), TryCast(duct3, MEPCurve), duct2, TryCast(duct4, MEPCurve))
                                                Else '两连接线未在任意线上
                                                    Dim line1 As Line
                                                    Dim line2 As Line
                                                    ' Each duct keeps its end farther from pt and has
                                                    ' the nearer end moved onto pt. Example: duct1
                                                    ' (0,0,0)-(10,0,0), duct2 (12,2,0)-(12,10,0), pt
                                                    ' (12,0,0): duct1 becomes (0,0,0)-(12,0,0), duct2
                                                    ' (12,0,0)-(12,10,0), and the elbow joins the
                                                    ' connectors at (12,0,0).
                                                    If pt.DistanceTo(duct1Curve.GetEndPoint(0)) < pt.DistanceTo(duct1Curve.GetEndPoint(1)) Then
                                                        line1 = Line.CreateBound(pt, duct1Curve.GetEndPoint(1))
                                                    Else
                                                        line1 = Line.CreateBound(duct1Curve.GetEndPoint(0), pt)
                                                    End If
                                                    If pt.DistanceTo(duct2Curve.GetEndPoint(0)) < pt.DistanceTo(duct2Curve.GetEndPoint(1)) Then
                                                        line2 = Line.CreateBound(pt, duct2Curve.GetEndPoint(1))
                                                    Else
                                                        line2 = Line.CreateBound(duct2Curve.GetEndPoint(0), pt)
                                                    End If
                                                    CType(duct1.Location, LocationCurve).Curve = line1
                                                    CType(duct2.Location, LocationCurve).Curve = line2

                                                    Dim connector1 = PointLineClass.GetMEPCurveConnectorByCloseXYZ(duct1, pt, False)
                                                    Dim connector2 = PointLineClass.GetMEPCurveConnectorByCloseXYZ(duct2, pt, False)
                                                    Dim newDuctElbowFt = Me.document.Create.NewElbowFitting(connector1, connector2)
                                                    isSucceedLink = True
                                                End If
                                        End Select
                                    ' Bounded Overlap means the ducts physically cross, so both
                                    ' are split at the crossing into four pieces.
                                    Case SetComparisonResult.Overlap
                                        Dim ducrIntersectionRstArray = New IntersectionResultArray()
                                        Dim result As SetComparisonResult = duct1Curve.Intersect(duct2Curve, ducrIntersectionRstArray)
                                        Dim pt As XYZ = ducrIntersectionRstArray.Item(0).XYZPoint
                                        Dim duct3 As Duct = document.GetElement(ElementTransformUtils.CopyElement(document, duct1.Id, New XYZ(0, 0, 0)).ElementAt(0))
                                        Dim line1 As Line
                                        Dim line2 As Line
                                        ' The end nearer pt decides orientation: duct1 runs from
                                        ' that end to pt and its copy from pt to the other end, so
                                        ' every piece has one end on pt when MEPCurveCross
                                        ' receives them.
                                        If pt.DistanceTo(duct1Curve.GetEndPoint(0)) < pt.DistanceTo(duct1Curve.GetEndPoint(1)) Then
                                            line1 = Line.CreateBound(duct1Curve.GetEndPoint(0), pt)
                                            line2 = Line.CreateBound(pt, duct1Curve.GetEndPoint(1))
                                        Else
                                            line1 = Line.CreateBound(duct1Curve.GetEndPoint(1), pt)
                                            line2 = Line.CreateBound(pt, duct1Curve.GetEndPoint(0))
                                        End If
                                        CType(duct1.Location, LocationCurve).Curve = line1
                                        CType(duct3.Location, LocationCurve).Curve = line2


                                        Dim line3 As Line
                                        Dim line4 As Line
                                        If pt.DistanceTo(duct2Curve.GetEndPoint(0)) < pt.DistanceTo(duct2Curve.GetEndPoint(1)) Then
                                            line3 = Line.CreateBound(duct2Curve.GetEndPoint(0), pt)
                                            line4 = Line.CreateBound(pt, duct2Curve.GetEndPoint(1))
                                        Else
                                            line3 = Line.CreateBound(duct2Curve.GetEndPoint(1), pt)
                                            line4 = Line.CreateBound(pt, duct2Curve.GetEndPoint(0))
                                        End If

                                        Dim duct4 As Element = document.GetElement(ElementTransformUtils.CopyElement(document, duct2.Id, New XYZ(0, 0, 0)).ElementAt(0))
                                        CType(duct2.Location, LocationCurve).Curve = line3
                                        CType(duct4.Location, LocationCurve).Curve = line4
                                        isSucceedLink = pipeCon.MEPCurveCross(CType(duct3, MEPCurve), TryCast(duct4, MEPCurve), duct1, duct2)
                                    Case SetComparisonResult.Equal
                                    Case SetComparisonResult.Subset
                                    Case SetComparisonResult.Superset
                                End Select
                            Else
                                ' Pairs that are neither collinear nor perpendicular go to the
                                ' shared elbow routine without any trimming here.
                                isSucceedLink = pipeCon.MEPCurveElbow(TryCast(selPipe1, MEPCurve), TryCast(selPipe2, MEPCurve))
                            End If

                        ElseIf refSel.Count = 3 Then
                            selPipe1 = Me.uiDocument.Document.GetElement(refSel(0).ElementId)
                            selPipe2 = Me.uiDocument.Document.GetElement(refSel(1).ElementId)
                            selPipe3 = Me.uiDocument.Document.GetElement(refSel(2).ElementId)
                            ' The shared tee routine is tried first; the fallback below runs only
                            ' if it returns False, still inside the same transaction.
                            isSucceedLink = pipeCon.MEPCurveTee(TryCast(selPipe1, MEPCurve), TryCast(selPipe2, MEPCurve), TryCast(selPipe3, MEPCurve))
                            If isSucceedLink = False Then
                                Dim isbl As Boolean = False
                                Dim comDuct1 As MEPCurve = Nothing
                                Dim comDuct2 As MEPCurve = Nothing
                                Dim comDuct3 As MEPCurve = Nothing
                                ' Nested scan over ordered pairs finds the first collinear pair
                                ' and takes the remaining pick as the branch comDuct3. Both Exit
                                ' For statements stop at the first match; with no collinear pair
                                ' isbl stays False and the run fails.
                                For Each item In refSel
                                    Dim tpDuct1 As MEPCurve = CType(Me.uiDocument.Document.GetElement(item.ElementId), MEPCurve)
                                    For Each tp In refSel
                                        If item.ElementId = tp.ElementId Then
                                            Continue For
                                        End If
                                        Dim tpDuct2 As MEPCurve = CType(Me.uiDocument.Document.GetElement(tp.ElementId), MEPCurve)
                                        Dim isCollinear As Boolean = PointLineClass.IsLineCollinear(CType(tpDuct1.Location, LocationCurve).Curve, CType(tpDuct2.Location, LocationCurve).Curve, 0.001, 0.01)
                                        If isCollinear Then
                                            isbl = True
                                            comDuct1 = tpDuct1
                                            comDuct2 = tpDuct2
                                            For Each third In refSel
                                                If third.ElementId = item.ElementId OrElse tp.ElementId = third.ElementId Then
                                                    Continue For
                                                Else
                                                    comDuct3 = CType(Me.uiDocument.Document.GetElement(third.ElementId), MEPCurve)
                                                End If
                                            Next
                                            Exit For
                                        End If
                                    Next
                                    If isbl Then
                                        Exit For
                                    End If
                                Next


                                If isbl Then
                                    Dim comCurve1 As Curve = CType(comDuct1.Location, LocationCurve).Curve
                                    Dim comCurve2 As Curve = CType(comDuct2.Location, LocationCurve).Curve
                                    Dim comCurve3 As Curve = CType(comDuct3.Location, LocationCurve).Curve

                                    '1.判断直径  如果小于或等于说连接在三通处，如果大于或等于说连接弯头，实在不行就创建太通，缩短管道长度
                                    Dim curve1UnBound As Curve = comCurve1.Clone()
                                    Dim curve2UnBound As Curve = comCurve2.Clone()
                                    Dim curve3UnBound As Curve = comCurve3.Clone()
                                    curve1UnBound.MakeUnbound()
                                    curve2UnBound.MakeUnbound()
                                    curve3UnBound.MakeUnbound()

                                    Dim ducrIntersectionRstArray1 = New IntersectionResultArray()
                                    Dim ducrIntersectionRstArray2 = New IntersectionResultArray()

                                    ' Both collinear ducts must meet the branch's extended line,
                                    ' and the two meeting points must lie within 0.01 internal
                                    ' length units of each other, so the branch aims at one spot
                                    ' on the common line; otherwise nothing is built.
                                    If (curve1UnBound.Intersect(curve3UnBound, ducrIntersectionRstArray1) = SetComparisonResult.Overlap AndAlso
                                        curve2UnBound.Intersect(curve3UnBound, ducrIntersectionRstArray2) = SetComparisonResult.Overlap) Then
                                        Dim connectPt1 As XYZ = ducrIntersectionRstArray1.Item(0).XYZPoint
                                        Dim connectPt2 As XYZ = ducrIntersectionRstArray2.Item(0).XYZPoint
                                        If (connectPt1.DistanceTo(connectPt2) < 0.01) Then
                                            ' Equal sections: the pair is joined first. If
                                            ' ConnectCollinearPipe merged them, comDuct2 is gone
                                            ' and the branch tees into the stretched comDuct1;
                                            ' otherwise a transition joins them and the branch
                                            ' tees into whichever duct holds the point. If both
                                            ' hold it, nothing is built.
                                            If IsSameSectionSize(comDuct1, comDuct2) Then
                                                Dim isMerge As Boolean = False
                                                ConnectCollinearPipe(comDuct1, comDuct2, connectPt1, isMerge)
                                                If isMerge Then
                                                    Dim line1IsPt = PointLineClass.IsXYZInLine(comDuct1, connectPt1, False)
                                                    If line1IsPt Then
                                                        Dim tabLine1 = Line.CreateBound(comCurve3.GetEndPoint(0), connectPt1)
                                                        Dim tabLine2 = Line.CreateBound(comCurve3.GetEndPoint(1), connectPt1)
                                                        isSucceedLink = CreateTeeFitting(comDuct1, comDuct3, connectPt1)
                                                    End If
                                                Else
                                                    Dim line1IsPt = PointLineClass.IsXYZInLine(comDuct1, connectPt1, False)
                                                    Dim line2IsPt = PointLineClass.IsXYZInLine(comDuct2, connectPt1, False)
                                                    If line1IsPt AndAlso Not line2IsPt Then
                                                        isSucceedLink = CreateTeeFitting(comDuct1, comDuct3, connectPt1)
                                                    ElseIf Not line1IsPt AndAlso line2IsPt Then
                                                        isSucceedLink = CreateTeeFitting(comDuct2, comDuct3, connectPt1)
                                                    ElseIf line1IsPt AndAlso line2IsPt Then
                                                    End If
                                                End If
                                            Else
                                                ' Different sections: only the case where the
                                                ' meeting point lies on neither duct builds a
                                                ' fitting; the other three combinations leave
                                                ' isSucceedLink False.
                                                Dim line1IsPt = PointLineClass.IsXYZInLine(comDuct1, connectPt1, False)
                                                Dim line2IsPt = PointLineClass.IsXYZInLine(comCurve2, connectPt1, False)
                                                If (line1IsPt AndAlso Not line2IsPt) Then
                                                ElseIf (Not line1IsPt AndAlso line2IsPt) Then
                                                ElseIf (line1IsPt AndAlso line2IsPt) Then

                                                ElseIf (Not line1IsPt AndAlso Not line2IsPt) Then
                                                    ' Each collinear duct has its end nearer the meeting
                                                    ' point moved onto it. Example: comDuct1
                                                    ' (0,0,0)-(4,0,0), comDuct2 (6,0,0)-(10,0,0), point
                                                    ' (5,0,0): they become (0,0,0)-(5,0,0) and
                                                    ' (5,0,0)-(10,0,0), and PipeConnectionCommon's
                                                    ' MEPCurveTee joins the three.
                                                    Dim point1 = CType(comDuct1.Location, LocationCurve).Curve.GetEndPoint(0)
                                                    Dim point2 = CType(comDuct1.Location, LocationCurve).Curve.GetEndPoint(1)
                                                    If point1.DistanceTo(connectPt1) < point2.DistanceTo(connectPt1) Then
                                                        CType(comDuct1.Location, LocationCurve).Curve = Line.CreateBound(connectPt1, point2)
                                                    Else
                                                        CType(comDuct1.Location, LocationCurve).Curve = Line.CreateBound(point1, connectPt1)
                                                    End If

                                                    Dim point21 = CType(comDuct2.Location, LocationCurve).Curve.GetEndPoint(0)
                                                    Dim point22 = CType(comDuct2.Location, LocationCurve).Curve.GetEndPoint(1)

                                                    If point21.DistanceTo(connectPt1) < point22.DistanceTo(connectPt1) Then
                                                        CType(comDuct2.Location, LocationCurve).Curve = Line.CreateBound(connectPt1, point22)
                                                    Else
                                                        CType(comDuct2.Location, LocationCurve).Curve = Line.CreateBound(point21, connectPt1)
                                                    End If
                                                    isSucceedLink = pipeCon.MEPCurveTee(comDuct1, comDuct2, comDuct3)

                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        ElseIf refSel.Count = 4 Then
                            selPipe1 = Me.uiDocument.Document.GetElement(refSel(0).ElementId)
                            selPipe2 = Me.uiDocument.Document.GetElement(refSel(1).ElementId)
                            selPipe3 = Me.uiDocument.Document.GetElement(refSel(2).ElementId)
                            selPipe4 = Me.uiDocument.Document.GetElement(refSel(3).ElementId)
                            ' Four picks go straight to the cross routine in pick order; no
                            ' geometry is prepared here.
                            isSucceedLink = pipeCon.MEPCurveCross(TryCast(selPipe1, MEPCurve), TryCast(selPipe2, MEPCurve), TryCast(selPipe3, MEPCurve), TryCast(selPipe4, MEPCurve))
                        End If
                    ElseIf iState = 2 Then
                        ' Modes 2 and 3 use only the first two picks and ignore the rest; with
                        ' fewer than two, refSel(1) throws and the Catch shows the failure
                        ' message.
                        selPipe1 = Me.uiDocument.Document.GetElement(refSel(0).ElementId)
                        selPipe2 = Me.uiDocument.Document.GetElement(refSel(1).ElementId)
                        isSucceedLink = pipeCon.MEPCurveBentBackAndForth(TryCast(selPipe1, MEPCurve), TryCast(selPipe2, MEPCurve))
                    ElseIf iState = 3 Then
                        selPipe1 = Me.uiDocument.Document.GetElement(refSel(0).ElementId)
                        selPipe2 = Me.uiDocument.Document.GetElement(refSel(1).ElementId)
                        isSucceedLink = pipeCon.MEPCurveUnion(TryCast(selPipe1, MEPCurve), TryCast(selPipe2, MEPCurve))
                    Else

                        ' Reached only for an iState other than 1, 2 or 3; in this class iState is
                        ' only ever assigned 1 or 2. isSucceedLink stays False, so the failure
                        ' message and rollback also follow.
                        TaskDialog.Show("提示", "请选择 2 至 4 根")
                    End If

                    If isSucceedLink Then
                        ts.Commit()
                    Else
                        TaskDialog.Show("提示", "生成失败")
                        ts.RollBack()
                    End If

                End If

            Catch ex As Exception
                TaskDialog.Show("提示", "生成失败")
            End Try



        End Using


    End Sub


    ''' <summary>
    ''' Tees branch pipe2 into main pipe1 at incertPt after moving the branch's nearer end there.
    ''' The main is split only when incertPt is at least 0.2 internal units from both main ends;
    ''' within 0.2 of one end the junction is an elbow, within 0.2 of both the method returns False.
    ''' </summary>
    Private Function CreateTeeFitting(pipe1 As Duct, pipe2 As Duct, incertPt As XYZ) As Boolean
        Dim line1 As Curve = CType(pipe1.Location, LocationCurve).Curve
        Dim line2 As Curve = CType(pipe2.Location, LocationCurve).Curve
        Dim line2P0 As XYZ = line2.GetEndPoint(0)
        Dim line2P1 As XYZ = line2.GetEndPoint(1)
        Dim newLine As Line
        ' Example: branch (5,3,0)-(5,9,0) with incertPt (5,0,0): the start is nearer, so the
        ' branch becomes (5,0,0)-(5,9,0).
        If line2P0.DistanceTo(incertPt) < line2P1.DistanceTo(incertPt) Then
            newLine = Line.CreateBound(incertPt, line2P1)
        Else
            newLine = Line.CreateBound(line2P0, incertPt)
        End If
        CType(pipe2.Location, LocationCurve).Curve = newLine
        Dim len1 As Double = line1.GetEndPoint(0).DistanceTo(incertPt)
        Dim len2 As Double = incertPt.DistanceTo(line1.GetEndPoint(1))
        Dim connectLine1 As Line
        Dim pipeCon As New PipeConnectionCommon(Me.document)
        ' Example with main (0,0,0)-(10,0,0): incertPt (4,0,0) gives len1=4, len2=6, so the main
        ' splits into (0,0,0)-(4,0,0) plus a copy (4,0,0)-(10,0,0) and is teed; incertPt (0.1,0,0)
        ' gives len1=0.1, so the main becomes (0.1,0,0)-(10,0,0) and meets the branch with an
        ' elbow.
        If len1 < 0.2 Then
            connectLine1 = Nothing
        Else
            connectLine1 = Line.CreateBound(line1.GetEndPoint(0), incertPt)
        End If
        If len2 < 0.2 Then
            If connectLine1 Is Nothing Then
                Return False
            Else
                Return pipeCon.MEPCurveElbow(pipe1, pipe2)
            End If
        Else
            Dim connectLine2 As Line
            If connectLine1 Is Nothing Then
                connectLine2 = Line.CreateBound(incertPt, line1.GetEndPoint(1))
                CType(pipe1.Location, LocationCurve).Curve = connectLine2
                Return pipeCon.MEPCurveElbow(pipe1, pipe2)
            Else
                connectLine2 = Line.CreateBound(incertPt, line1.GetEndPoint(1))
                Dim pipe3 = CType(Me.document.GetElement(ElementTransformUtils.CopyElement(document, pipe1.Id, New XYZ(0, 0, 0)).ElementAt(0)), Duct)
                CType(pipe3.Location, LocationCurve).Curve = connectLine2
                CType(pipe1.Location, LocationCurve).Curve = connectLine1

                ' Calls this form's own MEPCurveTee, not PipeConnectionCommon's; the two halves
                ' are collinear, so they form the through run and pipe2 becomes the branch.
                Return MEPCurveTee(pipe1, pipe3, pipe2)

            End If
        End If

    End Function

    ''' <summary>
    ''' True when both curves have the same section shape and size: diameter for round sections,
    ''' width and height otherwise.
    ''' </summary>
    Private Function IsSameSectionSize(curve1 As MEPCurve, curve2 As MEPCurve) As Boolean
        ' 圆形 is the shape name ElementCommon reports for round sections. Sizes are compared with
        ' exact Double equality, so values differing only by rounding count as different.
        Dim isRound1 As Boolean = ElementCommon.GetElementSectionShape(document, curve1) = "圆形"
        Dim isRound2 As Boolean = ElementCommon.GetElementSectionShape(document, curve2) = "圆形"
        If isRound1 <> isRound2 Then
            Return False
        End If
        If isRound1 Then
            Return curve1.Diameter = curve2.Diameter
        End If
        Return curve1.Width = curve2.Width AndAlso curve1.Height = curve2.Height
    End Function

    ''' <summary>
    ''' 连接两个共线管道
    ''' </summary>
    ''' <param name="pipe1">管道1</param>
    ''' <param name="pipe2">管道2</param>
    ''' <param name="incertPt">连接处点</param>
    ''' <remarks></remarks>
    Private Function ConnectCollinearPipe(pipe1 As MEPCurve, pipe2 As MEPCurve, incertPt As XYZ, ByRef isDeleltePipe2 As Boolean)

        ' Moves both near ends to the middle of the gap and joins them with a transition. When
        ' NewTransitionFitting returns Nothing, pipe1 is stretched over both and pipe2 is deleted,
        ' reported through isDeleltePipe2. The join point comes from the endpoints below rather
        ' than from incertPt.
        Dim connectPt1 = CType(pipe1.Location, LocationCurve).Curve.GetEndPoint(0)
        ' These copies keep pipe1's original ends for the orientation test in the fallback, after
        ' pipe1's curve has been replaced.
        Dim connectPt11 = New XYZ(connectPt1.X, connectPt1.Y, connectPt1.Z)
        Dim connectPt2 = CType(pipe1.Location, LocationCurve).Curve.GetEndPoint(1)
        Dim connectPt22 = New XYZ(connectPt2.X, connectPt2.Y, connectPt2.Z)
        Dim connectPt3 = CType(pipe2.Location, LocationCurve).Curve.GetEndPoint(0)
        Dim connectPt4 = CType(pipe2.Location, LocationCurve).Curve.GetEndPoint(1)
        Dim pipe1P1 As XYZ, pipe1P2 As XYZ, pipe2P1 As XYZ, pipe2P2 As XYZ
        Dim pipe1Isp1 As Boolean, pipe2Isp1 As Boolean

        ' With pipe1 (0,0,0)-(10,0,0) and pipe2 (12,0,0)-(20,0,0): pipe1P1=(10,0,0),
        ' pipe2P1=(12,0,0), ptX=(11,0,0), and the pipes become (0,0,0)-(11,0,0) and
        ' (11,0,0)-(20,0,0).
        If connectPt1.DistanceTo(connectPt3) < connectPt2.DistanceTo(connectPt3) Then
            pipe1Isp1 = True
            pipe1P1 = connectPt1
            pipe1P2 = connectPt2
        Else
            pipe1P1 = connectPt2
            pipe1P2 = connectPt1
        End If

        If connectPt3.DistanceTo(connectPt1) < connectPt4.DistanceTo(connectPt1) Then
            pipe2Isp1 = True
            pipe2P1 = connectPt3
            pipe2P2 = connectPt4
        Else
            pipe2P1 = connectPt4
            pipe2P2 = connectPt3
        End If
        Dim ptX = New XYZ(0.5 * (pipe1P1.X + pipe2P1.X), 0.5 * (pipe1P1.Y + pipe2P1.Y), 0.5 * (pipe1P1.Z + pipe2P1.Z))

        ' Each pipe keeps its far end and its original direction; only the end found nearer the
        ' other pipe is replaced by ptX.
        If pipe1Isp1 Then
            CType(pipe1.Location, LocationCurve).Curve = Line.CreateBound(ptX, connectPt2)
        Else
            CType(pipe1.Location, LocationCurve).Curve = Line.CreateBound(connectPt1, ptX)

        End If
        If pipe2Isp1 Then
            CType(pipe2.Location, LocationCurve).Curve = Line.CreateBound(ptX, connectPt4)
        Else
            CType(pipe2.Location, LocationCurve).Curve = Line.CreateBound(connectPt3, ptX)

        End If
        Dim isFind As Boolean = False
        Dim connector1 = PointLineClass.GetMEPCurveConnectorByCloseXYZ(pipe1, ptX, isFind)
        Dim connector2 = PointLineClass.GetMEPCurveConnectorByCloseXYZ(pipe2, ptX, isFind)

        Dim transitionFt = Me.document.Create.NewTransitionFitting(connector1, connector2)
        Dim isSucceedLink As Boolean = False
        If transitionFt Is Nothing Then

            ' Fallback merge: pipe1 is rebuilt from its far end to pipe2's far end, ordered so it
            ' keeps the direction of its original start. In the example above pipe1P2=(0,0,0)
            ' equals that start, so pipe1 becomes (0,0,0)-(20,0,0). Both branches return True.
            If connectPt11.DistanceTo(pipe1P2) = 0.0 Then   '存在重叠的翻转线

                CType(pipe1.Location, LocationCurve).Curve = Line.CreateBound(pipe1P2, pipe2P2)

            ElseIf connectPt22.DistanceTo(pipe1P2) = 0.0 Then
                CType(pipe1.Location, LocationCurve).Curve = Line.CreateBound(pipe2P2, pipe1P2)
            Else
                If connectPt11.DistanceTo(pipe1P2) < connectPt11.DistanceTo(pipe2P2) Then
                    CType(pipe1.Location, LocationCurve).Curve = Line.CreateBound(pipe1P2, pipe2P2)
                Else
                    CType(pipe1.Location, LocationCurve).Curve = Line.CreateBound(pipe2P2, pipe1P2)
                End If

            End If

            Me.document.Delete(pipe2.Id)

            isSucceedLink = True
            isDeleltePipe2 = True
        Else
            isSucceedLink = True
            isDeleltePipe2 = False
        End If
        Return isSucceedLink
    End Function


    ''' <summary>
    ''' 管道三通连接
    ''' </summary>
    ''' <param name="mepCur1">第一个管道</param>
    ''' <param name="mepCur2">第二个管道</param>
    ''' <param name="mepCur3">第三个管道</param>
    ''' <remarks></remarks>
    Public Function MEPCurveTee(mepCur1 As MEPCurve, mepCur2 As MEPCurve, mepCur3 As MEPCurve) As Boolean
        ' Sorts the three curves into a collinear through run (middle, end1) and a branch (end2),
        ' raises all three to the largest size present, creates a tee from connectors found near
        ' the junction, and restores the saved sizes after the tee attempt. resultMsg is local and
        ' never returned.
        Dim resultMsg As ResultMessage = ResultMessage.None
        Dim isSucceed As Boolean = True
        Dim isConnectCurNe1 As Boolean = False
        Dim isConnectCurNe2 As Boolean = False
        Dim isConnectCurNe3 As Boolean = False
        Dim changeValue As Double
        Dim connectLinePt11 As XYZ = Nothing
        Dim connectLinePt12 As XYZ = Nothing
        Dim connectLinePt21 As XYZ = Nothing
        Dim connectLinePt31 As XYZ = Nothing
        Dim connectLinePt32 As XYZ = Nothing
        Dim connectLinePt34 As XYZ = Nothing
        Dim connector1 As Connector = Nothing
        Dim connector2 As Connector = Nothing
        Dim connector3 As Connector = Nothing
        Dim line1Curve As Line = Nothing
        Dim line2Curve As Line = Nothing
        Dim line3Curve As Line = Nothing
        Dim middleMepCurve As MEPCurve = Nothing
        Dim endMepCurve1 As MEPCurve = Nothing
        Dim endMepCurve2 As MEPCurve = Nothing
        Dim middleMepCurveVirtual As MEPCurve = Nothing
        Dim connectorList As List(Of MEPCurveParameter) = New List(Of MEPCurveParameter)
        Dim mepCurveList As List(Of MEPCurve) = New List(Of MEPCurve)
        Dim changeAngleDegress As Double = 0
        '1.判断中间管道和末端管道  
        '两垂直共线点
        Dim line1 As Line = PointLineClass.ToLineByMEPCurve(mepCur1)
        Dim line2 As Line = PointLineClass.ToLineByMEPCurve(mepCur2)
        Dim line3 As Line = PointLineClass.ToLineByMEPCurve(mepCur3)
        ' The first collinear pair found decides the roles; of that pair, the curve with the
        ' larger GetLineRecentlyPtAngle value against the third becomes the middle. With no
        ' collinear pair the method returns False before changing anything.
        If PointLineClass.IsLineCollinear(line1, line2, 1.745329, 0.01) Then
            If PointLineClass.GetLineRecentlyPtAngle(line2, line3) > PointLineClass.GetLineRecentlyPtAngle(line1, line3) Then
                middleMepCurve = mepCur2
                endMepCurve1 = mepCur1
            Else
                middleMepCurve = mepCur1
                endMepCurve1 = mepCur2
            End If
            endMepCurve2 = mepCur3
        ElseIf PointLineClass.IsLineCollinear(line1, line3, 1.745329, 0.01) Then

            If PointLineClass.GetLineRecentlyPtAngle(line3, line2) > PointLineClass.GetLineRecentlyPtAngle(line1, line2) Then
                middleMepCurve = mepCur3
                endMepCurve1 = mepCur1
            Else
                middleMepCurve = mepCur1
                endMepCurve1 = mepCur3
            End If
            endMepCurve2 = mepCur2
        ElseIf PointLineClass.IsLineCollinear(line2, line3, 1.745329, 0.01) Then
            If PointLineClass.GetLineRecentlyPtAngle(line3, line1) > PointLineClass.GetLineRecentlyPtAngle(line2, line1) Then
                middleMepCurve = mepCur3
                endMepCurve1 = mepCur2
            Else
                middleMepCurve = mepCur2
                endMepCurve1 = mepCur3
            End If
            endMepCurve2 = mepCur1
        Else
            resultMsg = ResultMessage.MepCurveNotCollinear
            Return False
        End If
        line1Curve = PointLineClass.ToLineByMEPCurve(middleMepCurve)
        line2Curve = PointLineClass.ToLineByMEPCurve(endMepCurve1)
        line3Curve = PointLineClass.ToLineByMEPCurve(endMepCurve2)
        mepCurveList.Add(middleMepCurve)
        mepCurveList.Add(endMepCurve1)
        mepCurveList.Add(endMepCurve2)
        '2判断类型
        Dim paramNameList As List(Of String) = New List(Of String)
        ' Size parameters are looked up by their localized names: diameter for pipes and round
        ' ducts, width and height for rectangular ducts and cable trays, nominal diameter for
        ' conduits. Any other curve type leaves the list empty, so no size is changed or restored.
        If TypeOf (middleMepCurve) Is Pipe Then
            paramNameList.Add("直径")
        ElseIf TypeOf (middleMepCurve) Is Duct Then

            If ElementCommon.GetElementSectionShape(document, middleMepCurve) = "圆形" Then
                paramNameList.Add("直径")
            Else
                paramNameList.Add("宽度")
                paramNameList.Add("高度")
            End If
        ElseIf TypeOf (middleMepCurve) Is CableTray Then
            paramNameList.Add("宽度")
            paramNameList.Add("高度")
        ElseIf TypeOf (middleMepCurve) Is Conduit Then
            paramNameList.Add("直径(公称尺寸)")
        End If
        '取值
        Dim tpParam As MEPCurveParameter = Nothing
        Dim tpPa As Parameter = Nothing
        ' Snapshot of every curve's current sizes, taken before any change; MEPCurveRollBackInfo
        ' writes these values back. A parameter a curve lacks is simply not recorded.
        For Each mepCurv In mepCurveList
            tpParam = New MEPCurveParameter
            tpParam.ElemId = mepCurv.Id
            For Each paraName As String In paramNameList
                tpPa = mepCurv.LookupParameter(paraName)
                If tpPa Is Nothing Then
                    Continue For
                End If
                tpParam.ParamDic.Add(paraName, tpPa.AsDouble)
            Next
            connectorList.Add(tpParam)
        Next
        '赋值
        changeValue = 0
        ' Each size is set on all three curves to the largest value any of them has. Example:
        ' diameters 0.5, 0.8 and 0.6 all become 0.8 until the restore. Curves whose category id is
        ' -2008000 skip this step.
        If middleMepCurve.Category.Id.IntegerValue <> -2008000 Then
            For Each mepCurv In mepCurveList
                For Each name As String In paramNameList
                    Dim paraclass = connectorList.Where(Function(u) u.ParamDic.Keys.Contains(name)).ToList
                    paraclass.ForEach(Sub(u)
                                          If u.ParamDic(name) > changeValue Then
                                              changeValue = u.ParamDic(name)
                                          End If
                                      End Sub)
                    tpPa = mepCurv.LookupParameter(name)
                    If tpPa Is Nothing Then
                        Continue For
                    End If
                    tpPa.Set(changeValue)
                    changeValue = 0
                Next
            Next
        End If
        ' Through-run connectors are taken by GetMEPCurveConnectorByXYZ at points LineNearbyPt
        ' derives against the branch line; any exception here returns False at once.
        Try
            '3 获取连接的点
            PointLineClass.LineNearbyPt(line3Curve, line1Curve, False, connectLinePt11, connectLinePt31)
            connector1 = PointLineClass.GetMEPCurveConnectorByXYZ(middleMepCurve, connectLinePt11, isConnectCurNe1)
            PointLineClass.LineNearbyPt(line3Curve, line2Curve, False, connectLinePt12)
            connector2 = PointLineClass.GetMEPCurveConnectorByXYZ(endMepCurve1, connectLinePt12, isConnectCurNe2)

        Catch ex As Exception
            Return False
        End Try

        Dim tempPt As XYZ = Nothing

        ' A branch not perpendicular to the through run is stood in for by a temporary
        ' perpendicular copy from CreateVirtualMEPCurve, whose connector at the intersection point
        ' is used; changeAngleDegress receives the real angle, in radians from XYZ.AngleTo, for
        ' the tee afterwards. A perpendicular branch gives its own connector.
        If Not PointLineClass.IsLineVertical(line1Curve, line3Curve, 0.01) Then
            middleMepCurveVirtual = Me.CreateVirtualMEPCurve(middleMepCurve, endMepCurve2, changeAngleDegress, tempPt)
            connector3 = PointLineClass.GetMEPCurveConnectorByXYZ(middleMepCurveVirtual, tempPt, isConnectCurNe3)

        Else
            Dim line2Curve1 = PointLineClass.ToLineByMEPCurve(endMepCurve2)
            PointLineClass.LineNearbyPt(line1Curve, line2Curve1, False, connectLinePt21, connectLinePt34)
            connector3 = PointLineClass.GetMEPCurveConnectorByXYZ(endMepCurve2, connectLinePt21, isConnectCurNe3)

        End If

        Dim tee As FamilyInstance = Nothing
        Try
            ' Only these three Revit exception types are turned into failure; any other exception
            ' propagates to the caller.
            tee = document.Create.NewTeeFitting(connector1, connector2, connector3)

        Catch ex As Autodesk.Revit.Exceptions.ArgumentNullException
            resultMsg = ResultMessage.CreateTeeException
            isSucceed = False
        Catch ex As Autodesk.Revit.Exceptions.ArgumentException
            resultMsg = ResultMessage.CreateTeeFailed
            isSucceed = False
        Catch ex As Autodesk.Revit.Exceptions.InvalidOperationException
            resultMsg = ResultMessage.CreateTeeInvalidOperation
            isSucceed = False
        End Try
        ' Both failure paths restore the saved sizes and delete the temporary curve before
        ' returning False.
        If tee Is Nothing AndAlso Not isSucceed Then

            Me.MEPCurveRollBackInfo(mepCurveList, connectorList, paramNameList, middleMepCurveVirtual)

            Return False
        ElseIf tee Is Nothing AndAlso isSucceed Then
            Me.MEPCurveRollBackInfo(mepCurveList, connectorList, paramNameList, middleMepCurveVirtual)

            resultMsg = ResultMessage.CreateTeeInvalidOperation
            Return False
        Else
            If changeAngleDegress <> 0 Then
                Dim teeConnectorList As List(Of Connector) = ElementCommon.GetElementsConnectorBunsenList(tee)
                Dim middleEndConList As List(Of Connector) = New List(Of Connector)
                middleEndConList.Add(connector1)
                middleEndConList.Add(connector2)
                Dim contrastConnectorList As List(Of ContrastConnectorInfo) = New List(Of ContrastConnectorInfo)
                Dim tpContrast As ContrastConnectorInfo = Nothing
                For Each teeConnector In teeConnectorList
                    For Each middleEndCon In middleEndConList
                        If teeConnector.IsConnectedTo(middleEndCon) Then
                            tpContrast = New ContrastConnectorInfo
                            tpContrast.OriginalConnector = teeConnector
                            tpContrast.ContrastConnector = middleEndCon
                            contrastConnectorList.Add(tpContrast)
                        End If
                    Next
                Next
                '删除虚拟的管道
                If Not middleMepCurveVirtual Is Nothing AndAlso middleMepCurveVirtual.IsValidObject Then
                    document.Delete(middleMepCurveVirtual.Id)

                End If
                Dim extendConnector = ElementCommon.GetElementsNoConnector(tee).Item(0)
                For Each item As ContrastConnectorInfo In contrastConnectorList
                    item.OriginalConnector.DisconnectFrom(item.ContrastConnector)
                Next
                Try
                    Dim coparestArd As Parameter = tee.LookupParameter("角度")
                    If (coparestArd Is Nothing) Then
                        resultMsg = ResultMessage.ParameterNotFound
                        Return False
                    End If
                    coparestArd.Set(changeAngleDegress)
                    ' The angle is kept when IsLineCollinearNoIntersection accepts the line from
                    ' the extended-lines intersection to the free tee connector against the branch
                    ' line; otherwise the supplement is set. Example: π/3 failing the test becomes
                    ' 2π/3.
                    Dim incertPoint As XYZ = PointLineClass.GetCurveExtendIntersectionPoint(line1Curve, line3Curve)
                    Dim tpLine As Line = Line.CreateBound(incertPoint, extendConnector.Origin)
                    If PointLineClass.IsLineCollinearNoIntersection(tpLine, line3Curve, False) Then
                    Else
                        coparestArd.Set(Math.PI - changeAngleDegress)
                    End If

                    For Each item As ContrastConnectorInfo In contrastConnectorList
                        item.OriginalConnector.ConnectTo(item.ContrastConnector)
                    Next
                    Dim tpLine1 = PointLineClass.ToLineByMEPCurve(endMepCurve2)  '赋角度值
                    PointLineClass.LineNearbyPt(line1Curve, tpLine1, False, connectLinePt21, connectLinePt34)
                    Dim connector4 = PointLineClass.GetMEPCurveConnectorByXYZ(endMepCurve2, connectLinePt21, isConnectCurNe3)
                    connector4.ConnectTo(extendConnector)
                Catch ex As Exception
                    ' Any failure while turning the tee deletes it and restores sizes, so the
                    ' caller gets False with no fitting left behind.
                    If Not tee Is Nothing AndAlso tee.IsValidObject Then
                        document.Delete(tee.Id)
                    End If
                    Me.MEPCurveRollBackInfo(mepCurveList, connectorList, paramNameList, middleMepCurveVirtual)

                    resultMsg = ResultMessage.CreateTeeException
                    Return False
                End Try

            End If
            Me.MEPCurveRollBackInfo(mepCurveList, connectorList, paramNameList, middleMepCurveVirtual)
            resultMsg = ResultMessage.Scuccess
            Return True
        End If
    End Function


    ''' <summary>
    ''' 移除连接时，修改管道参数值 
    ''' </summary>
    ''' <param name="mepCurList">用于3连接4连接</param>
    ''' <param name="empCurParaList">管道 值列表</param>
    ''' <param name="paraNameList">参数名称列表</param>
    ''' <remarks></remarks>
    Private Sub MEPCurveRollBackInfo(mepCurList As List(Of MEPCurve), empCurParaList As List(Of MEPCurveParameter), paraNameList As List(Of String), delElem As Element)
        ' Shared cleanup for MEPCurveTee: deletes the temporary curve if it still exists, then for
        ' every curve and size name writes back the value saved in that curve's MEPCurveParameter,
        ' matched by element id. Curves without a snapshot or without the parameter are skipped.
        If Not delElem Is Nothing AndAlso delElem.IsValidObject Then
            document.Delete(delElem.Id)    '删除在连接的时临时创建的管道
        End If
        Dim tpParam As MEPCurveParameter = Nothing
        Dim tpPa As Parameter = Nothing
        Dim tpValue As Double = Nothing
        For Each mepCur In mepCurList
            For Each paramName In paraNameList
                tpParam = empCurParaList.Where(Function(u) u.ElemId = mepCur.Id).FirstOrDefault
                If tpParam Is Nothing Then
                    Continue For
                End If
                tpPa = mepCur.LookupParameter(paramName)
                If tpPa Is Nothing Then
                    Continue For
                End If
                tpValue = tpParam.ParamDic(paramName)
                tpPa.Set(tpValue)
            Next
        Next
    End Sub

    ''' <summary>
    ''' 由管道1与管道2的连接点处管道
    ''' </summary>
    ''' <param name="mepCur1">管道1</param>
    ''' <param name="mepCur2">管道2</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateVirtualMEPCurve(mepCur1 As MEPCurve, mepCur2 As MEPCurve, ByRef angValue As Double, ByRef zjPt As XYZ) As MEPCurve

        ' Builds a copy of mepCur2 running from the intersection of the two extended centre lines
        ' towards mepCur2's side of line1. angValue gets the angle between the vectors from
        ' connectLinePt21 and connectLinePt22 to that intersection, and zjPt the intersection
        ' itself, where MEPCurveTee picks the copy's connector.
        Dim connectLinePt11 As XYZ = Nothing
        Dim connectLinePt12 As XYZ = Nothing
        Dim connectLinePt21 As XYZ = Nothing
        Dim connectLinePt22 As XYZ = Nothing

        Dim line1 As Line = PointLineClass.ToLineByMEPCurve(mepCur1)
        Dim line2 As Line = PointLineClass.ToLineByMEPCurve(mepCur2)
        PointLineClass.LineNearbyPt(line2, line1, False, connectLinePt11, connectLinePt21)
        PointLineClass.LineNearbyPt(line1, line2, False, connectLinePt12, connectLinePt22)
        Dim intersecPt As XYZ = PointLineClass.GetCurveExtendIntersectionPoint(line1, line2)
        Dim vctLine1 As XYZ = intersecPt - connectLinePt21
        Dim vctLine2 As XYZ = intersecPt - connectLinePt22
        Dim lineNearbyPt22 As XYZ = PointLineClass.GetLineVerticalPt(line1, connectLinePt22)
        Dim vctMid1 As XYZ = intersecPt - lineNearbyPt22
        Dim vctMid2 As XYZ = connectLinePt22 - lineNearbyPt22
        ' vctMid works out to intersecPt plus the offset of connectLinePt22 from lineNearbyPt22.
        ' Taking lineNearbyPt22 as its foot on line1: with line1 on the X axis, intersection
        ' (0,0,0) and connectLinePt22 (3,4,0), the foot is (3,0,0), so the copy runs
        ' (0,0,0)-(0,4,0), square to line1.
        Dim vctMid As XYZ = vctMid1.Add(vctMid2) + lineNearbyPt22

        angValue = vctLine1.AngleTo(vctLine2)
        Dim ele As MEPCurve = TryCast(Me.document.GetElement(ElementTransformUtils.CopyElement(document, mepCur2.Id, New XYZ(0, 0, 0)).ElementAt(0)), MEPCurve)

        Dim loct As LocationCurve = TryCast(ele.Location, LocationCurve)
        loct.Curve = Line.CreateBound(intersecPt, vctMid)
        zjPt = intersecPt

        Return ele
    End Function

#Region "外部事件"
    ''' <summary>
    ''' 调用外部事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GDConnectFrm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' 调用外部事件后的实现类 ExecuteEventFGConnect
        Me._exEvent.Raise()

    End Sub


    ''' <summary>
    ''' 关闭窗体
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GDConnectFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' 命令结束，退出窗体
        ExecuteEventFGConnect.isClose = True

        ' 模拟定时发送键盘，关闭外部事件窗体
        PeltaTia.SimulateKeyboard.SendESC()

    End Sub

    ''' <summary>
    ''' 绑定按钮来回弯
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnS_Click(sender As Object, e As EventArgs) Handles btnS.Click
        ' 模拟定时发送键盘，关闭外部事件窗体
        PeltaTia.SimulateKeyboard.SendESC()
        ' Two ESC keystrokes end a selection prompt still open from an earlier request;
        ' OperationElement swallows the cancelled pick and returns without editing.
        PeltaTia.SimulateKeyboard.SendESC()

        ' Mode 2 is the back-and-forth bend; it stays in force for later requests because iState
        ' is Shared and changes only here, in btnLink and in the UIApplication constructor.
        iState = 2
        ' 调用外部事件后的实现类 ExecuteEventFGConnect
        Me._exEvent.Raise()
    End Sub

    ''' <summary>
    ''' 绑定按钮连接
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnLink_Click(sender As Object, e As EventArgs) Handles btnLink.Click
        ' 模拟定时发送键盘，关闭外部事件窗体
        PeltaTia.SimulateKeyboard.SendESC()
        ' Same prompt cancellation as the bend button before switching mode.
        PeltaTia.SimulateKeyboard.SendESC()

        ' Back to mode 1 (connect), the mode the constructor also sets.
        iState = 1

        ' 调用外部事件后的实现类 ExecuteEventFGConnect
        Me._exEvent.Raise()
    End Sub
#End Region



    ''' <summary>
    ''' Saved sizes of one curve, keyed by the localized parameter name; MEPCurveRollBackInfo finds
    ''' a curve's entry through ElemId.
    ''' </summary>
    Private Class MEPCurveParameter
        Public ElemId As ElementId
        Public ParamDic As Dictionary(Of String, Double)
        Public Sub New()
            Me.ElemId = Nothing
            Me.ParamDic = New Dictionary(Of String, Double)
        End Sub

    End Class
    ''' <summary>
    ''' Pairs a tee connector with the through-run connector it was attached to, so MEPCurveTee can
    ''' break that link while changing the tee's angle and restore it afterwards.
    ''' </summary>
    Public Class ContrastConnectorInfo
        Public Property OriginalConnector As Connector
        Public Property ContrastConnector As Connector
    End Class

End Class
