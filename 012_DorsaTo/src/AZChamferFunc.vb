' Joins two Revit pipes that meet at a fitting by inserting a diagonal chamfer pipe between them.
' IsConnElemet must run first: it walks the connector graph out from each pipe to find a pipe
' fitting they share that carries the 公称半径 parameter. It then widens the smaller pipe to the
' larger diameter and sets that radius. It returns the fitting, the smaller pipe's old diameter
' text and which pipe was smaller. ChamferPipe takes those outputs, finds where each pipe joins
' the fitting, deletes the fitting, inserts a copied pipe between two cut points, trims the
' originals, adds two elbows and restores the smaller diameter.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports PeltaTia
Imports RaldaZa.AzRevitBase.Common

Public Class AZChamferFunc
    Private _exEvent As Autodesk.Revit.UI.ExternalEvent '申明一个外部程序

    ''' <summary>
    ''' Created anew on each ChamferPipe call, which uses it to add the two elbows.
    ''' </summary>
    Private _pipeConnectionCommon As RaldaZa.AzRevitBase.Common.PipeConnectionCommon

    ''' <summary>
    ''' Returns True only when a shared fitting was found, the pipes are not collinear and the
    ''' resize transaction committed. connEle, minZJ and pipeMinZJ are outputs for ChamferPipe. If
    ''' the two pipes share connected elements but none is a qualifying fitting, it returns False
    ''' without a message.
    ''' </summary>
    Public Function IsConnElemet(ByVal p1 As Element, p2 As Element, ByRef connEle As Element, ByRef minZJ As String, ByRef pipeMinZJ As Integer) As Boolean
        Dim isChanged As Boolean = False
        Dim param1 As Parameter = p1.Parameter(BuiltInParameter.RBS_PIPE_DIAMETER_PARAM)
        Dim param2 As Parameter = p2.Parameter(BuiltInParameter.RBS_PIPE_DIAMETER_PARAM)
        Dim val1 As Double = param1.AsDouble
        Dim val2 As Double = param2.AsDouble

        Dim pMep As MEPCurve = TryCast(p1, MEPCurve)
        Dim locationCurve As LocationCurve = TryCast(pMep.Location, LocationCurve)
        Dim sMep As MEPCurve = TryCast(p2, MEPCurve)
        Dim locationCurve2 As LocationCurve = TryCast(sMep.Location, LocationCurve)
        Dim c1 As Curve = locationCurve.Curve
        Dim c2 As Curve = locationCurve2.Curve
        ' Both curves are made unbound so the intersection tests the infinite lines, and Equal
        ' then means the pipes lie on the same line.
        c1.MakeUnbound()
        c2.MakeUnbound()
        Dim compar As SetComparisonResult = c1.Intersect(c2)

        ' Walks from each pipe toward the other. An element found in both walks is reachable from
        ' both sides, which is how the fitting between them is detected.
        Dim conns As List(Of Element) = Me.PipeToPipe(p1, p2)
        Dim conns2 As List(Of Element) = Me.PipeToPipe(p2, p1)
        Dim sameCon As Boolean = False

        For Each ele In conns
            For Each ele1 In conns2
                If ele.Id = ele1.Id Then
                    sameCon = True
                    If ele.Category.Id.IntegerValue = BuiltInCategory.OST_PipeFitting Then
                        If RevitCommonClass.GetElemParameter(ele, "公称半径") Is Nothing Then
                            ' Continue For here advances the inner loop, so shared elements
                            ' without the radius parameter are skipped.
                            Continue For
                        End If
                        connEle = ele '连接管件
                        Exit For
                    End If
                End If
            Next
            If connEle IsNot Nothing Then
                Exit For
            End If
        Next
        If connEle IsNot Nothing AndAlso SetComparisonResult.Equal <> compar Then
            Using tr As New Transaction(m_doc)
                tr.Start("倒角")
                Dim paramR As Parameter = RevitCommonClass.GetElemParameter(connEle, "公称半径")
                ' With equal diameters the Else branch runs and pipe 1 is recorded as the smaller.
                ' Example: diameters 100 and 50: pipe 2 gets 100, pipeMinZJ = 2, minZJ holds pipe
                ' 2's old display text, and the radius becomes half of pipe 1's internal diameter
                ' value.
                If val1 > val2 Then
                    pipeMinZJ = 2
                    minZJ = param2.AsValueString
                    param2.SetValueString(param1.AsValueString)
                    If Not paramR.IsReadOnly Then
                        paramR.Set(val1 / 2.0)
                    End If
                Else
                    pipeMinZJ = 1
                    minZJ = param1.AsValueString
                    param1.SetValueString(param2.AsValueString)
                    If Not paramR.IsReadOnly Then
                        paramR.Set(val2 / 2.0)
                    End If
                End If

                Dim status As TransactionStatus = tr.Commit
                isChanged = status = TransactionStatus.Committed
            End Using


        End If
        ' No shared element means the pipes are not linked within the walk depth. A shared element
        ' on a collinear pair gets its own message.
        If Not sameCon Then
            If connEle Is Nothing Then
                TaskDialog.Show("提示", "两根管没有相连")
                isChanged = False
            End If
        Else
            If SetComparisonResult.Equal = compar Then
                '相同直线无法倒角
                TaskDialog.Show("提示", "两根管在同一线上无法倒角")
                isChanged = False
            End If
        End If

        Return isChanged
    End Function
    ''' <summary>
    ''' Expects the outputs of IsConnElemet: connEle joins p1 and p2, and pi (1 or 2) marks which
    ''' pipe had diameter minZJ before it was widened. Returns True only when the chamfer
    ''' transaction commits.
    ''' </summary>
    Public Function ChamferPipe(ByVal p1 As Element, p2 As Element, connEle As Element, minZJ As String, pi As Integer) As Boolean
        Dim isChanged As Boolean = False
        Dim pt1 As XYZ = Nothing
        Dim pt2 As XYZ = Nothing
        Dim pt3 As XYZ = Nothing
        Dim pt4 As XYZ = Nothing
        Me.GetConneElemPt(connEle, p1, pt1) '获取p1的连接几何信息
        Me.GetConneElemPt(connEle, p2, pt2)
        Dim p1id As ElementId = p1.Id
        ' If either pipe has no connector attached to connEle, nothing is changed, and the widened
        ' diameter from IsConnElemet is left in place.
        If pt1 Is Nothing Or pt2 Is Nothing Then
            Return isChanged
        End If
        _pipeConnectionCommon = New PipeConnectionCommon(m_doc)
        Dim pMep As MEPCurve = TryCast(p1, MEPCurve)
        Dim locationCurve As LocationCurve = TryCast(pMep.Location, LocationCurve)
        Dim sMep As MEPCurve = TryCast(p2, MEPCurve)
        Dim locationCurve2 As LocationCurve = TryCast(sMep.Location, LocationCurve)
        ' p2p2 is the point where the two pipe centrelines cross. It is used only to measure how
        ' far each connection point sits from that corner.
        Dim p2p2 As XYZ = PipeElemCommonClass.XYZTwoLinePoint(TryCast(locationCurve.Curve, Line), TryCast(locationCurve2.Curve, Line)) '求交点
        ' Also fills pt3 and pt4, which are kept below as the retained ends of the trimmed pipes.
        Dim line1 As Line = PeltaTia.PipeElemCommonClass.GetLineModelByIdenticalPT(p1, pt1, pt3, True)
        Dim line2 As Line = PeltaTia.PipeElemCommonClass.GetLineModelByIdenticalPT(p2, pt2, pt4, True)
        Dim length1 As Double = line1.Length
        Dim length2 As Double = line2.Length

        Dim distance1 As Double = p2p2.DistanceTo(pt1)
        Dim distance2 As Double = p2p2.DistanceTo(pt2)
        ' Each pipe must be at least 1.3 times its corner-to-connector distance. For example, a
        ' distance of 0.5 needs a length of at least 0.65. On failure, only the smaller pipe's
        ' diameter is restored.
        If length1 < distance1 * 1.3 Or length2 < distance2 * 1.3 Then '如果管的长度不满足倒角最小数，则不生成倒角
            TaskDialog.Show("提示", "选择的管长度太短无法倒角")
            Using tr As New Transaction(m_doc)
                tr.Start("倒角")
                SetPipeZj(If(pi = 1, p1, p2), minZJ)
                tr.Commit()
            End Using
            Return isChanged
        End If
        ' A normalized parameter that places the cut at half the corner distance from the line's
        ' start. Example: distance 2 and length 10 give 0.1, which is 1 unit along.
        Dim par1 As Double = distance1 / length1 / 2.0
        Dim par2 As Double = distance2 / length2 / 2.0

        Dim lnp1 As XYZ = line1.Evaluate(par1, True)
        Dim lnp2 As XYZ = line2.Evaluate(par2, True)
        Using tr As New Transaction(m_doc)
            tr.Start("倒角1")
            ' The fitting is deleted first, so the pipes can be reshaped and new elbows added at
            ' their new ends.
            m_doc.Delete(connEle.Id) '原始弯头删除
            ' A zero-offset copy of p1 becomes the chamfer pipe. It inherits the diameter set by
            ' IsConnElemet, which is the larger one.
            Dim newp1 As Element = m_doc.GetElement(ElementTransformUtils.CopyElement(m_doc, p1id, New XYZ(0, 0, 0)).ElementAt(0))

            Dim pMep1 As MEPCurve = TryCast(newp1, MEPCurve)
            Dim locationCurve11 As LocationCurve = TryCast(pMep1.Location, LocationCurve)
            locationCurve11.Curve = Line.CreateBound(lnp1, lnp2)

            ' The original curve's orientation is kept: if pt3 was the start point it stays the
            ' start, and otherwise it stays the end.
            If PipeElemCommonClass.IsIdenticalXYZ(pt3, locationCurve.Curve.GetEndPoint(0), 0.0001) Then
                locationCurve.Curve = Line.CreateBound(pt3, lnp1)
            Else
                locationCurve.Curve = Line.CreateBound(lnp1, pt3)
            End If
            If PipeElemCommonClass.IsIdenticalXYZ(pt4, locationCurve2.Curve.GetEndPoint(0), 0.0001) Then
                locationCurve2.Curve = Line.CreateBound(pt4, lnp2)
            Else
                locationCurve2.Curve = Line.CreateBound(lnp2, pt4)
            End If

            ' Elbows join the chamfer pipe to each trimmed original at lnp1 and lnp2.
            _pipeConnectionCommon.MEPCurveElbow(pMep1, pMep)

            _pipeConnectionCommon.MEPCurveElbow(pMep1, sMep)
            ' The smaller pipe gets back its original diameter only after the elbows exist.
            If pi = 1 Then '设置大管为最小管径
                SetPipeZj(p1, minZJ)
            Else
                SetPipeZj(p2, minZJ)
            End If
            Dim status As TransactionStatus = tr.Commit
            isChanged = status = TransactionStatus.Committed
        End Using
        Return isChanged
    End Function
    ''' <summary>
    ''' Sets the pipe diameter from display text, so the caller must have a transaction open.
    ''' </summary>
    Private Sub SetPipeZj(ByVal elem As Element, val As String)
        Dim par As Parameter = elem.Parameter(BuiltInParameter.RBS_PIPE_DIAMETER_PARAM)
        par.SetValueString(val)

    End Sub

    ''' <summary>
    ''' Lists the owners of every connector attached to ele's connectors, skipping ele itself. For a
    ''' family instance, MEPSystem owners are also skipped. Any other element type yields an empty
    ''' list, and an owner may appear more than once.
    ''' </summary>
    Private Function GetConneElemList(ByVal ele As Element) As List(Of Element)
        Dim list As New List(Of Element)
        Dim fi As FamilyInstance = TryCast(ele, FamilyInstance)

        If fi IsNot Nothing Then
            Dim csi As ConnectorSetIterator = fi.MEPModel.ConnectorManager.Connectors.ForwardIterator
            While csi.MoveNext
                Dim c1 As Connector = TryCast(csi.Current, Connector)
                If c1.IsConnected Then
                    Dim refs As ConnectorSet = c1.AllRefs
                    Dim csi2 As ConnectorSetIterator = refs.ForwardIterator
                    While csi2.MoveNext
                        Dim c2 As Connector = TryCast(csi2.Current, Connector)
                        If c2 IsNot Nothing Then
                            If c2.Owner.UniqueId <> c1.Owner.UniqueId Then
                                Dim m11 As MEPSystem = TryCast(c2.Owner, MEPSystem)
                                If m11 IsNot Nothing Then
                                    Continue While
                                End If
                                list.Add(c2.Owner)
                            End If

                        End If
                    End While
                End If
            End While

        ElseIf TypeOf (ele) Is Plumbing.Pipe Then
            Dim pi As Plumbing.Pipe = TryCast(ele, Plumbing.Pipe)
            If pi IsNot Nothing Then

                Dim csi As ConnectorSetIterator = pi.ConnectorManager.Connectors.ForwardIterator
                While csi.MoveNext
                    Dim c1 As Connector = TryCast(csi.Current, Connector)
                    If c1.IsConnected Then
                        Dim refs As ConnectorSet = c1.AllRefs
                        Dim csi2 As ConnectorSetIterator = refs.ForwardIterator
                        While csi2.MoveNext
                            Dim c2 As Connector = TryCast(csi2.Current, Connector)
                            If c2 IsNot Nothing Then
                                If c2.Owner.UniqueId <> c1.Owner.UniqueId Then
                                    list.Add(c2.Owner)
                                End If

                            End If
                        End While
                    End If
                End While
            End If
        End If

        Return list
    End Function
    ''' <summary>
    ''' pt1 is reset first so callers can test it for Nothing. It stays Nothing when ele is not a
    ''' family instance or has no connector attached to p1. If there are several, the last match
    ''' wins.
    ''' </summary>
    Private Sub GetConneElemPt(ByVal ele As Element, p1 As Element, ByRef pt1 As XYZ)
        '求连接管道的连接点
        pt1 = Nothing

        Dim fi As FamilyInstance = TryCast(ele, FamilyInstance)


        If fi IsNot Nothing Then
            Dim csi As ConnectorSetIterator = fi.MEPModel.ConnectorManager.Connectors.ForwardIterator
            While csi.MoveNext
                Dim c1 As Connector = TryCast(csi.Current, Connector)
                If c1.IsConnected Then
                    Dim refs As ConnectorSet = c1.AllRefs
                    Dim csi2 As ConnectorSetIterator = refs.ForwardIterator
                    While csi2.MoveNext
                        Dim c2 As Connector = TryCast(csi2.Current, Connector)
                        Dim m11 As MEPSystem = TryCast(c2.Owner, MEPSystem)
                        If m11 IsNot Nothing Then
                            Continue While
                        End If
                        If c2 IsNot Nothing Then
                            If c2.Owner.UniqueId <> c1.Owner.UniqueId Then
                                If c2.Owner.Id = p1.Id Then
                                    pt1 = c2.Origin
                                End If
                            End If

                        End If
                    End While
                End If
            End While
        End If
    End Sub
    ''' <summary>
    ''' Collects elements up to three connector hops from p1. Scanning of a branch stops at the
    ''' first neighbour that is p2. Neighbours listed after p2 are not visited, and duplicates may
    ''' occur.
    ''' </summary>
    Private Function PipeToPipe(ByVal p1 As Element, ByVal p2 As Element) As List(Of Element)
        Dim list As New List(Of Element)
        Dim lis As List(Of Element) = Me.GetConneElemList(p1)
        Dim i As Integer = 1
        For Each el In lis
            If el.Id = p2.Id Then
                Exit For
            Else
                list.Add(el)
                Me.PipeToPipeChilad(p1.Id, el, p2, i, list)
            End If
        Next
        Return list
    End Function

    ''' <summary>
    ''' i is passed ByVal, so each branch counts its own depth. A start of 1 allows two further
    ''' levels before the i = 3 cut-off.
    ''' </summary>
    Private Sub PipeToPipeChilad(ByVal linkID As ElementId, ByVal p1 As Element, ByVal p2 As Element, ByVal i As Integer, ByRef list As List(Of Element))
        If i = 3 Then 'i用于深度遍历
            Exit Sub
        End If
        i = i + 1
        Dim lis As List(Of Element) = Me.GetConneElemList(p1)
        For Each el In lis
            ' Skipping linkID only prevents stepping straight back to the parent. Longer cycles
            ' are limited by the depth counter.
            If el.Id = linkID Then
                Continue For
            Else
                If el.Id = p2.Id Then
                    Exit For
                Else
                    list.Add(el)
                    Me.PipeToPipeChilad(p1.Id, el, p2, i, list)
                End If

            End If

        Next


    End Sub
End Class
