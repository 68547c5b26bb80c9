' Lets the user pick pipes in Revit and passes the picks to a MtarialEventHandler through an
' ExternalEvent, either as groups of in-line horizontal pipes or as a single pipe with its
' fitting. In the multi-select path, the picked pipes are filtered. Each group starts from a
' horizontal pipe that BranchPipeSupportForm.IsEndPipe accepts, and a recursive walk over the
' connector graph collects the horizontal pipes parallel to it. ReCheckEndPipe chooses the key for
' each group. In both paths the form writes BForm, funcSerial and a payload onto the shared
' handler and then raises the event, so those fields must be set before Raise.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik

Public Class BranchPipeCuttingMaterialForm
    Private uiDoc As UIDocument
    ''' <summary>
    ''' One handler per form. The click handlers fill its BForm, funcSerial and payload fields and
    ''' then raise MExEvent, so the handler later works with whatever values were written last.
    ''' </summary>
    Public MHandler As New MtarialEventHandler()
    Public MExEvent As ExternalEvent = ExternalEvent.Create(MHandler)
    Public Sub New(uiDoc As UIDocument)
        InitializeComponent()
        Me.uiDoc = uiDoc
    End Sub

    Private Sub BranchPipeCuttingMaterialForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Accepts any text that parses to a number greater than zero. Anything else, such as empty
    ''' text, "0" or "-5", resets the box to 65 and shows an error. Resetting the text raises this
    ''' event again, but "65" passes, so it does not loop.
    ''' </summary>
    Private Sub DiameterBox_TextChanged(sender As Object, e As EventArgs) Handles DiameterBox.TextChanged
        Dim txt As String = DiameterBox.Text
        Dim txtnum As Double = 65
        Dim defaultnum As String = "65"
        If Double.TryParse(txt, txtnum) Then
            If txtnum > 0 Then
            Else
                DiameterBox.Text = defaultnum
                MsgBox("输入格式有误！")
            End If
        Else
            DiameterBox.Text = defaultnum
            MsgBox("输入格式有误！")
        End If
    End Sub

    Private Sub mutibtn_Click(sender As Object, e As EventArgs) Handles mutibtn.Click
        Dim references As IList(Of Reference) = Nothing
        Try
            ' PickObjects throws when the user cancels, so any exception ends the click with
            ' nothing sent.
            references = uiDoc.Selection.PickObjects(ObjectType.Element)
        Catch ex As Exception
            Exit Sub
        End Try

        ' Only Pipe instances pass this filter. Their ids become the set used later to keep each
        ' traced run inside the user's selection.
        Dim groups As New List(Of Pipe)
        Dim newSelectElIds As New List(Of ElementId)
        For Each refer As Reference In references
            Dim ele As Element = PubModule.doc.GetElement(refer)

            If IsPipeOrFitting(ele) Then
                groups.Add(ele)
                newSelectElIds.Add(ele.Id)
            End If
        Next
        ' Shared across all start pipes. Once a pipe joins a group it is skipped for every later
        ' group, so each selected pipe ends up in at most one group.
        Dim visitedElements As New HashSet(Of ElementId)
        Dim groupDic As New Dictionary(Of ElementId, List(Of Pipe))

        ' A group starts only from a selected pipe that is both an end pipe and horizontal. Other
        ' selected pipes can join a group only as part of such a run.
        For Each pip As Pipe In groups

            If BranchPipeSupportForm.IsEndPipe(PubModule.doc, pip, Nothing) Then
                Dim connectedHorizontalPipes As New List(Of Pipe)
                If IsHorizontalPipe(pip) Then

                    ' 获取所有与该水平管道相连且为水平的管道
                    Dim horizontalPipes = GetConnectedHorizontalPipes(PubModule.doc, pip)

                    ' The walk can reach pipes outside the selection; those are dropped here.
                    ' Pipes already claimed by an earlier group are also skipped.
                    For Each hpip As Pipe In horizontalPipes
                        If visitedElements.Contains(hpip.Id) Then
                            Continue For
                        Else
                            If newSelectElIds.Contains(hpip.Id) Then
                                visitedElements.Add(hpip.Id)
                                connectedHorizontalPipes.Add(hpip)
                            End If
                        End If
                    Next

                    If connectedHorizontalPipes.Count > 0 Then
                        ' The key is normally the start pipe, but ReCheckEndPipe may swap it for
                        ' another end pipe in the same group.
                        Dim keyId As ElementId = ReCheckEndPipe(pip, connectedHorizontalPipes)
                        groupDic.Add(keyId, connectedHorizontalPipes)
                    End If
                End If
            End If
        Next
        ' funcSerial 1 tells the handler to read dic. Raise only queues the work, so the handler
        ' runs after this method returns.
        MHandler.BForm = Me
        MHandler.funcSerial = 1
        MHandler.dic = groupDic
        MExEvent.Raise()
    End Sub
    ''' <summary>
    ''' Looks at every element attached to the pipe's connectors. If any is a family instance with
    ''' fewer than two connectors, such as a one-connector cap, the first other pipe in the group
    ''' that IsEndPipe accepts is returned instead. With no such fitting, or no other end pipe in
    ''' the group, the pipe's own id is returned.
    ''' </summary>
    Private Function ReCheckEndPipe(pip As Pipe, newgroups As List(Of Pipe)) As ElementId
        Dim connectors As ConnectorSet = GetConnectors(pip)
        Dim flag As Boolean = False
        For Each connector As Connector In connectors
            For Each conn As Connector In connector.AllRefs
                Dim ele As Element = conn.Owner
                If TypeOf ele Is FamilyInstance Then
                    Dim fitConnectors = GetConnectors(ele)
                    If fitConnectors.Size < 2 Then
                        flag = True
                    End If
                End If
            Next
        Next
        If flag = True Then
            For Each pi As Pipe In newgroups
                If pi.Id = pip.Id Then
                    Continue For
                Else
                    If BranchPipeSupportForm.IsEndPipe(PubModule.doc, pi, Nothing) Then
                        Return pi.Id
                    End If
                End If
            Next
        End If
        Return pip.Id
    End Function


    Private Sub singlebtn_Click(sender As Object, e As EventArgs) Handles singlebtn.Click
        Try

            ' Two picks in order: the first is limited by SelectFilter to pipe, duct or cable
            ' tray, and the second accepts any element. The pair is sent only when the first is a
            ' Pipe and the second is in the pipe fitting category. Cancelling either pick throws,
            ' and the empty Catch ends the click silently.
            Dim filter As New SelectFilter(New List(Of Type) From {GetType(Pipe), GetType(Duct), GetType(CableTray)})
            Dim refe1 As Reference = uiDoc.Selection.PickObject(ObjectType.Element, filter, "请选择管道")
            Dim refe2 As Reference = uiDoc.Selection.PickObject(ObjectType.Element, "请选择管件")
            Dim ele As Element = PubModule.doc.GetElement(refe2)
            If refe1 Is Nothing OrElse Not IsFitting(ele) OrElse Not TypeOf PubModule.doc.GetElement(refe1) Is Pipe Then
                MsgBox("请重新选择管道和管件！")
                Exit Sub
            End If
            Dim pipe As Pipe = PubModule.doc.GetElement(refe1)
            MHandler.BForm = Me
            MHandler.funcSerial = 2
            ' funcSerial 2 tells the handler to read selref, a tuple of the pipe and the fitting.
            MHandler.selref = (pipe, ele)
            MExEvent.Raise()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Starts a depth-first walk with a fresh visited set. A horizontal start pipe is collected
    ''' first and so sets the reference direction for the whole run.
    ''' </summary>
    Public Shared Function GetConnectedHorizontalPipes(doc As Document, startPipe As Pipe) As List(Of Pipe)
        Dim connectedPipes As New List(Of Pipe)
        Dim visitedElements As New HashSet(Of ElementId)

        TraverseConnectedPipes(doc, startPipe, visitedElements, connectedPipes)

        Return connectedPipes
    End Function

    ''' <summary>
    ''' Recursive step. An element is marked visited before its neighbours are explored, which stops
    ''' cycles through fittings. A horizontal pipe is collected only if it is parallel or
    ''' antiparallel to connectedPipes(0). A horizontal pipe turning 90 degrees in plan is still
    ''' walked through but not collected.
    ''' </summary>
    Private Shared Sub TraverseConnectedPipes(doc As Document, element As Element, visitedElements As HashSet(Of ElementId), connectedPipes As List(Of Pipe))
        If visitedElements.Contains(element.Id) Then
            Return
        End If
        visitedElements.Add(element.Id)
        If TypeOf element Is Pipe Then
            Dim pipe As Pipe = DirectCast(element, Pipe)
            Dim pipeDirection As XYZ = GetPipeDirection(pipe)
            If IsHorizontalPipe(pipe) Then
                If connectedPipes.Count > 0 Then
                    Dim firstPipeDirection As XYZ = GetPipeDirection(connectedPipes(0))
                    If AreDirectionsAlignedOrOpposite(firstPipeDirection, pipeDirection) Then
                        connectedPipes.Add(pipe)
                    End If
                Else
                    connectedPipes.Add(pipe)
                End If
            End If
        End If
        Dim connectors As ConnectorSet = GetConnectors(element)
        For Each connector As Connector In connectors
            For Each connectedConnector As Connector In connector.AllRefs
                Dim connectedElement As Element = connectedConnector.Owner
                If visitedElements.Contains(connectedElement.Id) Then
                    Continue For
                End If

                ' Vertical or sloped pipes are neither collected nor walked into, so a riser ends
                ' the run there.
                If TypeOf connectedElement Is Pipe Then
                    Dim connectedPipe As Pipe = DirectCast(connectedElement, Pipe)
                    If IsHorizontalPipe(connectedPipe) Then
                        TraverseConnectedPipes(doc, connectedPipe, visitedElements, connectedPipes)
                    End If
                ElseIf TypeOf connectedElement Is FamilyInstance Then

                    ' A fitting joining more than two horizontal pipes, such as a level tee (count
                    ' 3), stops the walk. Return leaves this whole call, so the current element's
                    ' remaining connectors are not explored either.
                    Dim horizontalPipeCount As Integer = CountConnectedHorizontalPipes(DirectCast(connectedElement, FamilyInstance))
                    If horizontalPipeCount > 2 Then
                        Return
                    End If

                    TraverseConnectedPipes(doc, connectedElement, visitedElements, connectedPipes)
                ElseIf TypeOf connectedElement Is PipingSystem Then
                    ' Here the connector is only linked to the piping system, not physically
                    ' joined to a neighbour. The next pipe is therefore searched for geometrically
                    ' among pipe curves nearby.
                    Dim lastElement = connector.Owner
                    If TypeOf lastElement Is Pipe Then
                        ' For a pipe, a box around the open connector's origin is searched. Every
                        ' horizontal pipe found, other than this one, is walked into.
                        Dim oripoint As XYZ = connector.Origin
                        Dim box As BoundingBoxXYZ = BranchPipeSupportForm.CreateBoundingBoxFromPoint(oripoint)
                        Dim els As List(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_PipeCurves, box)
                        For Each el As Element In els
                            If Not IsHorizontalPipe(el) Then

                            Else
                                If Not (el.Id.IntegerValue = lastElement.Id.IntegerValue) Then
                                    TraverseConnectedPipes(doc, el, visitedElements, connectedPipes)
                                End If
                            End If


                        Next
                    Else
                        ' For a fitting, its whole bounding box is searched, and pipes already
                        ' connected to the fitting are excluded. Only horizontal pipes that sit in
                        ' the box without a connection are walked into. A fitting without a
                        ' bounding box is skipped.
                        Dim bounding As BoundingBoxXYZ = lastElement.BoundingBox(Nothing)
                        If bounding Is Nothing Then
                            Continue For
                        End If
                        Dim els As List(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_PipeCurves, bounding)
                        Dim connectssets As ConnectorSet = DirectCast(lastElement, FamilyInstance).MEPModel.ConnectorManager.Connectors
                        Dim eleids As New List(Of ElementId)

                        For Each elconn As Connector In connectssets
                            For Each refconn As Connector In elconn.AllRefs
                                If Not IsPipeOrFitting(refconn.Owner) Then
                                    Continue For
                                Else
                                    eleids.Add(refconn.Owner.Id)
                                End If
                            Next
                        Next
                        For Each el As Element In els
                            If eleids.Contains(el.Id) Then
                                Continue For
                            End If
                            If Not IsHorizontalPipe(el) Then

                            Else
                                If Not (el.Id.IntegerValue = lastElement.Id.IntegerValue) Then
                                    TraverseConnectedPipes(doc, el, visitedElements, connectedPipes)
                                End If
                            End If


                        Next
                    End If

                End If
            Next
        Next
    End Sub

    Private Shared Function GetPipeDirection(pipe As Pipe) As XYZ

        Dim curve As Curve = DirectCast(pipe.Location, LocationCurve).Curve

        ' Takes the tangent at the start of the location curve. For a straight pipe this points
        ' from start to end, so two pipes drawn in opposite directions give opposite vectors.
        Dim direction As XYZ = curve.ComputeDerivatives(0, True).BasisX
        Return direction.Normalize()
    End Function

    Private Shared Function AreDirectionsAlignedOrOpposite(dir1 As XYZ, dir2 As XYZ) As Boolean
        ' Both inputs are unit vectors, so the dot product is the cosine of the angle between
        ' them. Values within 0.01 of 1 or -1 pass, allowing about 8 degrees of deviation. For
        ' example, cos 5° ≈ 0.996 passes and cos 10° ≈ 0.985 fails.
        Dim dot As Double = dir1.DotProduct(dir2)
        Return Math.Abs(dot - 1) < 0.01 OrElse Math.Abs(dot + 1) < 0.01
    End Function

    Public Shared Function GetConnectors(element As Element) As ConnectorSet
        If TypeOf element Is Pipe Then
            Dim pipe As Pipe = DirectCast(element, Pipe)
            Return pipe.ConnectorManager.Connectors
        ElseIf TypeOf element Is FamilyInstance Then
            Dim equip As FamilyInstance = DirectCast(element, FamilyInstance)
            Return equip.MEPModel.ConnectorManager.Connectors
        End If
        ' Reached for any element that is neither a Pipe nor a FamilyInstance.
        Return Nothing
    End Function

    ''' <summary>
    ''' Counts horizontal pipes over every reference of every connector, so a pipe is counted once
    ''' per connection. An elbow between a horizontal and a vertical pipe gives 1.
    ''' </summary>
    Private Shared Function CountConnectedHorizontalPipes(familyInstance As FamilyInstance) As Integer
        Dim Connectors = familyInstance.MEPModel.ConnectorManager.Connectors
        Dim horizontalPipeCount As Integer = 0
        For Each connector As Connector In Connectors
            For Each connectedConnector As Connector In connector.AllRefs
                Dim connectedElement As Element = connectedConnector.Owner
                If TypeOf connectedElement Is Pipe Then
                    Dim connectedPipe As Pipe = DirectCast(connectedElement, Pipe)
                    If IsHorizontalPipe(connectedPipe) Then
                        horizontalPipeCount += 1
                    End If
                End If
            Next
        Next

        Return horizontalPipeCount
    End Function

    Public Shared Function IsHorizontalPipe(pipe As Pipe) As Boolean

        Dim direction As XYZ = DirectCast(pipe.Location, LocationCurve).Curve.ComputeDerivatives(0, True).BasisX.Normalize()

        ' BasisX is normalized here, as in GetPipeDirection, so the 0.01 limit applies to
        ' the unit direction.
        Return Math.Abs(direction.Z) < 0.01
    End Function

    ''' <summary>
    ''' Only Pipe instances return True. Fittings, which are family instances, return False.
    ''' </summary>
    Public Shared Function IsPipeOrFitting(element As Element) As Boolean
        If TypeOf element Is Pipe Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Shared Function IsFitting(element As Element) As Boolean

        ' Compares the element's category id with the pipe fitting built-in category.
        Return element.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_PipeFitting)
    End Function

    Private Sub ComboBoxEdit1_TextChanged(sender As Object, e As EventArgs) Handles ComboBoxEdit1.TextChanged
        AnalogButton.AnalogButton.SetOk()
    End Sub
End Class
