' Rounds pipe lengths to a modulus chosen on a Revit form by moving the fittings at the pipe ends
' along the pipe axis, and runs as an external event handler. The caller fills the public fields
' and then raises the event. Execute reads the diameter limit and the modulus from BForm and
' branches on funcSerial. Mode 1 walks each group in dic: it moves the fitting that GetDirection
' finds, then RecursionGroup moves the remaining fittings one by one. Mode 2 moves the single
' fitting held in selref. TransMol rounds in millimetres, and every distance is divided by 304.8
' to get Revit feet before a move.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Math
Imports RevitLibIxreVik
Imports FuncIxreVik.PubModule
Imports FuncIxreVik


Public Class MtarialEventHandler
    Implements Autodesk.Revit.UI.IExternalEventHandler


    ''' <summary>
    ''' Form whose DiameterBox (millimetres) and ComboBoxEdit1 (rounding modulus) are read in
    ''' Execute and again at every recursion step.
    ''' </summary>
    Public BForm As BranchPipeCuttingMaterialForm
    ''' <summary>
    ''' Mode 1 input: each key is the id of a pipe, and its list holds the pipes of that group;
    ''' Execute reverses each list in place, so the stored order changes after a run.
    ''' </summary>
    Public dic As Dictionary(Of ElementId, List(Of Plumbing.Pipe))
    ''' <summary>
    ''' Selects the mode: 1 processes dic and 2 processes selref; any other value makes Execute do
    ''' nothing.
    ''' </summary>
    Public funcSerial As Integer
    ''' <summary>
    ''' Mode 2 input: the pipe to round and the fitting at its end that gets moved.
    ''' </summary>
    Public selref As (Plumbing.Pipe, FamilyInstance)

    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute

        ' The limit is entered in millimetres and compared against the diameter parameter in feet;
        ' text that is not a number throws here, outside the Try.
        Dim maxdia As Double = CDbl(BForm.DiameterBox.Text) / 304.8
        Dim connermol As String = BForm.ComboBoxEdit1.Text


        ' One transaction object is started and committed several times per key, so a failure
        ' rolls back only the step in progress.
        Dim revitTrans As New Transaction(doc, "cut")

        If funcSerial = 1 Then
            Try
                For Each key As ElementId In dic.Keys
                    ' origindis adds each pipe length after TransMol rounding and totaldis adds
                    ' the raw lengths, both in millimetres; pipes wider than maxdia add nothing.
                    Dim origindis As Double = 0
                    Dim totaldis As Double = 0
                    Dim doPipGroup As New List(Of Plumbing.Pipe)
                    Dim pplist As List(Of Plumbing.Pipe) = dic(key)
                    For Each pip As Plumbing.Pipe In pplist
                        If pip.LookupParameter("直径").AsDouble > maxdia Then
                            Continue For
                        End If
                        Dim pipl As Double? = pip.LookupParameter("长度").AsDouble * 304.8
                        totaldis += pipl
                        origindis += TransMol(connermol, pipl)
                        doPipGroup.Add(pip)
                    Next

                    ' Gives the unit direction along the key pipe toward its fitting end, the
                    ' fitting's location and the fitting itself; Item1 is Nothing when no
                    ' qualifying connector leads to a family instance, and that group is skipped.
                    Dim direcPoint = GetDirection(doc.GetElement(key))
                    If direcPoint.Item1 Is Nothing Then
                        Continue For
                    End If


                    ' For example, pipes of 1230 and 1280 mm with modulus 100 round to 1200 and
                    ' 1300, so movedis is (2500 - 2510)/304.8 ft and the fitting moves 10 mm back
                    ' along the pipe.
                    Dim movedis As Double = (origindis - totaldis) / 304.8
                    revitTrans.Start()
                    MoveElement(direcPoint.Item3, direcPoint.Item1, movedis)
                    revitTrans.Commit()
                    pplist.Reverse()


                    ' The key pipe's fitting has already moved, so only the other pipes take part
                    ' in the recursion.
                    Dim leftGroup As List(Of Plumbing.Pipe) = removePip(pplist, doc.GetElement(key))

                    ' The whole recursive chain of moves shares this one transaction, so it is
                    ' committed or rolled back as a unit.
                    revitTrans.Start("the other")
                    RecursionGroup(leftGroup, direcPoint.Item2, direcPoint.Item1)
                    revitTrans.Commit()
                Next
            Catch ex As Exception
                ' A failure stops all remaining keys; only the transaction still open is rolled
                ' back, and moves already committed stay.
                If revitTrans.GetStatus() = TransactionStatus.Started Then
                    revitTrans.RollBack()
                End If
                revitTrans.Dispose()
                MsgBox(ex.Message)
            End Try

        ElseIf funcSerial = 2 Then
            ' Both checks must pass before anything moves; if either fails, a message is shown and
            ' the model is left unchanged.
            Dim pipeEle As Plumbing.Pipe = selref.Item1
            If pipeEle.LookupParameter("直径").AsDouble > maxdia Then
                MsgBox("直径不在此范围内")
                Exit Sub
            End If
            If BranchPipeCuttingMaterialForm.IsHorizontalPipe(pipeEle) = False Then
                MsgBox("非水平管道")
                Exit Sub
            End If

            ' Same rounding as in mode 1 but for one pipe: a 60 mm pipe with modulus 100 becomes
            ' 100, so the fitting moves 40 mm outward along the pipe.
            Dim pipeleng As Double? = pipeEle.LookupParameter("长度").AsDouble * 304.8
            Dim origindis As Double = TransMol(connermol, pipeleng)
            Dim movedis As Double? = (origindis - pipeleng) / 304.8

            ' This overload takes the direction from whichever pipe end lies nearer the selected
            ' fitting.
            Dim direcDis = GetDirection(pipeEle, selref.Item2)
            revitTrans.Start("the single")
            MoveElement(selref.Item2, direcDis, movedis)
            revitTrans.Commit()
        End If
    End Sub
    ''' <summary>
    ''' Builds a new list without any pipe whose id matches element, dropping every duplicate of it
    ''' and leaving the input list unchanged.
    ''' </summary>
    Private Function removePip(group As List(Of Plumbing.Pipe), element As Element) As List(Of Plumbing.Pipe)
        Dim newlist As New List(Of Plumbing.Pipe)
        For Each pip As Plumbing.Pipe In group
            If pip.Id.IntegerValue = element.Id.IntegerValue Then
                Continue For
            End If
            newlist.Add(pip)
        Next
        Return newlist

    End Function

    ''' <summary>
    ''' Each call moves the fitting nearest pt by the rounding difference summed over all remaining
    ''' eligible pipes, drops the pipe attached to that fitting and recurses. It ends on an empty
    ''' group, when no pipe passes the diameter filter, or once a single pipe is left.
    ''' </summary>
    Private Sub RecursionGroup(group As List(Of Plumbing.Pipe), pt As XYZ, direc As XYZ)
        If group.Count = 0 Then
            Exit Sub
        End If
        Dim maxdia As Double = CDbl(BForm.DiameterBox.Text) / 304.8
        Dim connermol As String = BForm.ComboBoxEdit1.Text

        Dim origindis As Double = 0
        Dim totaldis As Double = 0
        Dim doPipGroup As New List(Of Plumbing.Pipe)
        For Each pip As Plumbing.Pipe In group
            If pip.LookupParameter("直径").AsDouble > maxdia Then
                Continue For
            End If
            Dim pipl As Double? = pip.LookupParameter("长度").AsDouble * 304.8
            totaldis = totaldis + pipl
            origindis += TransMol(connermol, pipl)
            doPipGroup.Add(pip)
        Next
        If doPipGroup.Count = 0 Then
            Exit Sub
        End If

        Dim removepip As Plumbing.Pipe = Nothing
        ' removepip is filled ByRef with the pipe through which the chosen fitting was found, and
        ' that pipe is dropped before recursing.
        Dim famins As FamilyInstance = GetConnector(doPipGroup, pt, removepip)
        Dim movedis As Double = (origindis - totaldis) / 304.8
        MoveElement(famins, direc, movedis)

        If doPipGroup.Count = 1 Then
            Exit Sub
        End If
        ' Only pipes that passed the diameter filter are carried forward, so wider pipes are not
        ' looked at again deeper down.
        Dim leftGroup As List(Of Plumbing.Pipe) = Me.removePip(doPipGroup, removepip)
        RecursionGroup(leftGroup, pt, direc)


    End Sub


    ''' <summary>
    ''' Finds the fitting closest to item2 over all connectors of all pipes. A reference owned by a
    ''' family instance is measured at its location point. A reference owned by a piping system
    ''' triggers a box search for pipe fittings around that connector. maxdis holds the smallest
    ''' distance so far. If nothing is found, Nothing is returned and mpipe keeps its incoming
    ''' value.
    ''' </summary>
    Private Function GetConnector(movePipe As List(Of Plumbing.Pipe), item2 As XYZ, ByRef mpipe As Plumbing.Pipe) As FamilyInstance
        Dim visitedConnectors As New HashSet(Of ElementId)
        Dim maxdis As Double = Double.MaxValue
        Dim returnFamIns As FamilyInstance = Nothing

        Dim viewpipes As Boolean = False


        For Each pip As Plumbing.Pipe In movePipe
            Dim connectorSet = pip.ConnectorManager.Connectors
            For Each connector As Connector In connectorSet
                For Each othercor As Connector In connector.AllRefs


                    If TypeOf othercor.Owner Is FamilyInstance Then
                        Dim ocorxyz As XYZ = CType(othercor.Owner.Location, LocationPoint).Point
                        If ocorxyz.DistanceTo(item2) < maxdis Then
                            maxdis = ocorxyz.DistanceTo(item2)
                            returnFamIns = CType(othercor.Owner, FamilyInstance)
                            mpipe = pip
                        End If
                    ElseIf TypeOf othercor.Owner Is Plumbing.PipingSystem Then
                        viewpipes = True
                        Dim house As Element = connector.Owner
                        Dim conorigin As XYZ = connector.Origin
                        Dim bbxyz As BoundingBoxXYZ = BranchPipeSupportForm.CreateBoundingBoxFromPoint(conorigin)
                        Dim elementList As List(Of Element) = CType(RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_PipeFitting, bbxyz), List(Of Element))

                        For Each ele As Element In elementList
                            Dim pxyz As XYZ = CType(ele.Location, LocationPoint).Point
                            If pxyz.DistanceTo(item2) < maxdis Then
                                maxdis = pxyz.DistanceTo(item2)
                                returnFamIns = CType(ele, FamilyInstance)
                                mpipe = pip
                            End If
                        Next
                    End If
                Next
            Next
        Next
        Return returnFamIns

    End Function
    ''' <summary>
    ''' Pairs the closest connectors of the pipe and the fitting. Returns True if either connector
    ''' of that pair already reports a connection or ConnectTo succeeds. Returns False if either set
    ''' has no connectors or ConnectTo throws. As a model change, it needs an open transaction.
    ''' </summary>
    Public Shared Function ConnectPipeToFitting(ByVal doc As Document, ByVal pipe As Plumbing.Pipe, ByVal fitting As FamilyInstance) As Boolean
        Dim pipeConnectorSet As ConnectorSet = CType(pipe, MEPCurve).ConnectorManager.Connectors
        Dim fittingConnectorSet As ConnectorSet = fitting.MEPModel.ConnectorManager.Connectors

        Dim pipeConnector As Connector = Nothing
        Dim fittingConnector As Connector = Nothing
        Dim shortestDistance As Double = Double.MaxValue

        ' 遍历管道连接器，查找最短距离
        For Each pipeCon As Connector In pipeConnectorSet
            For Each fittingCon As Connector In fittingConnectorSet
                Dim distance As Double = pipeCon.Origin.DistanceTo(fittingCon.Origin)
                If distance < shortestDistance Then
                    shortestDistance = distance
                    pipeConnector = pipeCon
                    fittingConnector = fittingCon
                End If
            Next
        Next

        ' 如果找到了最接近的连接器
        If pipeConnector IsNot Nothing AndAlso fittingConnector IsNot Nothing Then
            Try
                ' 检查是否已连接
                If pipeConnector.IsConnected OrElse fittingConnector.IsConnected Then
                    Return True
                Else
                    ' 尝试连接
                    pipeConnector.ConnectTo(fittingConnector)
                    Return True
                End If
            Catch ex As Exception
                Return False
            End Try
        End If

        Return False
    End Function

    ''' <summary>
    ''' direc is a unit vector from Line.Direction, so movedis is the distance in feet; the caller
    ''' must have a transaction started.
    ''' </summary>
    Private Sub MoveElement(ele As FamilyInstance, direc As XYZ, movedis As Double)
        ElementTransformUtils.MoveElement(doc, ele.Id, direc * movedis)

    End Sub

    ''' <summary>
    ''' Skips connectors that the support form reports as leading to a horizontal pipe and returns
    ''' at the first family instance found among the references. The line direction is negated when
    ''' the start point lies nearer the fitting, so it points toward the fitting end. With no match
    ''' the function ends without a Return, giving a tuple whose items are all Nothing.
    ''' </summary>
    Private Function GetDirection(element As Plumbing.Pipe) As (XYZ, XYZ, FamilyInstance)
        Dim visitedConnectors As New HashSet(Of ElementId)
        Dim maxdis As Double = Double.MaxValue
        Dim returnFamIns As FamilyInstance = Nothing

        Dim connectorSet = element.ConnectorManager.Connectors
        For Each connector As Connector In connectorSet

            If BranchPipeSupportForm.IsConnectedToHorizontalPipe(doc, connector, visitedConnectors) Then
                Continue For
            End If

            For Each othercor As Connector In connector.AllRefs
                If TypeOf othercor.Owner Is FamilyInstance Then
                    Dim ocorxyz As XYZ = CType(othercor.Owner.Location, LocationPoint).Point
                    Dim curve As Curve = CType(element.Location, LocationCurve).Curve
                    Dim endup As XYZ = curve.GetEndPoint(0)
                    Dim enddown As XYZ = curve.GetEndPoint(1)
                    Dim p1Dis As Double = endup.DistanceTo(ocorxyz)
                    Dim p2Dis As Double = enddown.DistanceTo(ocorxyz)
                    If p1Dis < p2Dis Then
                        Return (-CType(curve, Line).Direction, ocorxyz, CType(othercor.Owner, FamilyInstance))
                    Else
                        Return (CType(curve, Line).Direction, ocorxyz, CType(othercor.Owner, FamilyInstance))
                    End If
                End If
            Next
        Next

    End Function
    ''' <summary>
    ''' Uses the same direction rule as the other overload but takes the fitting as given, so no
    ''' connector search is done.
    ''' </summary>
    Private Function GetDirection(element As Plumbing.Pipe, famins As FamilyInstance) As XYZ
        Dim item2 As XYZ = CType(famins.Location, LocationPoint).Point
        Dim connectorSet As ConnectorSet = element.ConnectorManager.Connectors
        Dim curve As Curve = CType(element.Location, LocationCurve).Curve
        Dim endup As XYZ = curve.GetEndPoint(0)
        Dim enddown As XYZ = curve.GetEndPoint(1)

        Dim returnxyz As XYZ = Nothing

        If endup.DistanceTo(item2) < enddown.DistanceTo(item2) Then
            returnxyz = -CType(curve, Line).Direction
        Else
            returnxyz = CType(curve, Line).Direction
        End If

        Return returnxyz

    End Function
    ''' <summary>
    ''' Rounds to the nearest multiple of mol and never goes below one mol: with mol 100, 60 gives
    ''' 100, 1234 gives 1200 and 1280 gives 1300, while 1250 rounds down because the test is
    ''' strictly greater. Execute passes the combo box text as mol, converted implicitly to a
    ''' number.
    ''' </summary>
    Private Function TransMol(mol As Double, molDouble As Double) As Double
        If molDouble < mol Then
            Return mol
        End If
        Dim c As Double = molDouble Mod mol
        Dim d As Double = molDouble - c
        If c > mol / 2 Then
            d += mol
        End If
        Return d

    End Function

    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "s"
    End Function
End Class
