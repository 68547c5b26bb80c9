' Places pipe support family instances on horizontal pipes in a Revit document. CreatePipe expands
' the picked pipes to every pipe in their piping networks and skips pipes wider than the diameter
' limit. In one transaction it then puts either one end support near a free pipe end or center
' supports along each remaining pipe. End detection walks connectors through pipes, fittings and
' piping systems, looking for a horizontal neighbour. End supports get a height from a floor found
' in useDoc around the point, or from the nearest level. The form's text boxes supply the end
' distance and diameter limit in millimetres, which are converted to feet with 304.8.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports BaseControlLib
Imports FuncIxreVik
Imports RevitGeometryLib

Partial Public Class BranchPipeSupportForm
    ''' <summary>
    ''' Center support symbol, set from CreatePipe's argument; inside CreatePipe's loop a local of
    ''' the same name holds the Pipe being processed.
    ''' </summary>
    Public centerPipe As FamilySymbol
    ''' <summary>
    ''' End support symbol, passed to PlaceInstancesAtEnd for pipes that have a free end.
    ''' </summary>
    Public endPipe As FamilySymbol
    ''' <summary>
    ''' Distance in millimetres from the free pipe end to the end support; PlaceInstancesAtEnd
    ''' converts it to feet, so 400 becomes about 1.312 ft.
    ''' </summary>
    Public enddis As Double = 400
    ''' <summary>
    ''' Diameter limit in millimetres: pipes whose 直径 parameter, converted from feet, exceeds it get
    ''' no support.
    ''' </summary>
    Public length As Double = 65
    ''' <summary>
    ''' Supplies HorizontalDistance and VerticalDistance in mm for the floor search box and the
    ''' level fallback, plus the link model name.
    ''' </summary>
    Public supportconfig As SupportConfig = Nothing
    ''' <summary>
    ''' Document searched for floors in ChangeEndInstance; it may be a linked document, while
    ''' placement always uses doc.
    ''' </summary>
    Public useDoc As Document = Nothing
    Private Sub BranchPipeSupportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Returns True on success and also on the empty-input path, which resets the defaults without
    ''' placing anything; an exception caught in either catch gives False.
    ''' </summary>
    Friend Function CreatePipe(list As List(Of Reference), ByVal centersymbol As FamilySymbol, ByVal endsymbol As FamilySymbol, ByVal support As SupportConfig) As Boolean
        centerPipe = centersymbol
        endPipe = endsymbol
        supportconfig = support


        ' Only empty text is caught here; disBox_Validating already rejects non-numeric or
        ' negative text when focus leaves a box.
        If disBox.Text = "" OrElse DiameterBox.Text = "" Then
            disBox.Text = 400
            DiameterBox.Text = 65
            MsgBox("输入值有误！")
            Return True
        End If
        ' Link instances are listed so the configured link model can be matched by element name.
        Dim collector As New FilteredElementCollector(doc)
        collector.OfClass(GetType(RevitLinkInstance))

        ' The named link document is used only for the floor search in ChangeEndInstance. If no
        ' link name matches, useDoc keeps its earlier value, or falls back to the current document.
        If support.LinkModel Is Nothing OrElse support.LinkModel = "当前工程" Then
            useDoc = doc
        Else
            For Each item In collector
                If item.Name = support.LinkModel Then
                    useDoc = TryCast(item, RevitLinkInstance).GetLinkDocument
                End If
            Next
        End If
        If useDoc Is Nothing Then useDoc = doc
        ' Text is converted to Double implicitly; these mm values drive every later placement.
        enddis = disBox.Text
        length = DiameterBox.Text

        Try
            Progress.SingleProgress.Start()
            ' OfType below drops any picked element that is not a Pipe.
            Dim elements = list.Select(Function(e) doc.GetElement(e))
            Dim pipes As IList(Of Element) = elements.ToList
            Dim allpipe As List(Of Pipe) = pipes.OfType(Of Pipe)().ToList

            ' Whole piping networks are gathered, so unpicked pipes in the same system also get
            ' supports; the HashSet keeps a pipe shared by two picked networks from being handled
            ' twice.
            Dim connectedPipes As New HashSet(Of ElementId)()
            For Each pipe1 In allpipe
                GetConnectedPipesRecursive(pipe1, connectedPipes)
            Next

            Dim pipeIdValue As Integer = 0
            Dim pipeNumber As Integer = 1
            ' All placements share one transaction: an exception leaves it uncommitted, and
            ' disposing it rolls back every instance created so far.
            Using trans As New Transaction(doc, "Place Instances")
                Try
                    trans.Start
                    For Each element As ElementId In connectedPipes
                        pipeIdValue = element.IntegerValue()
                        Dim centerPipe As Pipe = TryCast(doc.GetElement(element), Pipe)
                        ' Percent is pipeNumber / Count * 100; with 4 pipes the bar reads 25, 50,
                        ' 75, 100.
                        Progress.SingleProgress.SetProgress("正在生成" + element.ToString() + vbCrLf & pipeNumber.ToString() + "/" & connectedPipes.Count.ToString(), pipeNumber / connectedPipes.Count * 100)
                        pipeNumber += 1

                        ' 直径 is in feet, and multiplying by 304.8 gives mm; a 0.25 ft pipe is 76.2
                        ' mm and is skipped under the default limit of 65. A missing parameter
                        ' yields Nothing, so that pipe is not skipped.
                        If centerPipe.LookupParameter("直径")?.AsDouble() * 304.8 > length Then
                            Continue For
                        End If


                        If centerPipe IsNot Nothing Then
                            Dim pt As XYZ = Nothing
                            ' IsEndPipe fills pt with the first connector that leads to no
                            ' horizontal pipe; that point decides which end gets the support.
                            If IsEndPipe(doc, centerPipe, pt) Then
                                PlaceInstancesAtEnd(doc, centerPipe, pt, endPipe)
                            Else
                                PlaceInstances(doc, centerPipe, centersymbol)
                            End If
                        End If
                    Next
                    trans.Commit
                Catch ex As Exception
                    MsgBox("取消生成", MsgBoxStyle.Information, "提示")
                    Progress.SingleProgress.Close()
                    ' Exit Function returns the default False; the Using block then disposes the
                    ' uncommitted transaction.
                    Exit Function
                End Try
            End Using
            Progress.SingleProgress.Close()
        Catch ex As Exception
            Progress.SingleProgress.Close()
            MsgBox(ex.Message, MsgBoxStyle.Information, "提示")
            Return False
        End Try
        MsgBox("生成成功", MsgBoxStyle.Information, "提示")
        Return True
    End Function
    ''' <summary>
    ''' A pipe counts as an end pipe when any of its connectors fails to reach a horizontal pipe
    ''' through IsConnectedToHorizontalPipe. pt receives that connector's origin and stays unchanged
    ''' when the result is False.
    ''' </summary>
    Public Shared Function IsEndPipe(doc As Document, pipe As Pipe, Optional ByRef pt As XYZ = Nothing) As Boolean
        Dim visited As New HashSet(Of ElementId)()

        Dim connectors As ConnectorSet = CType(pipe, MEPCurve).ConnectorManager.Connectors
        For Each connector As Connector In connectors

            ' 检查连接器远端是否没有别Eping管道连接
            If Not (IsConnectedToHorizontalPipe(doc, connector, visited)) Then
                pt = connector.Origin
                Return True
            End If

        Next

        Return False
    End Function
    ''' <summary>
    ''' Searches recursively from one connector, following each connected element other than the
    ''' connector's owner. A horizontal pipe ends the search with True. Non-horizontal pipes and
    ''' pipe fittings pass the search on through their other connectors. A piping system switches to
    ''' box searches for nearby horizontal pipes, and other owners are ignored.
    ''' </summary>
    Public Shared Function IsConnectedToHorizontalPipe(doc As Document, connector As Connector, visited As HashSet(Of ElementId)) As Boolean

        For Each refCon As Connector In connector.AllRefs
            ' Connections back to the connector's own element are skipped.
            If refCon.Owner.Id <> connector.Owner.Id Then
                Dim owner As Element = refCon.Owner

                If TypeOf (owner) Is Pipe Then
                    Dim pipe As Pipe = CType(owner, Pipe)

                    ' 检查管道是否为水平管道
                    If BranchPipeCuttingMaterialForm.IsHorizontalPipe(pipe) Then
                        Return True
                    End If

                    ' 递归检查其他连接管道
                    Dim pipeConnectors As Autodesk.Revit.DB.ConnectorSet = pipe.ConnectorManager.Connectors

                    For Each pipeConnector As Connector In pipeConnectors
                        ' The connector joined to refCon is skipped, so the walk continues away
                        ' from where it came in.
                        If pipeConnector.Id <> refCon.Id AndAlso IsConnectedToHorizontalPipe(doc, pipeConnector, visited) Then
                            Return True
                        End If
                    Next
                ElseIf TypeOf (owner) Is FamilyInstance AndAlso IsFitting(owner) Then
                    Dim fitting As FamilyInstance = CType(owner, FamilyInstance)

                    ' 递归检查其他连接管道
                    Dim pipeConnectors = fitting.MEPModel.ConnectorManager.Connectors

                    For Each pipeConnector As Connector In pipeConnectors
                        If pipeConnector.Id <> refCon.Id AndAlso IsConnectedToHorizontalPipe(doc, pipeConnector, visited) Then
                            Return True
                        End If
                    Next
                ElseIf TypeOf (owner) Is PipingSystem Then
                    ' For a system owner, the elements on the system's other connectors are
                    ' examined by location rather than by physical connection.
                    For Each sysConnector As Connector In refCon.AllRefs
                        Dim refOwner As Element = sysConnector.Owner
                        If TypeOf (refOwner) Is Pipe Then
                            Dim origin = sysConnector.Origin
                            ' Builds a 200 mm cube around the connector; a horizontal pipe other
                            ' than refOwner inside it counts as a connection.
                            Dim box = CreateBoundingBoxFromPoint(origin)
                            Dim eles As List(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_PipeCurves, box)
                            For Each e In eles
                                If BranchPipeCuttingMaterialForm.IsHorizontalPipe(e) AndAlso e.Id.IntegerValue <> refOwner.Id.IntegerValue Then
                                    Return True
                                End If
                            Next
                        Else
                            ' For a non-pipe owner its bounding box is searched; an owner without
                            ' a box is treated as connected, so this side gives no end support.
                            Dim outline As BoundingBoxXYZ = refOwner.BoundingBox(Nothing)
                            If outline Is Nothing Then
                                Return True
                            End If
                            Dim collector As List(Of Element) = RevitLibIxreVik.RevitIntersectClass.GetElementByBoxAndCategory(doc, BuiltInCategory.OST_PipeCurves, outline)
                            ' refOwner is cast to FamilyInstance, and pipes and fittings attached
                            ' to its connectors are recorded so that only other horizontal pipes
                            ' in the box count.
                            Dim elementIds = CType(refOwner, FamilyInstance).MEPModel.ConnectorManager.Connectors
                            Dim topIds As New List(Of ElementId)
                            For Each topc As Connector In elementIds
                                For Each c As Connector In topc.AllRefs
                                    If Not BranchPipeCuttingMaterialForm.IsPipeOrFitting(c.Owner) Then Continue For
                                    topIds.Add(c.Owner.Id)
                                Next
                            Next
                            For Each r In collector
                                If topIds.Contains(r.Id) Then Continue For
                                If BranchPipeCuttingMaterialForm.IsHorizontalPipe(r) Then
                                    Return True
                                End If

                            Next
                        End If
                    Next
                End If
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' 获取给定点周围的Bounding Box
    ''' </summary>
    ''' <param name="point">给定的点</param>
    ''' <returns>Bounding Box</returns>
    Public Shared Function CreateBoundingBoxFromPoint(point As XYZ) As BoundingBoxXYZ
        ' 100 mm in feet, about 0.328 ft; the box spans 200 mm on each axis, centred on the point.
        Dim offset As Double = 100 / 304.8

        Dim minCorner As XYZ = New XYZ(point.X - offset, point.Y - offset, point.Z - offset)
        Dim maxCorner As XYZ = New XYZ(point.X + offset, point.Y + offset, point.Z + offset)

        Dim boundingBox As New BoundingBoxXYZ()
        boundingBox.Min = minCorner
        boundingBox.Max = maxCorner
        Return boundingBox
    End Function

    Private Shared Function IsFitting(ByVal element As Element) As Boolean
        ' Compares the category's integer id with the built-in enum value.
        Return element.Category.Id.IntegerValue = BuiltInCategory.OST_PipeFitting
    End Function
    ''' <summary>
    ''' Walks fittings recursively and adds every horizontal pipe reached, except originalPipeId, to
    ''' connectedPipes. processedElements holds fittings and added pipes, so each fitting is
    ''' expanded once even where fittings form a loop.
    ''' </summary>
    Private Sub GetConnectedPipesFromFitting(ByVal doc As Document, ByVal fitting As FamilyInstance, ByRef connectedPipes As HashSet(Of ElementId), ByRef processedElements As HashSet(Of ElementId), ByVal originalPipeId As ElementId)
        If processedElements.Contains(fitting.Id) Then
            Return
        End If
        processedElements.Add(fitting.Id)

        For Each connector As Connector In fitting.MEPModel.ConnectorManager.Connectors
            For Each refCon As Connector In connector.AllRefs
                Dim owner As Element = refCon.Owner
                If owner IsNot Nothing AndAlso owner.Id <> fitting.Id AndAlso owner.Id <> originalPipeId Then
                    If TypeOf owner Is Pipe Then
                        Dim pipe As Pipe = CType(owner, Pipe)
                        ' Non-horizontal pipes are neither added nor marked, and the walk
                        ' continues only through fittings, never through pipes.
                        If Not processedElements.Contains(owner.Id) AndAlso IsHorizontal(pipe) Then
                            connectedPipes.Add(owner.Id)
                            processedElements.Add(owner.Id)
                        End If
                    ElseIf TypeOf owner Is FamilyInstance Then
                        Dim subFitting As FamilyInstance = CType(owner, FamilyInstance)
                        If subFitting.Category.Id.IntegerValue = BuiltInCategory.OST_PipeFitting Then
                            GetConnectedPipesFromFitting(doc, subFitting, connectedPipes, processedElements, originalPipeId)
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Places one end support at enddis from whichever pipe end lies nearer to pt, then sets its
    ''' height through ChangeEndInstance.
    ''' </summary>
    Public Sub PlaceInstancesAtEnd(ByVal doc As Document, ByVal pipe As Pipe, ByVal pt As XYZ, ByVal endPipe As FamilySymbol)
        ' 获取管道的方向向量
        If Not IsHorizontal(pipe) Then
            Return
        End If
        Dim pipeCurve As LocationCurve = CType(pipe.Location, LocationCurve)
        Dim startPoint As XYZ = pipeCurve.Curve.GetEndPoint(0)
        Dim endpoint As XYZ = pipeCurve.Curve.GetEndPoint(1)
        Dim direction As XYZ = (endpoint - startPoint).Normalize()

        Dim currentDistance As Double = enddis / 304.8

        ' With enddis 400 mm a pipe must be at least about 1.312 ft long; shorter pipes get no end
        ' support.
        If currentDistance > pipeCurve.Curve.ApproximateLength Then
            ' 实例之间的距离过小，不插入实例
            Return
        End If

        Dim p1 = startPoint + direction * currentDistance
        Dim p2 = endpoint - direction * currentDistance
        ' Example: a 3000 mm pipe with enddis 400 gives p1 at 400 mm and p2 at 2600 mm from the
        ' start; if pt is the start point, p1 is nearer and is used.
        If pt.DistanceTo(p1) < pt.DistanceTo(p2) Then
            p2 = p1
        End If
        ' CreateInstance turns the instance to follow the pipe direction.
        Dim ins As FamilyInstance = CreateInstance(doc, p2, direction, endPipe)

        ChangeEndInstance(ins, doc, p2)
    End Sub
    ''' <summary>
    ''' Puts supports every 3400 mm on long horizontal pipes, or one at the midpoint otherwise; only
    ''' the midpoint support is passed to ChangeCenterInstance.
    ''' </summary>
    Public Sub PlaceInstances(ByVal doc As Document, ByVal pipe As Pipe, ByVal centerPipe As FamilySymbol)
        ' 获取管道的方向向量
        If Not IsHorizontal(pipe) Then
            Return
        End If

        Dim insCenterInstance As FamilyInstance = Nothing

        ' 长度 is read in feet, the same unit as maxInterval.
        Dim pipeLength As Double = pipe.LookupParameter("长度").AsDouble()
        ' 11.1548556... ft is 3400 mm (3400 / 304.8).
        Dim maxInterval As Double = 11.154855643044618 ' 最大距离，单位为英尺
        Dim pipeCurve As LocationCurve = CType(pipe.Location, LocationCurve)
        Dim startPoint As XYZ = pipeCurve.Curve.GetEndPoint(0)
        Dim endpoint As XYZ = pipeCurve.Curve.GetEndPoint(1)
        Dim direction As XYZ = (endpoint - startPoint).Normalize()

        If pipeLength > maxInterval Then
            ' 计算需要插入的实例数量
            Dim distFromStart As Integer = Math.Floor(pipeLength / maxInterval)
            ' 在管道上插入实例
            PlaceInstancesAlongPipe(doc, pipe, distFromStart, maxInterval, centerPipe)
        Else
            Dim centerPoint As XYZ = (startPoint + endpoint) / 2
            insCenterInstance = CreateInstance(doc, centerPoint, direction, centerPipe)

        End If
        ' Supports placed along the pipe leave insCenterInstance as Nothing, so they are not
        ' adjusted.
        If insCenterInstance Is Nothing Then
            Return
        End If
        ChangeCenterInstance(insCenterInstance, doc, CType(insCenterInstance.Location, LocationPoint).Point)
    End Sub
    ''' <summary>
    ''' Converts each distance i × interval into a curve parameter in proportion to the length, so
    ''' it works whatever the curve's parameter range is.
    ''' </summary>
    Private Sub PlaceInstancesAlongPipe(ByVal doc As Document, ByVal pipe As Pipe, ByVal numInstances As Integer, ByVal interval As Double, ByVal instanceType As FamilySymbol)

        Dim pipeCurve As Curve = CType(pipe.Location, LocationCurve).Curve
        Dim startParam As Double = pipeCurve.GetEndParameter(0)
        Dim endParam As Double = pipeCurve.GetEndParameter(1)
        Dim startPoint As XYZ = pipeCurve.GetEndPoint(0)
        Dim endpoint As XYZ = pipeCurve.GetEndPoint(1)
        Dim direction As XYZ = (endpoint - startPoint).Normalize()

        For i As Integer = 1 To numInstances
            Dim distFromStart As Double = i * interval
            Dim parameter As Double = startParam + distFromStart / pipeCurve.Length * (endParam - startParam)
            ' False means the parameter is raw rather than normalised, matching how it was scaled
            ' above.
            Dim instancePoint As XYZ = pipeCurve.Evaluate(parameter, False)
            CreateInstance(doc, instancePoint, direction, centerPipe)
        Next
    End Sub

    ''' <summary>
    ''' True when the two vectors are opposite within 0.001 per component, e.g. (0,0,1) and
    ''' (0,0,-1); for unit vectors this means pointing exactly the other way.
    ''' </summary>
    Private Function isOddxyz(ByVal faceNormal As XYZ, ByVal projectDirection As XYZ) As Boolean
        If Math.Abs(faceNormal.X + projectDirection.X) < 0.001 AndAlso
           Math.Abs(faceNormal.Y + projectDirection.Y) < 0.001 AndAlso
           Math.Abs(faceNormal.Z + projectDirection.Z) < 0.001 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Sets the end support's 高 parameter to the vertical distance from the point to a floor in
    ''' useDoc, or to the nearest level above when no floor is found.
    ''' </summary>
    Private Sub ChangeEndInstance(ins As FamilyInstance, doc As Document, instance1PosEnd As XYZ)
        Dim outline As New BoundingBoxXYZ()
        ' The search box spans ±HorizontalDistance in X and Y and ±VerticalDistance in Z, all
        ' converted from mm.
        Dim maxPoint As XYZ = New XYZ(instance1PosEnd.X + PublicBLL.ConvertMmToFeet(supportconfig.HorizontalDistance), instance1PosEnd.Y + PublicBLL.ConvertMmToFeet(supportconfig.HorizontalDistance), instance1PosEnd.Z + PublicBLL.ConvertMmToFeet(supportconfig.VerticalDistance))
        Dim minPoint As XYZ = New XYZ(instance1PosEnd.X - PublicBLL.ConvertMmToFeet(supportconfig.HorizontalDistance), instance1PosEnd.Y - PublicBLL.ConvertMmToFeet(supportconfig.HorizontalDistance), instance1PosEnd.Z - PublicBLL.ConvertMmToFeet(supportconfig.VerticalDistance))
        outline.Max = maxPoint
        outline.Min = minPoint
        Dim filters As New List(Of ElementFilter)
        filters.Add(New LogicalOrFilter(New ElementFilter() {New ElementCategoryFilter(BuiltInCategory.OST_Floors)}))
        Dim outfilters As LogicalOrFilter = New LogicalOrFilter(filters)
        ' All floors in useDoc are collected first, and GetElementByBox then narrows them to those
        ' meeting the box.
        Dim eles As IList(Of Element) = New FilteredElementCollector(useDoc).WherePasses(outfilters).ToElements
        Dim eleIds = eles.Select(Function(e) e.Id).ToList
        Dim collector As IList(Of Element) = MEPCurveSupportBLL.GetElementByBox(useDoc, outline, eleIds)
        Dim d As Double = 0.0
        If collector.Count > 0 Then
            ' Only the first floor found is used. Its bounding-box bottom minus the point's Z is
            ' positive when the floor is above; a floor bottom at 12 ft and a point at 10 ft give
            ' 2 ft.
            d = collector(0).BoundingBox(useDoc.ActiveView)?.Min.Z - instance1PosEnd.Z
        Else
            ' Searches upward, because BasisZ has Z = 1.
            d = GetNearestLevelDis(instance1PosEnd, XYZ.BasisZ)
        End If
        changepara("高", ins, d)

    End Sub
    ''' <summary>
    ''' A zero height leaves the family's value as it is; a missing parameter is skipped by the
    ''' null-conditional call.
    ''' </summary>
    Private Sub changepara(ByVal v As String, ins As FamilyInstance, h As Double)
        If h = 0 Then Return
        ins.LookupParameter(v)?.Set(h)

    End Sub
    ''' <summary>
    ''' Adds every Pipe in the pipe's piping network to the set, without recursion. A pipe without
    ''' an MEPSystem makes the loop throw, and CreatePipe's outer Try reports it.
    ''' </summary>
    Private Sub GetConnectedPipesRecursive(ByVal element As Pipe, ByRef connectedPipes As HashSet(Of ElementId))
        ' 获取所有连接的管道
        For Each connectedPipe In CType(element.MEPSystem, PipingSystem).PipingNetwork

            If TypeOf connectedPipe Is Pipe Then
                If Not connectedPipes.Contains(connectedPipe.id) Then
                    connectedPipes.Add(connectedPipe.id)
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' The symbol must be active before placing. AngleTo gives an unsigned 0..π angle from the Y
    ''' axis, and π is added. A pipe along +X therefore turns by 3π/2. Any exception is passed
    ''' on to the caller.
    ''' </summary>
    Private Function CreateInstance(ByVal doc As Document, ByVal point As XYZ, ByVal direction As XYZ, ByVal instanceType As FamilySymbol) As FamilyInstance
        Dim collector As New FilteredElementCollector(doc)
        Dim symbol As FamilySymbol = instanceType
        Try
            If symbol IsNot Nothing Then
                If Not symbol.IsActive Then
                    symbol.Activate()
                End If

                ' Compute an angle between the face normal vector and the Y-axis.
                Dim newFamilyInstance As FamilyInstance = doc.Create.NewFamilyInstance(point, symbol, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                ' Example: a pipe along +Y gives angle 0 and a π turn; along −Y it gives π and a
                ' 2π turn, so no net rotation; −X gives π/2 like +X, so both get 3π/2.
                Dim face As XYZ = XYZ.BasisY
                Dim angle As Double = direction.AngleTo(face)

                ' Compute the instance orientation axis.
                Dim axis As Line = Line.CreateUnbound(point, XYZ.BasisZ)

                ' Rotate the instance to align with the face.
                ElementTransformUtils.RotateElement(doc, newFamilyInstance.Id, axis, angle + Math.PI)

                Return newFamilyInstance
            End If
        Catch ex As Exception
            Throw
        End Try
        Return Nothing
    End Function

    Public Shared Function PipeTypeCross(elem As Pipe) As Boolean
        '管线方向
        Dim vector = CType(CType(elem.Location, LocationCurve).Curve, Line).Direction
        ' Direction is a unit vector, so Z near 0 means the line is level; the cast to Line needs
        ' a straight pipe.
        If Math.Abs(vector.Z - 0) < 0.0001 Then
            Return True
        End If
        Return False
    End Function
    Private Function IsHorizontal(ByVal pipe As Pipe) As Boolean
        ' 避免位置不同而判定为false
        Dim pipeCurve As LocationCurve = CType(pipe.Location, LocationCurve)
        Dim startPoint As XYZ = pipeCurve.Curve.GetEndPoint(0)
        Dim endpoint As XYZ = pipeCurve.Curve.GetEndPoint(1)
        ' Compares endpoint heights with an absolute 0.01 ft (about 3 mm) tolerance, so a long
        ' pipe with a slight slope can still count as horizontal.
        Return Math.Abs(startPoint.Z - endpoint.Z) < 0.01

    End Function
    Private Function IsNumeric(ByVal input As String) As Boolean
        Dim dbNum As Double
        ' Double.TryParse uses the current culture's number format.
        Return Double.TryParse(input, dbNum)

    End Function

    ''' <summary>
    ''' Returns the distance from the point to the nearest level in doc, on the side given by the
    ''' ray's Z sign: up for Z ≥ 0, down otherwise. With no level on that side it falls back to
    ''' VerticalDistance. Example: a point at 10 ft with levels at 0, 12 and 20 ft gives 2 ft upward
    ''' and 10 ft downward.
    ''' </summary>
    Public Function GetNearestLevelDis(ByVal rayOriginPt As XYZ, ByVal rayDirector As XYZ) As Double
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(Level))
        If rayDirector.Z >= 0 Then
            Dim levels = collector.Where(Function(e As Level) e.Elevation - rayOriginPt.Z >= 0)
            If levels IsNot Nothing AndAlso levels.Count > 0 Then
                Dim nearestDistance As Double = levels.Select(Function(l As Level) l).Min(Function(l) l.Elevation - rayOriginPt.Z)
                Return nearestDistance
            Else
                Return PublicBLL.ConvertMmToFeet(supportconfig.VerticalDistance)
            End If
        Else
            Dim levels = collector.Where(Function(e As Level) e.Elevation - rayOriginPt.Z < 0)
            If levels IsNot Nothing AndAlso levels.Count > 0 Then
                Dim nearestDistance As Double = levels.Select(Function(l As Level) l).Min(Function(l) rayOriginPt.Z - l.Elevation)
                Return nearestDistance
            Else
                Return PublicBLL.ConvertMmToFeet(supportconfig.VerticalDistance)
            End If
        End If
    End Function
    Private Sub disBox_TextChanged(sender As Object, e As EventArgs)
        ' Relies on implicit String-to-Double conversion; CreatePipe reads both boxes again before
        ' placing.
        enddis = disBox.Text
    End Sub
    Private Sub diameterBox_TextChanged(sender As Object, e As EventArgs)
        length = DiameterBox.Text
    End Sub

    ''' <summary>
    ''' Shared by both boxes; e.Cancel keeps focus in the box until its text is a non-negative
    ''' number, so 0 is accepted.
    ''' </summary>
    Private Sub disBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles DiameterBox.Validating, disBox.Validating
        Dim nTextBox As TextBox = CType(sender, TextBox)
        Dim value As String = CType(sender, TextBox).Text
        If Not IsNumeric(value) Then
            MsgBox("请输入数字")
            e.Cancel = True
        Else
            If CDbl(value) < 0 Then
                MsgBox("请输入正数")
                e.Cancel = True
            End If
        End If
    End Sub
End Class
