' Joins selected pipes and ducts in a Revit document by reading each element's location line,
' working out how the lines meet, and then creating fittings between chosen connectors. The public
' functions test for intersection, parallel lines or lines that lie on one line, and most
' two-element cases go to private helpers for end-to-end, branch, crossing or parallel layouts.
' IsIntersectionXYZ supplies the meeting point that drives most of those choices. The helpers
' reshape existing curves, copy Cur1 as a bridging segment or slice a curve at the meeting point
' before asking Comm for connectors and fittings, so they edit the document and need an open
' transaction from the caller. Failures are shown to the user with TaskDialog and give a False
' result.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI

''' <summary>
''' Holds no fields; each function works only on the elements and document passed in, through Comm,
''' the Revit API and TaskDialog.
''' </summary>
Public Class CommCommect

#Region "连接构件 管道"
    ''' <summary>
    ''' 连接管道
    ''' </summary>
    Public Function TwoPipe(doc As Document, Cur1 As MEPCurve, Cur2 As MEPCurve) As Boolean
        ' Picks one of four layouts for two curves: a crossing joined by a bridging segment, an
        ' end-to-end elbow or union, a branch, or a parallel offset.
        TwoPipe = False

        Dim mLoc1 As LocationCurve = TryCast(Cur1.Location, LocationCurve)
        Dim mLoc2 As LocationCurve = TryCast(Cur2.Location, LocationCurve)
        ' Working lines are rebuilt from the two endpoints so they can be made unbound and
        ' projected onto without touching the elements' own location curves.
        Dim midCurve1 As Line = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
        Dim midCurve2 As Line = Line.CreateBound(mLoc2.Curve.GetEndPoint(0), mLoc2.Curve.GetEndPoint(1))

        ' A result of Nothing means no meeting point was found; the Else branch then separates
        ' curves on one line from parallel ones.
        Dim mInPoint = IsIntersectionXYZ(midCurve1, midCurve2)
        Try
            If mInPoint IsNot Nothing Then
                Dim midCurve3 = Line.CreateBound(midCurve2.GetEndPoint(0), midCurve2.GetEndPoint(1))
                ' On the unbound line of Cur2, the projection is the foot of the perpendicular
                ' from the meeting point, even when that point lies beyond Cur2's ends.
                midCurve3.MakeUnbound()
                Dim mProjectPoint = midCurve3.Project(mInPoint).XYZPoint

                Dim dist = mInPoint.DistanceTo(mProjectPoint)
                Dim mConnList1 As New List(Of Connector)
                Dim mConnList2 As New List(Of Connector)

                ' dist is how far the meeting point sits from Cur2's line, in Revit internal
                ' length units (feet); for example 0.6 takes the crossing route through
                ' TowLineCross with its bridging segment, while 0.4 is treated as the curves
                ' actually meeting.
                If dist > 0.5 Then
                    Return TowLineCross(doc, Cur1, Cur2, mInPoint, mProjectPoint)
                Else
                    Dim Model1 = Comm.IsXYZInLine(midCurve1, mInPoint)
                    Dim Model2 = Comm.IsXYZInLine(midCurve2, mInPoint)
                    ' An end-to-end join needs both curves to pass the same test: the point lies
                    ' within 0.05 of an end, or IsXYZInLine reports OuterInclude. If either curve
                    ' fails, the point counts as inside that curve and TowLineTree builds a
                    ' branch.
                    If (Comm.IsDotInLineEndpoint(midCurve1, mInPoint, 0.05) OrElse Model1 = XYZInLineModeEnum.OuterInclude) AndAlso (Comm.IsDotInLineEndpoint(midCurve2, mInPoint, 0.05) OrElse Model2 = XYZInLineModeEnum.OuterInclude) Then
                        '连接点在线上 或者 线的外包含
                        Return TowLineIncludePoitOrNnInclude(doc, Cur1, Cur2)
                    Else
                        '其他情况 树杈
                        Return TowLineTree(doc, Cur1, Cur2, mInPoint)
                    End If
                End If

            Else

                ' With no meeting point, the infinite lines are compared: Equal means they
                ' coincide, so the curves are joined end to end; any other result goes to
                ' TowLineParallel, which links them with two elbows.
                midCurve1.MakeUnbound()
                midCurve2.MakeUnbound()
                Dim results = midCurve1.Intersect(midCurve2)
                If results = SetComparisonResult.Equal Then
                    Return TowLineIncludePoitOrNnInclude(doc, Cur1, Cur2)
                Else
                    Return TowLineParallel(doc, Cur1, Cur2)
                End If
            End If
        Catch ex As Exception
            ' Revit reports fitting failures only through exception text, so known substrings are
            ' mapped to prompts and any other message is shown as is; every exception ends in
            ' False.
            If ex.Message.Contains("too small or too large") Then
                TaskDialog.Show("提示", "创建连接失败：两者之间的夹角太小")
            ElseIf ex.Message.Contains("failed to insert union") Then
                TaskDialog.Show("提示", "创建连接失败:两者不在同一平面，或者两者之间的夹角太小")

            ElseIf ex.Message.Contains("failed to insert tee") Then
                TaskDialog.Show("提示", "创建连接失败:两者不在同一平面，或者两者之间的夹角太小")

            ElseIf ex.Message.Contains("failed to insert elbow") Then
                TaskDialog.Show("提示", "创建连接弯头失败")

            Else
                TaskDialog.Show("提示", ex.Message)
            End If
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 连接三个(tee and elbow)
    ''' </summary>
    Public Function ThreePipe(doc As Document, Cur1 As MEPCurve, Cur2 As MEPCurve, Cur3 As MEPCurve) As Boolean
        ' Finds the connector of each curve that faces the others, stops if any flag reports it
        ' already connected, then uses the parallel pair as the run of a tee.
        ThreePipe = False

        Dim Isb1 As Boolean = False
        Dim Isb2 As Boolean = False
        Dim Isb3 As Boolean = False

        Dim mLoc1 As LocationCurve = TryCast(Cur1.Location, LocationCurve)
        Dim mLoc2 As LocationCurve = TryCast(Cur2.Location, LocationCurve)
        Dim mLoc3 As LocationCurve = TryCast(Cur3.Location, LocationCurve)

        Dim Cur11 As Line = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
        Dim Cur22 As Line = Line.CreateBound(mLoc2.Curve.GetEndPoint(0), mLoc2.Curve.GetEndPoint(1))
        Dim Cur33 As Line = Line.CreateBound(mLoc3.Curve.GetEndPoint(0), mLoc3.Curve.GetEndPoint(1))

        Dim ToPt As XYZ = Nothing
        Dim FromPt As XYZ = Nothing

        ' Each ToPt comes from Comm.LineNearbyPt against another curve and decides which connector
        ' of that curve is taken; Cur2 and Cur3 are both located against Cur1, and Cur1 against
        ' Cur2.
        Comm.LineNearbyPt(Cur22, Cur11, False, ToPt, FromPt)
        Dim Conn1 As Connector = Comm.ConnectorByXYZ(Cur1, ToPt, Isb1)

        Comm.LineNearbyPt(Cur11, Cur22, False, ToPt, FromPt)
        Dim Conn2 As Connector = Comm.ConnectorByXYZ(Cur2, ToPt, Isb2)

        Comm.LineNearbyPt(Cur11, Cur33, False, ToPt, FromPt)
        Dim Conn3 As Connector = Comm.ConnectorByXYZ(Cur3, ToPt, Isb3)

        ' Only the directions matter here; their sign does not, because the parallel test below
        ' uses the sine of the angle between them.
        Dim ptv1 As XYZ = Cur11.GetEndPoint(0) - Cur11.GetEndPoint(1)
        Dim ptv2 As XYZ = Cur22.GetEndPoint(0) - Cur22.GetEndPoint(1)
        Dim ptv3 As XYZ = Cur33.GetEndPoint(0) - Cur33.GetEndPoint(1)

        If Isb1 OrElse Isb2 OrElse Isb3 Then
            TaskDialog.Show("提示", "创建失败：连接点已经连接")
            Return False
        End If
        Try
            Dim eleFitting As Element = Nothing
            ' A sine below 0.01 means the angle is within about 0.57 degrees of 0 or 180, so the
            ' two curves are parallel enough to form the run. NewTeeFitting takes the run
            ' connectors first and the branch last, so the pairs (1,2), (1,3) and (2,3) are tried
            ' in that order; if Cur1 and Cur3 are the parallel pair, Conn2 becomes the branch.
            If Math.Sin(ptv1.AngleTo(ptv2)) < 0.01 Then
                eleFitting = doc.Create.NewTeeFitting(Conn1, Conn2, Conn3)
            ElseIf Math.Sin(ptv1.AngleTo(ptv3)) < 0.01 Then
                eleFitting = doc.Create.NewTeeFitting(Conn1, Conn3, Conn2)
            ElseIf Math.Sin(ptv2.AngleTo(ptv3)) < 0.01 Then
                eleFitting = doc.Create.NewTeeFitting(Conn2, Conn3, Conn1)
            Else
                TaskDialog.Show("提示", "创建连接失败:三者不在同一平面上,无法进行连接")
                Return False
            End If

        Catch ex As Exception
            TaskDialog.Show("提示", "创建连接失败:三者不在同一平面上,无法进行连接")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 连接四个(tee and elbow)
    ''' </summary>
    Public Function FourPipe(doc As Document, Cur1 As MEPCurve, Cur2 As MEPCurve, Cur3 As MEPCurve, Cur4 As MEPCurve) As Boolean
        ' Follows the same flow as ThreePipe with a fourth curve, ending in a cross fitting
        ' instead of a tee.
        FourPipe = False
        Dim Isb1 As Boolean = False
        Dim Isb2 As Boolean = False
        Dim Isb3 As Boolean = False
        Dim Isb4 As Boolean = False

        Dim mLoc1 As LocationCurve = TryCast(Cur1.Location, LocationCurve)
        Dim mLoc2 As LocationCurve = TryCast(Cur2.Location, LocationCurve)
        Dim mLoc3 As LocationCurve = TryCast(Cur3.Location, LocationCurve)
        Dim mLoc4 As LocationCurve = TryCast(Cur4.Location, LocationCurve)

        Dim Cur11 As Line = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
        Dim Cur22 As Line = Line.CreateBound(mLoc2.Curve.GetEndPoint(0), mLoc2.Curve.GetEndPoint(1))
        Dim Cur33 As Line = Line.CreateBound(mLoc3.Curve.GetEndPoint(0), mLoc3.Curve.GetEndPoint(1))
        Dim Cur44 As Line = Line.CreateBound(mLoc4.Curve.GetEndPoint(0), mLoc4.Curve.GetEndPoint(1))
        Dim ToPt As XYZ = Nothing
        Dim FromPt As XYZ = Nothing
        Comm.LineNearbyPt(Cur22, Cur11, False, ToPt, FromPt)
        Dim Conn1 As Connector = Comm.ConnectorByXYZ(Cur1, ToPt, Isb1)

        Comm.LineNearbyPt(Cur11, Cur22, False, ToPt, FromPt)
        Dim Conn2 As Connector = Comm.ConnectorByXYZ(Cur2, ToPt, Isb2)

        Comm.LineNearbyPt(Cur11, Cur33, False, ToPt, FromPt)
        Dim Conn3 As Connector = Comm.ConnectorByXYZ(Cur3, ToPt, Isb3)

        Comm.LineNearbyPt(Cur11, Cur44, False, ToPt, FromPt)
        Dim Conn4 As Connector = Comm.ConnectorByXYZ(Cur4, ToPt, Isb4)

        Dim ptv1 As XYZ = Cur11.GetEndPoint(0) - Cur11.GetEndPoint(1)
        Dim ptv2 As XYZ = Cur22.GetEndPoint(0) - Cur22.GetEndPoint(1)
        Dim ptv3 As XYZ = Cur33.GetEndPoint(0) - Cur33.GetEndPoint(1)

        Dim ptv4 As XYZ = Cur44.GetEndPoint(0) - Cur44.GetEndPoint(1)
        If Isb1 OrElse Isb2 OrElse Isb3 OrElse Isb4 Then
            TaskDialog.Show("提示", "创建失败：连接点已经连接")
            Return False
        End If
        Try
            ' NewCrossFitting takes the two run connectors first; the run is Cur1 plus whichever
            ' of Cur2, Cur3 and Cur4 is parallel to it, tested in that order. If Cur1 is parallel
            ' to none of them, no cross is made, even when two of the others are parallel.
            If Math.Sin(ptv1.AngleTo(ptv2)) < 0.01 Then
                doc.Create.NewCrossFitting(Conn1, Conn2, Conn3, Conn4)
            ElseIf Math.Sin(ptv1.AngleTo(ptv3)) < 0.01 Then
                doc.Create.NewCrossFitting(Conn1, Conn3, Conn2, Conn4)

            ElseIf Math.Sin(ptv1.AngleTo(ptv4)) < 0.01 Then
                doc.Create.NewCrossFitting(Conn1, Conn4, Conn2, Conn3)
            Else
                TaskDialog.Show("提示", "创建连接失败:四者不在同一平面上,无法进行连接")
                Return False
            End If
            FourPipe = True
        Catch ex As Exception
            If ex.Message.Contains("failed to insert cross") Then
                TaskDialog.Show("提示", "创建连接失败:四者不在同一平面上,或者没有管件")
            Else
                TaskDialog.Show("提示", "创建连接失败:四者不在同一平面上,或者没有管件")
            End If
            FourPipe = False
        End Try
    End Function


#End Region

#Region "连接构件 风管"

    ''' <summary>
    ''' 连接风管
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="Cur1"></param>
    ''' <param name="Cur2"></param>
    ''' <returns></returns>
    Public Function TwoPipeS(doc As Document, Cur1 As MEPCurve, Cur2 As MEPCurve) As Boolean
        ' Joins two parallel curves with a copied segment of Cur1 and an elbow at each end, after
        ' redrawing Cur2 so that its end sits opposite Cur1's chosen end.
        TwoPipeS = False

        Dim mLoc1 As LocationCurve = TryCast(Cur1.Location, LocationCurve)
        Dim mLoc2 As LocationCurve = TryCast(Cur2.Location, LocationCurve)
        Dim midCurve1 As Line = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
        Dim midCurve2 As Line = Line.CreateBound(mLoc2.Curve.GetEndPoint(0), mLoc2.Curve.GetEndPoint(1))

        Dim ToPt As XYZ = Nothing
        Dim FromPt As XYZ = Nothing
        Dim ToPt2 As XYZ = Nothing
        Dim FromPt2 As XYZ = Nothing

        ' ToPt is the point used on Cur1 and FromPt2 comes from the reverse lookup on Cur2;
        ' because midCurve2 is still bound, projecting ToPt gives the nearest point within Cur2's
        ' span, not the foot on its infinite line.
        Comm.LineNearbyPt(midCurve2, midCurve1, False, ToPt, FromPt)
        Comm.LineNearbyPt(midCurve1, midCurve2, False, ToPt2, FromPt2)
        Dim ToPtProject As XYZ = midCurve2.Project(ToPt).XYZPoint

        ' Cur2 is redrawn from that projected point to FromPt2, so its end lies exactly where the
        ' bridge will arrive.
        mLoc2.Curve = Line.CreateBound(ToPtProject, FromPt2)

        ' A copy of Cur1 with zero offset keeps its type and size for the bridge; its curve is
        ' then replaced by the segment from ToPt to ToPtProject.
        Dim midCurve3 As MEPCurve = TryCast(doc.GetElement(ElementTransformUtils.CopyElement(doc, Cur1.Id, New XYZ(0, 0, 0)).ElementAt(0)), MEPCurve)
        Dim mLoc3 = TryCast(midCurve3.Location, LocationCurve)

        mLoc3.Curve = Line.CreateBound(ToPt, ToPtProject)

        ' A Z difference above 1/10000 means the bridge is not level; Cur2's line is then shifted
        ' by ToPt.Z minus ToPt2.Z and must coincide with Cur1's infinite line. Cur2 and the copy
        ' have already been changed when this check returns False.
        If Math.Abs(ToPt.Z - ToPtProject.Z) > (1 / 10000) Then
            '如果两个是异面的话， 那么将第二个构件平移到同一高度后判断
            Dim dist = ToPt.Z - ToPt2.Z
            Dim midCurve11 As Curve = midCurve2.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, dist)))
            Dim midCurve22 As Curve = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
            midCurve11.MakeUnbound()
            midCurve22.MakeUnbound()

            Dim results = midCurve11.Intersect(midCurve22)
            If results <> SetComparisonResult.Equal Then
                TaskDialog.Show("提示", "创建失败：两者不在同一平面或同一高度")
                Return False
            End If
        End If

        ' bb1 and bb2 receive the flags from Comm.ConnectorByXYZ for each elbow in turn; a True
        ' flag stops the join with the already-connected prompt.
        Dim bb1, bb2 As Boolean
        bb1 = False
        bb2 = False
        Dim Conn1 As Connector = Comm.ConnectorByXYZ(Cur1, ToPt, bb1)
        Dim Conn2 As Connector = Comm.ConnectorByXYZ(midCurve3, ToPt, bb2)

        If bb1 OrElse bb2 Then
            TaskDialog.Show("提示", "创建失败：连接点已经连接")
            Return False
        End If

        ' This function has no Try block, so exceptions from NewElbowFitting pass to the caller;
        ' TwoFGCyclePipe catches them and maps them to prompts.
        doc.Create.NewElbowFitting(Conn1, Conn2)

        Dim Conn3 As Connector = Comm.ConnectorByXYZ(Cur2, ToPtProject, bb1)
        Dim Conn4 As Connector = Comm.ConnectorByXYZ(midCurve3, ToPtProject, bb2)

        If bb1 OrElse bb2 Then
            TaskDialog.Show("提示", "创建失败：连接点已经连接")
            Return False
        End If
        doc.Create.NewElbowFitting(Conn3, Conn4)


        Return True
    End Function


    ''' <summary>
    ''' 连接风管
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="Cur1"></param>
    ''' <param name="Cur2"></param>
    ''' <returns></returns>
    Public Function TwoFGPipe(doc As Document, Cur1 As MEPCurve, Cur2 As MEPCurve) As Boolean
        ' Duct version of TwoPipe that handles only curves that meet. No meeting point gives a
        ' prompt, and a meeting point 0.5 or more from Cur2's line skips every branch and returns
        ' the initial False with no prompt.
        TwoFGPipe = False

        Dim mLoc1 As LocationCurve = TryCast(Cur1.Location, LocationCurve)
        Dim mLoc2 As LocationCurve = TryCast(Cur2.Location, LocationCurve)
        Dim midCurve1 As Line = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
        Dim midCurve2 As Line = Line.CreateBound(mLoc2.Curve.GetEndPoint(0), mLoc2.Curve.GetEndPoint(1))

        Dim mInPoint = IsIntersectionXYZ(midCurve1, midCurve2)
        Try
            If mInPoint IsNot Nothing Then
                Dim midCurve3 = Line.CreateBound(midCurve2.GetEndPoint(0), midCurve2.GetEndPoint(1))
                midCurve3.MakeUnbound()
                Dim mProjectPoint = midCurve3.Project(mInPoint).XYZPoint

                Dim dist = mInPoint.DistanceTo(mProjectPoint)
                Dim mConnList1 As New List(Of Connector)
                Dim mConnList2 As New List(Of Connector)

                ' Below 0.5, the same end-to-end versus branch test as in TwoPipe chooses between
                ' TowLineIncludePoitOrNnInclude and TowLineTree.
                If dist < 0.5 Then
                    Dim Model1 = Comm.IsXYZInLine(midCurve1, mInPoint)
                    Dim Model2 = Comm.IsXYZInLine(midCurve2, mInPoint)
                    If (Comm.IsDotInLineEndpoint(midCurve1, mInPoint, 0.05) OrElse Model1 = XYZInLineModeEnum.OuterInclude) AndAlso (Comm.IsDotInLineEndpoint(midCurve2, mInPoint, 0.05) OrElse Model2 = XYZInLineModeEnum.OuterInclude) Then
                        '连接点在线上 或者 线的外包含
                        Return TowLineIncludePoitOrNnInclude(doc, Cur1, Cur2)
                    Else
                        '其他情况 树杈
                        Return TowLineTree(doc, Cur1, Cur2, mInPoint)
                    End If
                End If
            Else
                TaskDialog.Show("提示", "创建连接失败:两者不在同一平面，或者两者之间的夹角太小")
            End If
        Catch ex As Exception
            If ex.Message.Contains("too small or too large") Then
                TaskDialog.Show("提示", "创建连接失败：两者之间的夹角太小")
            ElseIf ex.Message.Contains("failed to insert union") Then
                TaskDialog.Show("提示", "创建连接失败:两者不在同一平面，或者两者之间的夹角太小")

            ElseIf ex.Message.Contains("failed to insert tee") Then
                TaskDialog.Show("提示", "创建连接失败:两者不在同一平面，或者两者之间的夹角太小")

            ElseIf ex.Message.Contains("failed to insert elbow") Then
                TaskDialog.Show("提示", "创建连接弯头失败")

            Else
                TaskDialog.Show("提示", ex.Message)
            End If
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 连接两个的风管
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="Cur1"></param>
    ''' <param name="Cur2"></param>
    ''' <returns></returns>
    Public Function TwoFGCyclePipe(doc As Document, Cur1 As MEPCurve, Cur2 As MEPCurve) As Boolean
        ' Uses the opposite of TwoFGPipe's test: a meeting point means the ducts are not parallel
        ' and they are refused. No meeting point sends them to TwoPipeS, and exceptions from it
        ' are mapped to prompts here.
        TwoFGCyclePipe = False

        Dim mLoc1 As LocationCurve = TryCast(Cur1.Location, LocationCurve)
        Dim mLoc2 As LocationCurve = TryCast(Cur2.Location, LocationCurve)

        Dim midCurve1 As Line = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
        Dim midCurve2 As Line = Line.CreateBound(mLoc2.Curve.GetEndPoint(0), mLoc2.Curve.GetEndPoint(1))

        Dim mInPoint = IsIntersectionXYZ(midCurve1, midCurve2)

        Try
            If mInPoint Is Nothing Then
                TwoFGCyclePipe = TwoPipeS(doc, Cur1, Cur2)
            Else
                TaskDialog.Show("提示", "请选择平行的风管")
                Return False
            End If
        Catch ex As Exception
            If ex.Message.Contains("too small or too large") Then
                TaskDialog.Show("提示", "创建连接失败：两者之间的夹角太小")

            ElseIf ex.Message.Contains("failed to insert union") Then
                TaskDialog.Show("提示", "创建连接失败:两者不在同一平面，或者两者之间的夹角太小")

            ElseIf ex.Message.Contains("failed to insert tee") Then
                TaskDialog.Show("提示", "创建连接失败:两者不在同一平面，或者两者之间的夹角太小")

            ElseIf ex.Message.Contains("failed to insert elbow") Then
                TaskDialog.Show("提示", "创建连接弯头失败")
            Else
                TaskDialog.Show("提示", ex.Message)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 两个平行风管的连接
    ''' </summary>
    Public Function TwoFGCircumferencePipe(doc As Document, Cur1 As MEPCurve, Cur2 As MEPCurve) As Boolean
        ' Connects two ducts that lie on one line with a transition fitting, once the facing
        ' connectors are confirmed free.
        TwoFGCircumferencePipe = False

        Dim Isb1 As Boolean = False
        Dim Isb2 As Boolean = False

        Dim mLoc1 As LocationCurve = TryCast(Cur1.Location, LocationCurve)
        Dim mLoc2 As LocationCurve = TryCast(Cur2.Location, LocationCurve)

        Dim Cur11 As Line = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
        Dim Cur22 As Line = Line.CreateBound(mLoc2.Curve.GetEndPoint(0), mLoc2.Curve.GetEndPoint(1))


        Dim ToPt As XYZ = Nothing
        Dim FromPt As XYZ = Nothing
        Dim ToPt2 As XYZ = Nothing
        Dim FromPt2 As XYZ = Nothing

        Comm.LineNearbyPt(Cur22, Cur11, False, ToPt, FromPt)
        Dim Conn1 As Connector = Comm.ConnectorByXYZ(Cur1, ToPt, Isb1)
        Comm.LineNearbyPt(Cur11, Cur22, False, ToPt2, FromPt2)
        Dim Conn2 As Connector = Comm.ConnectorByXYZ(Cur2, ToPt2, Isb2)
        If Isb1 OrElse Isb2 Then
            TaskDialog.Show("提示", "创建失败：连接点已经连接")
            Return False
        End If
        ' Equal from intersecting the two unbound lines means the ducts lie on one line; parallel
        ' or crossing lines get the same-line prompt and the function ends with its initial False.
        Cur11.MakeUnbound()
        Cur22.MakeUnbound()
        Dim midSetResults As SetComparisonResult
        midSetResults = Cur11.Intersect(Cur22)
        Try
            If midSetResults = SetComparisonResult.Equal Then
                doc.Create.NewTransitionFitting(Conn1, Conn2)
                Return True
            Else
                TaskDialog.Show("提示", "创建失败：请选择同一直线上的风管")
            End If
        Catch ex As Exception
            TaskDialog.Show("提示", ex.Message)
        End Try

    End Function
#End Region

#Region "连接构件  风管 管道  通用方法"

    ''' <summary>
    ''' 两个构件相交 此时点在两个构件上 线上包含 或者线的外包含
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="Cur1"></param>
    ''' <param name="Cur2"></param>
    ''' <returns></returns>
    Private Function TowLineIncludePoitOrNnInclude(doc As Document, Cur1 As MEPCurve, Cur2 As MEPCurve) As Boolean
        ' Joins the facing ends of two curves, with a union when they lie on one line and an elbow
        ' otherwise; no Try here, so exceptions reach TwoPipe or TwoFGPipe.
        TowLineIncludePoitOrNnInclude = False

        Dim Isb1 As Boolean = False
        Dim Isb2 As Boolean = False

        Dim mLoc1 As LocationCurve = TryCast(Cur1.Location, LocationCurve)
        Dim mLoc2 As LocationCurve = TryCast(Cur2.Location, LocationCurve)

        Dim Cur11 As Line = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
        Dim Cur22 As Line = Line.CreateBound(mLoc2.Curve.GetEndPoint(0), mLoc2.Curve.GetEndPoint(1))


        Dim ToPt As XYZ = Nothing
        Dim FromPt As XYZ = Nothing
        Dim ToPt2 As XYZ = Nothing
        Dim FromPt2 As XYZ = Nothing

        Comm.LineNearbyPt(Cur22, Cur11, False, ToPt, FromPt)
        Dim Conn1 As Connector = Comm.ConnectorByXYZ(Cur1, ToPt, Isb1)

        Comm.LineNearbyPt(Cur11, Cur22, False, ToPt2, FromPt2)
        Dim Conn2 As Connector = Comm.ConnectorByXYZ(Cur2, ToPt2, Isb2)
        If Isb1 OrElse Isb2 Then
            TaskDialog.Show("提示", "创建失败：连接点已经连接")
            Return False
        End If

        Cur11.MakeUnbound()
        Cur22.MakeUnbound()
        Dim midSetResults As SetComparisonResult
        midSetResults = Cur11.Intersect(Cur22)

        If midSetResults = SetComparisonResult.Equal Then
            ' The union is deleted as soon as Revit returns one, so this call leaves no union
            ' element behind.
            Dim Fit As Element = doc.Create.NewUnionFitting(Conn1, Conn2)
            If Fit IsNot Nothing Then
                doc.Delete(Fit.Id)
            End If
        Else
            doc.Create.NewElbowFitting(Conn1, Conn2)
        End If
        Return True
    End Function

    ''' <summary>
    ''' 获取实例的参数值
    ''' </summary>
    ''' <param name="elem">实例</param>
    ''' <param name="paramName">参数名</param>
    ''' <returns></returns>
    Private Function GetParameter(elem As Element, paramName As String) As String
        ' Returns the AsValueString text of the first Double, Integer or String parameter whose
        ' definition name equals paramName, or an empty string when none matches.
        GetParameter = ""
        For Each param As Parameter In elem.Parameters
            If param.StorageType = StorageType.Double OrElse param.StorageType = StorageType.Integer OrElse
                param.StorageType = StorageType.String Then
                If param.Definition.Name = paramName Then
                    GetParameter = param.AsValueString()
                    Exit For
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' 设置
    ''' </summary>
    ''' <param name="elem">实例</param>
    ''' <param name="paramName">参数名</param>
    ''' <param name="parVal"></param>
    ''' <returns></returns>
    Private Function GetParameter(elem As Element, paramName As String, parVal As Double) As String
        ' Overload that writes parVal to the first Double or Integer parameter named paramName and
        ' then stops; its returned string is always empty.
        GetParameter = ""
        For Each param As Parameter In elem.Parameters
            If param.StorageType = StorageType.Double OrElse param.StorageType = StorageType.Integer Then
                If param.Definition.Name = paramName Then
                    param.Set(parVal)
                    Exit For
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' 两个构件的树杈
    ''' </summary>
    ''' <param name = "doc"></param>
    ''' <param name = "Cur1"></param>
    ''' <param name = "Cur2"></param>
    ''' <param name = "jdPt">Cur2由于某个点 树杈</param>
    ''' <returns></returns>
    Private Function TowLineTree(doc As Document, Cur1 As MEPCurve, Cur2 As MEPCurve, jdPt As XYZ) As Boolean
        ' Builds a branch where the meeting point jdPt lies inside at least one of the curves,
        ' collecting two to four connectors for Comm.RoutingFitting.
        TowLineTree = False

        Dim Isb1 As Boolean = False
        Dim Isb2 As Boolean = False
        Dim Isb3 As Boolean = False

        Dim mLoc1 As LocationCurve = TryCast(Cur1.Location, LocationCurve)
        Dim mLoc2 As LocationCurve = TryCast(Cur2.Location, LocationCurve)
        Dim midCurve1 As Line = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
        Dim midCurve2 As Line = Line.CreateBound(mLoc2.Curve.GetEndPoint(0), mLoc2.Curve.GetEndPoint(1))

        Dim XYZModel1 As XYZInLineModeEnum = Comm.IsXYZInLine(midCurve1, jdPt)
        Dim XYZModel2 As XYZInLineModeEnum = Comm.IsXYZInLine(midCurve2, jdPt)

        Dim Conn1 As Connector = Nothing
        Dim Conn2 As Connector = Nothing
        Dim Conn3 As Connector = Nothing
        Dim Conn4 As Connector = Nothing
        Dim Slice As Boolean = False
        ' For Cur1, a point inside its span but within 0.5 of an end uses that end's connector;
        ' deeper inside, Cur1 is sliced at jdPt and both halves supply connectors (Slice = True);
        ' otherwise Cur1 is redrawn by Comm.NewLineNearby to reach jdPt. For Cur1 from (0,0,0) to
        ' (10,0,0), jdPt (5,0,0) slices it, while (9.7,0,0) is 0.3 from the end and uses that end.
        If XYZModel1 = XYZInLineModeEnum.WithinInclude Then
            '如果在中间
            If midCurve1.GetEndPoint(0).DistanceTo(jdPt) < 0.5 OrElse midCurve1.GetEndPoint(1).DistanceTo(jdPt) < 0.5 Then
                If midCurve1.GetEndPoint(0).DistanceTo(jdPt) < 0.5 Then
                    Conn1 = Comm.ConnectorByXYZ(Cur1, midCurve1.GetEndPoint(0), Isb1)
                Else
                    Conn1 = Comm.ConnectorByXYZ(Cur1, midCurve1.GetEndPoint(1), Isb1)
                End If
            Else
                Dim midCurve11 As MEPCurve = Comm.SliceMEPCurve(doc, Cur1, jdPt)
                Conn1 = Comm.ConnectorByXYZ(Cur1, jdPt, Isb1)
                Conn2 = Comm.ConnectorByXYZ(midCurve11, jdPt, Isb2)
                Slice = True
            End If
        Else
            mLoc1.Curve = Comm.NewLineNearby(midCurve1, jdPt)
            Conn1 = Comm.ConnectorByNearbyXYZ(Cur1, jdPt, Isb1)
        End If


        ' Cur2 goes through the same three cases; when Cur2 is redrawn after Cur1 was sliced, its
        ' connector goes into Conn3 so the two halves of Cur1 keep Conn1 and Conn2.
        If XYZModel2 = XYZInLineModeEnum.WithinInclude Then
            '如果在中间
            If midCurve2.GetEndPoint(0).DistanceTo(jdPt) < 0.5 OrElse midCurve2.GetEndPoint(1).DistanceTo(jdPt) < 0.5 Then
                If midCurve2.GetEndPoint(0).DistanceTo(jdPt) < 0.5 Then
                    Conn2 = Comm.ConnectorByXYZ(Cur2, midCurve2.GetEndPoint(0), Isb2)
                Else
                    Conn2 = Comm.ConnectorByXYZ(Cur2, midCurve2.GetEndPoint(1), Isb2)
                End If
            Else
                Dim midCurve22 As MEPCurve = Comm.SliceMEPCurve(doc, Cur2, jdPt)
                ' Cur2 is split here, so Cur2 becomes the run. Cur1's connector moves to
                ' Conn3, and the two halves of Cur2 take Conn1 and Conn2.
                If Slice Then
                    ' When both curves are sliced, Conn4 keeps Cur1's second half, giving four
                    ' connectors.
                    Conn4 = Conn2
                End If
                Conn3 = Conn1
                Conn1 = Comm.ConnectorByXYZ(Cur2, jdPt, Isb1)
                Conn2 = Comm.ConnectorByXYZ(midCurve22, jdPt, Isb2)
            End If
        Else
            mLoc2.Curve = Comm.NewLineNearby(midCurve2, jdPt)
            If Slice Then
                Conn3 = Comm.ConnectorByNearbyXYZ(Cur2, jdPt, Isb3)
            Else
                Conn2 = Comm.ConnectorByNearbyXYZ(Cur2, jdPt, Isb2)
            End If
        End If

        ' Isb3 is only set when Cur2 is redrawn after a slice of Cur1; every other path reports
        ' through Isb1 and Isb2.
        If Isb1 OrElse Isb2 OrElse Isb3 Then
            TaskDialog.Show("提示", "创建失败：连接点已经连接")
            Return False
        End If
        ' Conn3 and Conn4 stay Nothing in the simpler cases, so Comm.RoutingFitting receives
        ' between two and four connectors.
        Comm.RoutingFitting(doc, Conn1, Conn2, Conn3, Conn4)
        Return True
    End Function
    ''' <summary>
    ''' 两个构件的交叉
    ''' </summary>
    Private Function TowLineCross(doc As Document, Cur1 As MEPCurve, Cur2 As MEPCurve, jdPt1 As XYZ, jdPt2 As XYZ) As Boolean
        ' Joins two curves that pass each other at a distance, using a copy of Cur1 that runs from
        ' jdPt1 on Cur1 to jdPt2 near Cur2, then fits each end separately.
        TowLineCross = False
        Dim Isb1 As Boolean = False
        Dim Isb2 As Boolean = False
        Dim Isb3 As Boolean = False
        '创建一个空的List
        Dim ConnList1 As New List(Of Connector)
        Dim ConnList2 As New List(Of Connector)

        Dim mLoc1 As LocationCurve = TryCast(Cur1.Location, LocationCurve)
        Dim mLoc2 As LocationCurve = TryCast(Cur2.Location, LocationCurve)
        Dim midCurve1 As Line = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
        Dim midCurve2 As Line = Line.CreateBound(mLoc2.Curve.GetEndPoint(0), mLoc2.Curve.GetEndPoint(1))
        ' The copy keeps Cur1's type and size; rotating it a quarter turn about the segment it now
        ' lies on leaves its location line in place.
        Dim midCurve3 As MEPCurve = TryCast(doc.GetElement(ElementTransformUtils.CopyElement(doc, Cur1.Id, New XYZ(0, 0, 0)).ElementAt(0)), MEPCurve)
        Dim mLoc3 = TryCast(midCurve3.Location, LocationCurve)
        Dim midCurve4 As Line = Line.CreateBound(jdPt1, jdPt2)
        mLoc3.Curve = midCurve4

        ElementTransformUtils.RotateElement(doc, midCurve3.Id, midCurve4, Math.PI / 2)

        Dim Model1 = Comm.IsXYZInLine(midCurve1, jdPt1)
        Dim Model2 = Comm.IsXYZInLine(midCurve2, jdPt2)
        ' At each end, if the point is within 0.01 of an end of the curve (tighter than the 0.05
        ' TwoPipe used) or IsXYZInLine reports OuterInclude, the curve is redrawn to the point and
        ' two connectors are passed on. Otherwise the curve is sliced and three are passed on:
        ' both halves plus the bridge.
        If Comm.IsDotInLineEndpoint(midCurve1, jdPt1, 0.01) OrElse Model1 = XYZInLineModeEnum.OuterInclude Then
            '如果交点是端点或者在扩展线上
            mLoc1.Curve = Comm.NewLineNearby(midCurve1, jdPt1)
            ConnList1.Add(Comm.ConnectorByXYZ(Cur1, jdPt1, Isb1))
            ConnList1.Add(Comm.ConnectorByXYZ(midCurve3, jdPt1, Isb2))
        Else
            '如果交点不是端点,也不在拓展线上, 那么将曲线打断
            Dim midCurve11 As MEPCurve = Comm.SliceMEPCurve(doc, Cur1, jdPt1)
            ConnList1.Add(Comm.ConnectorByXYZ(Cur1, jdPt1, Isb1))
            ConnList1.Add(Comm.ConnectorByXYZ(midCurve11, jdPt1, Isb2))
            ConnList1.Add(Comm.ConnectorByXYZ(midCurve3, jdPt1, Isb3))
        End If
        If Isb1 OrElse Isb2 OrElse Isb3 Then
            TaskDialog.Show("提示", "创建失败：连接点已经连接")
            Return False
        End If
        ' The jdPt1 end is fitted before the jdPt2 end is examined, so an already-connected
        ' failure there returns False with the first fitting already in the document.
        Comm.RoutingFitting(doc, ConnList1)

        If Comm.IsDotInLineEndpoint(midCurve2, jdPt2, 0.01) OrElse Model2 = XYZInLineModeEnum.OuterInclude Then
            '如果交点是端点或者在扩展线上
            mLoc2.Curve = Comm.NewLineNearby(midCurve2, jdPt2)
            ConnList2.Add(Comm.ConnectorByXYZ(Cur2, jdPt2, Isb1))
            ConnList2.Add(Comm.ConnectorByXYZ(midCurve3, jdPt2, Isb2))
        Else
            '如果交点不是端点, 那么将曲线打断
            Dim midCurve11 As MEPCurve = Comm.SliceMEPCurve(doc, Cur2, jdPt2)
            ConnList2.Add(Comm.ConnectorByXYZ(Cur2, jdPt2, Isb1))
            ConnList2.Add(Comm.ConnectorByXYZ(midCurve11, jdPt2, Isb2))
            ConnList2.Add(Comm.ConnectorByXYZ(midCurve3, jdPt2, Isb3))
        End If

        If Isb1 OrElse Isb2 OrElse Isb3 Then
            TaskDialog.Show("提示", "创建失败：连接点已经连接")
            Return False
        End If
        Comm.RoutingFitting(doc, ConnList2)
        Return True
    End Function

    ''' <summary>
    ''' 两个构件平行
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="Cur1"></param>
    ''' <param name="Cur2"></param>
    ''' <returns></returns>
    Private Function TowLineParallel(doc As Document, Cur1 As MEPCurve, Cur2 As MEPCurve) As Boolean
        ' Links two parallel curves much like TwoPipeS, but projects ToPt onto Cur2's unbound line
        ' and, when heights differ, rotates the bridge copy; only a Duct is refused when the lines
        ' still fail to match.
        TowLineParallel = False

        Dim mLoc1 As LocationCurve = TryCast(Cur1.Location, LocationCurve)
        Dim mLoc2 As LocationCurve = TryCast(Cur2.Location, LocationCurve)

        Dim Cur11 As Line = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
        Dim Cur22 As Line = Line.CreateBound(mLoc2.Curve.GetEndPoint(0), mLoc2.Curve.GetEndPoint(1))

        Dim ToPt As XYZ = Nothing
        Dim FromPt As XYZ = Nothing
        Dim ToPt2 As XYZ = Nothing
        Dim FromPt2 As XYZ = Nothing

        Comm.LineNearbyPt(Cur22, Cur11, False, ToPt, FromPt)
        Comm.LineNearbyPt(Cur11, Cur22, False, ToPt2, FromPt2)
        ' Making Cur22 unbound first means ToPtProject is the perpendicular foot even when it
        ' falls beyond Cur2's ends; Cur2 is then redrawn to start there.
        Cur22.MakeUnbound()
        Dim ToPtProject As XYZ = Cur22.Project(ToPt).XYZPoint

        mLoc2.Curve = Line.CreateBound(ToPtProject, FromPt2)

        Dim midCurve3 As MEPCurve = TryCast(doc.GetElement(ElementTransformUtils.CopyElement(doc, Cur1.Id, New XYZ(0, 0, 0)).ElementAt(0)), MEPCurve)
        Dim mLoc3 = TryCast(midCurve3.Location, LocationCurve)

        ' When the heights differ, Cur2's line is raised by ToPt.Z minus ToPt2.Z and compared with
        ' Cur1's. If they then coincide, the copy is rotated a quarter turn about Cur1's line
        ' turned 90 degrees around the vertical through ToPt, before the copy's curve is replaced.
        If Math.Abs(ToPt.Z - ToPtProject.Z) > (1 / 10000) Then
            '如果是异面线的话看下
            Dim dist = ToPt.Z - ToPt2.Z
            Dim midCurve11 As Curve = Cur22.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, dist)))
            Dim midCurve22 As Curve = Line.CreateBound(mLoc1.Curve.GetEndPoint(0), mLoc1.Curve.GetEndPoint(1))
            midCurve11.MakeUnbound()
            midCurve22.MakeUnbound()

            Dim results = midCurve11.Intersect(midCurve22)

            If results = SetComparisonResult.Equal Then
                Dim angel = Cur11.CreateTransformed(Transform.CreateRotationAtPoint(New XYZ(0, 0, 1), Math.PI / 2, ToPt))
                ElementTransformUtils.RotateElement(doc, midCurve3.Id, Line.CreateBound(angel.GetEndPoint(0), angel.GetEndPoint(1)), Math.PI / 2)
            Else

                ' Cur1 is fetched again by id only to test whether it is a Duct; other curve types
                ' carry on without the rotation.
                Dim cur111 As Element = doc.GetElement(Cur1.Id)
                If TypeOf cur111 Is Duct Then
                    TaskDialog.Show("提示", "请选择同一高度的风管")
                    Return False
                End If
            End If

        End If

        ' Two elbows follow: Cur1 to the bridge at ToPt, then Cur2 to the bridge at ToPtProject;
        ' exceptions from either are caught in TwoPipe.
        mLoc3.Curve = Line.CreateBound(ToPt, ToPtProject)

        Dim bb1, bb2 As Boolean
        bb1 = False
        bb2 = False
        Dim Conn1 As Connector = Comm.ConnectorByXYZ(Cur1, ToPt, bb1)
        Dim Conn2 As Connector = Comm.ConnectorByXYZ(midCurve3, ToPt, bb2)

        If bb1 OrElse bb2 Then
            TaskDialog.Show("提示", "创建失败：连接点已经连接")
            Return False
        End If
        doc.Create.NewElbowFitting(Conn1, Conn2)

        Dim Conn3 As Connector = Comm.ConnectorByXYZ(Cur2, ToPtProject, bb1)
        Dim Conn4 As Connector = Comm.ConnectorByXYZ(midCurve3, ToPtProject, bb2)

        If bb1 OrElse bb2 Then
            TaskDialog.Show("提示", "创建失败：连接点已经连接")
            Return False
        End If
        doc.Create.NewElbowFitting(Conn3, Conn4)
        Return True
    End Function


    ''' <summary>
    ''' 判断两直线求焦点
    ''' </summary>
    ''' <param name="lin1">直线</param>
    ''' <param name="lin2">直线</param>
    ''' <returns>交点XYZ</returns>
    Public Function IsIntersectionXYZ(lin1 As Line, lin2 As Line) As XYZ
        ' Returns the meeting point of lin1 with the curve that PeltaTia.PlaneLineOperation gives
        ' for lin2, using the plane through lin1's two ends and lin2's start, or Nothing.
        IsIntersectionXYZ = Nothing
        Dim vctA As XYZ = lin1.GetEndPoint(0) - lin1.GetEndPoint(1)
        Dim vctB As XYZ = lin2.GetEndPoint(0) - lin2.GetEndPoint(1)
        Dim vctC As XYZ = vctA.CrossProduct(vctB)
        Dim midCurve1 As Curve = Nothing
        Dim midCurve2 As Curve = Nothing
        ' Any exception while building that plane or curve is swallowed, which leaves midCurve1 as
        ' Nothing and the result as Nothing.
        Try
            Dim plan As New PeltaTia.PlaneLineOperation(lin1.GetEndPoint(0), lin1.GetEndPoint(1), lin2.GetEndPoint(0))
            midCurve2 = Line.CreateBound(lin1.GetEndPoint(0), lin1.GetEndPoint(1))
            midCurve1 = plan.GetLineToPlane(lin2)
        Catch ex As Exception

        End Try
        If midCurve1 Is Nothing Then
            Return IsIntersectionXYZ
        End If
        ' Both curves are unbound, so the point may lie beyond either element's ends, and callers
        ' test that with IsXYZInLine. A Disjoint or empty result gives Nothing; otherwise the
        ' first intersection point is returned.
        midCurve2.MakeUnbound()
        midCurve1.MakeUnbound()
        Dim interResults1 As IntersectionResultArray = New IntersectionResultArray()
        Dim result As SetComparisonResult = midCurve2.Intersect(midCurve1, interResults1)
        If result <> SetComparisonResult.Disjoint Then '不是全异
            If interResults1 IsNot Nothing AndAlso (Not interResults1.IsEmpty) Then '交结果存在及有点
                IsIntersectionXYZ = interResults1.Item(0).XYZPoint
            End If
        End If
    End Function
#End Region

End Class
