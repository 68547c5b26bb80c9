' Adds door and window dimensions to the active plan view: the form checks that the view is a
' ViewPlan, copies the document and two checkbox flags into a DoorWinTagEventHandler, and raises
' an ExternalEvent so the edit runs later inside Revit's API context. Execute opens one
' transaction, collects grids, walls, windows, doors and openings, and for each wall calls TagWin
' or TagDoorList. Those methods call GetReferArry once per opening hosted by that wall, merge the
' returned edge references with any grids it found, and create one dimension per wall. Each new
' dimension records the wall id and the kind ("门" or "窗"), so a later run skips walls that are
' already dimensioned.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Imports RevitDevHelper
Imports RevitGeometryLib
Imports System.Math

''' <summary>
''' Form side of the feature; the handler fields must be filled before the event is raised, because
''' Execute reads only those fields.
''' </summary>
Public Class DoorWinTag  '标注门窗 20211209
    ''' <summary>
    ''' Must be assigned by the code that opens the form before the button is clicked; it is passed
    ''' on to the handler unchanged.
    ''' </summary>
    Public doc As Document
    Public m_Handler As DoorWinTagEventHandler
    Public m_ExEvent As ExternalEvent
#Region "间距"
    ''' <summary>
    ''' Creates the handler and its ExternalEvent once, so every button click reuses the same pair.
    ''' </summary>
    Private Sub DoorWinTag_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_Handler = New DoorWinTagEventHandler
        m_ExEvent = ExternalEvent.Create(m_Handler)
    End Sub
    ''' <summary>
    ''' Raise only queues the request; Execute runs later, when Revit allows API calls, and reads
    ''' the values copied here at that time.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        If TypeOf doc.ActiveView Is ViewPlan Then
        Else
            MsgBox("当前视图无法生成标注，请先切换到平面视图", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        Dim v_doorTag As Boolean = False, v_windowTag As Boolean = False
        If CheckEdit1.Checked Then v_doorTag = True
        If CheckEdit2.Checked Then v_windowTag = True
        ' All three handler fields are set before Raise, because Execute has no other way to get
        ' the document or the door and window choices.
        m_Handler.doc = doc

        m_Handler.tagDoor = v_doorTag
        m_Handler.tagWindow = v_windowTag
        m_ExEvent.Raise()
    End Sub

#End Region

    ''' <summary>
    ''' Walks the list backwards so removing an item does not shift items not yet visited. It keeps
    ''' only edges whose direction is within 0.001 rad of +Z, so an edge pointing down (angle π) is
    ''' removed too. The cast requires every edge to be a straight line.
    ''' </summary>
    Private Shared Sub RemoveHenEdge(ByRef pFaceList As List(Of Edge))
        For i As Integer = pFaceList.Count - 1 To 0 Step -1
            Dim edgeLine As Line = CType(pFaceList(i).AsCurve, Line)
            If Not (edgeLine.Direction.AngleTo(XYZ.BasisZ) < 0.001) Then pFaceList.Remove(pFaceList(i))
        Next
    End Sub

    ''' <summary>
    ''' Returns the grid to dimension to for an opening. It keeps non-cyclic grids nearly
    ''' perpendicular to dir: |dot| &lt; 0.017 means within about 1° of 90°. For example, with dir
    ''' (1,0,0), a grid along (0,1,0) gives 0 and is kept, while a grid along X gives 1 and is
    ''' skipped. A kept grid that overlaps the pt1–pt2 segment wins. If none overlaps, the nearest
    ''' kept grid is chosen. The result is Nothing when no grid is perpendicular.
    ''' </summary>
    Private Shared Function FindGridByLine(needGrid As List(Of Grid), pt1 As XYZ, pt2 As XYZ, dir As XYZ)
        Dim sdfs As Grid = Nothing
        Dim newList As New List(Of Grid)

        Dim l = Line.CreateBound(pt1, pt2)
        For Each gir In needGrid

            If gir.Curve.IsCyclic Then Continue For
            If Abs(dir.DotProduct(CType(gir.Curve, Line).Direction)) < 0.017 Then
                newList.Add(gir)
                ' When several grids overlap the segment, each later match replaces the earlier
                ' one, so the last match is returned.
                If gir.Curve.Intersect(l) = SetComparisonResult.Overlap Then
                    sdfs = gir
                Else
                End If
            Else
            End If
        Next
        If sdfs Is Nothing Then
            ' Falls back to distance from the segment's normalized midpoint.
            Return GetNearDoorGrid(newList, l.Evaluate(0.5, True))
        End If
        Return sdfs
    End Function
    ''' <summary>
    ''' Linear scan for the smallest curve distance. The strict &lt; keeps the first grid on ties,
    ''' and an empty list returns Nothing.
    ''' </summary>
    Private Shared Function GetNearDoorGrid(yGrid As List(Of Grid), doorlo As XYZ)
        Dim maxNum As Double = Double.MaxValue
        Dim returngrid As Grid = Nothing
        For Each gir In yGrid
            If gir.Curve.Distance(doorlo) < maxNum Then
                maxNum = gir.Curve.Distance(doorlo)
                returngrid = gir
            End If
        Next
        Return returngrid
    End Function
    ''' <summary>
    ''' Returns the point with the larger Z; when both Z values are equal it returns xYZ1.
    ''' </summary>
    Private Shared Function getHighXyz(xYZ1 As XYZ, xYZ2 As XYZ)
        Dim xyzHigh As XYZ = Nothing
        If xYZ1.Z < xYZ2.Z Then
            xyzHigh = xYZ2
        Else
            xyzHigh = xYZ1
        End If
        Return xyzHigh
    End Function

    ''' <summary>
    ''' Runs in Revit's API context. Every change it makes, including temporary dimensions, happens
    ''' inside one transaction, so an exception discards everything.
    ''' </summary>
    Public Class DoorWinTagEventHandler
        Implements IExternalEventHandler
        Public doc As Document
        Public tagWindow As Boolean
        Public tagDoor As Boolean
#Region "窗信息标注"
        Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute
            Dim bDoorWin = New Transaction(doc, "windoor")
            ' The scale is read by parameter name, and "比例值 1:" is used when the first value is
            ' -1. It turns paper offsets into model feet: 12 * 100 / 304.8 ≈ 3.94 ft at a scale of
            ' 100.
            Dim v_viewScale As Integer = doc.ActiveView.GetParameters("视图比例")(0).AsInteger
            If v_viewScale = -1 Then v_viewScale = doc.ActiveView.GetParameters("比例值 1:")(0).AsInteger
            ' Deferred query of the grid ids visible in the active view; it is evaluated when
            ' GetXYGrid uses it.
            Dim motalList = (From x In New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid)) Select x.Id)
            Dim allDimType As DimensionType = Nothing '所有的标注类型
            Dim doorType As ElementType = Nothing '门类型
            Dim lstDimType = (New FilteredElementCollector(doc).OfClass(GetType(DimensionType))).ToElements.ToList
            Dim lstTypySjll = (New FilteredElementCollector(doc).OfClass(GetType(ElementType))).ToElements.ToList
            ' Takes the first ElementType with this exact name. The dimension-type loop below has
            ' no Exit For, so the last match is kept there.
            For Each typess In lstTypySjll
                If typess.Name = "对角线 1.4mm" Then
                    doorType = typess
                    Exit For
                End If
            Next
            For Each dimn In lstDimType
                If dimn.Name = "对角线_1.4mm_RomanD" Then
                    allDimType = dimn
                End If
            Next
            Dim lstDim = From x In New FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Dimensions) Select x.Id
            Dim lstDimNamed As New Dictionary(Of String, List(Of String)) '遍历所有标注   
            For Each dimid In lstDim
                Dim dimss As Dimension = doc.GetElement(dimid)
                Dim ent = RevitDBOClass.GetPropertyEntity(dimss)
                If ent IsNot Nothing Then
                    Dim property1 = RevitDBOClass.GetPropertyValue(dimss, "描述", doc)
                    Dim property2 = RevitDBOClass.GetPropertyValue(dimss, "备注", doc)
                    If Not lstDimNamed.ContainsKey(property1) Then lstDimNamed.Add(property1, New List(Of String))
                    lstDimNamed(property1).Add(property2)
                End If
            Next
            ' Runs before the transaction starts, using the same type names that the lookups above
            ' search for.
            DrawNameLogoClass.CreateDimen(allDimType, lstDimType, doorType, "对角线_1.4mm_RomanD", "对角线 1.4mm", 1.4, doc)
            Try
                bDoorWin.Start()

                Dim xGrid, yGrid, xyGrid As New List(Of Grid)
                ' Fills three grid lists, but only xyGrid is passed on to the tagging methods.
                DrawNameLogoClass.GetXYGrid(motalList, xGrid, yGrid, xyGrid, doc)

                Dim wallList As New List(Of Element)
                wallList.AddRange(GetRevitElementClass.GetElementByClassName(doc, "砼内墙", doc.ActiveView).ToList)
                wallList.AddRange(GetRevitElementClass.GetElementByClassName(doc, "砼外墙", doc.ActiveView).ToList)
                wallList.AddRange(GetRevitElementClass.GetElementByClassName(doc, "砌体外墙", doc.ActiveView).ToList)
                wallList.AddRange(GetRevitElementClass.GetElementByClassName(doc, "砌体内墙", doc.ActiveView).ToList)
                Dim winlist = GetRevitElementClass.GetElementByClassName(doc, "窗", doc.ActiveView).ToList
                Dim doorlist = GetRevitElementClass.GetElementByClassName(doc, "门", doc.ActiveView).ToList
                Dim holelist = GetRevitElementClass.GetElementByClassName(doc, "洞", doc.ActiveView).ToList
                ' Nothing has been changed yet, so rolling back only closes the started
                ' transaction before leaving.
                If winlist.Count = 0 AndAlso doorlist.Count = 0 AndAlso holelist.Count = 0 Then
                    MsgBox("当前视图无门窗", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
                    bDoorWin.RollBack()
                    Exit Sub
                End If
                ' The ids returned here are skipped by TagWin and TagDoorList, so those windows
                ' and doors get no dimension.
                Dim outWindowList = PlanDrawPublicClass.GetTheOutWin(doc, doc.Application, wallList, winlist, doc.ActiveView)
                Dim outDoorList = PlanDrawPublicClass.GetTheOutWin(doc, doc.Application, wallList, doorlist, doc.ActiveView)
                If tagWindow = True Then
                    For Each wallele In wallList
                        Dim wallbox = wallele.BoundingBox(doc.ActiveView)
                        If wallbox Is Nothing Then Continue For
                        ' Candidates come from the wall's bounding box and can include openings
                        ' hosted by neighbouring walls; the tagging methods drop those with a host
                        ' check.
                        Dim wallinWindowid = RevitIntersectClass.GetElementIdByBoxAndClassname(doc, wallbox, "窗")
                        If lstDimNamed.ContainsKey(wallele.Id.ToString) AndAlso lstDimNamed(wallele.Id.ToString).Contains("窗") Then Continue For
                        TagWin(wallinWindowid, wallele, doc, allDimType, xyGrid, outWindowList, v_viewScale)
                    Next
                End If

                If tagDoor = True Then
                    For Each wallele In wallList
                        Dim wallbox = wallele.BoundingBox(doc.ActiveView)
                        If wallbox Is Nothing Then Continue For
                        Dim WallinDoorid = RevitIntersectClass.GetElementIdByBoxAndClassname(doc, wallbox, "门")
                        ' Openings ("洞") are added to the door list, so doors and openings on one
                        ' wall share a single dimension string.
                        WallinDoorid.AddRange(RevitIntersectClass.GetElementIdByBoxAndClassname(doc, wallbox, "洞"))
                        If lstDimNamed.ContainsKey(wallele.Id.ToString) AndAlso lstDimNamed(wallele.Id.ToString).Contains("门") Then Continue For
                        TagDoorList(WallinDoorid, wallele, doc, allDimType, xyGrid, outDoorList, v_viewScale)
                    Next
                End If
                If winlist.Count > 0 And doorlist.Count > 0 Then
                    MsgBox("标注成功", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
                End If

                bDoorWin.Commit()
            Catch ex As Exception
                MsgBox(ex.Message.ToString)
                bDoorWin.RollBack()
            End Try
        End Sub
        ''' <summary>
        ''' Builds a single dimension for one wall from the references of all its hosted doors and
        ''' openings plus the grids found for them. It exits without creating anything if no opening
        ''' returns references.
        ''' </summary>
        Private Sub TagDoorList(ByVal wallDoor As List(Of ElementId), ByVal wallEle As Element, ByVal doc As Document, ByVal dimensionTypeDoorWin As DimensionType, TotalGrid As List(Of Grid),
                                ByVal outDoorlist As List(Of ElementId), ByVal ViewScale As Integer)
            If wallDoor.Count = 0 Then Exit Sub

            Dim Ref_Array As New ReferenceArray
            Dim standardline As Line = Nothing
            Dim ptmin As XYZ = New XYZ
            Dim ptmax As XYZ = New XYZ
            Dim gridLine As Line = Nothing
            Dim lines As New List(Of Element)

            For Each doorid In wallDoor
                If outDoorlist.Contains(doorid) Then Continue For
                ' Only openings whose host is this exact wall are used, which filters out the
                ' extra bounding-box hits.
                Dim host As Element = CType(doc.GetElement(doorid), FamilyInstance).Host
                If host.Id <> wallEle.Id Then Continue For
                Dim door As Element = doc.GetElement(doorid)
                Dim hostWall As Wall = CType(wallEle, Wall)
                If hostWall Is Nothing Then Continue For
                Dim referArry As ReferenceArray = GetReferArry(doorid, wallEle, TotalGrid, ViewScale, standardline, lines)
                If referArry Is Nothing OrElse referArry.Size = 0 Then Continue For
                Dim wallCurve As Curve = CType(hostWall.Location, LocationCurve).Curve
                If wallCurve.IsCyclic Then Continue For
                Dim pt As XYZ = CType(door.Location, LocationPoint).Point
                Dim doorDirection As XYZ = CType(door, FamilyInstance).FacingOrientation
                ' When there is no facing orientation, a horizontal normal to the wall is used
                ' instead.
                If doorDirection Is Nothing Then
                    doorDirection = CType(wallCurve, Line).Direction.CrossProduct(XYZ.BasisZ)
                End If
                ' Unbound line parallel to the wall, offset 12 mm on paper behind the door's
                ' facing side; at a scale of 100 that is about 3.94 ft from the insertion point.
                standardline = Line.CreateUnbound(pt + doorDirection.Negate * 12 * ViewScale / 304.8, CType(wallCurve, Line).Direction)
                For Each li In referArry
                    Ref_Array.Append(li)
                Next
            Next
            ' Grid references are appended after the opening edges, so the dimension chain also
            ' measures to the grid.
            For Each lineele In lines
                Ref_Array.Append(New Reference(lineele))
            Next
            ' Stays Nothing when every door was skipped, and then no dimension is created.
            If standardline Is Nothing Then Exit Sub
            Dim [dim] As Dimension = doc.Create.NewDimension(doc.ActiveView, standardline, Ref_Array, dimensionTypeDoorWin)
            ' The "引线" parameter is set to 0 both before and after the property entity is
            ' attached.
            [dim].GetParameters("引线")(0).Set(0)
            RevitDBOClass.AddProperty([dim], RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
            [dim].GetParameters("引线")(0).Set(0)
            ' These three values are what the lstDimNamed lookup in Execute reads on the next run.
            RevitDBOClass.SetPropertyValue([dim], "描述", wallEle.Id.ToString, doc)
            RevitDBOClass.SetPropertyValue([dim], "备注", "门", doc)
            RevitDBOClass.SetPropertyValue([dim], "所属功能", "门窗标注", doc)
        End Sub
        ''' <summary>
        ''' Same flow as TagDoorList, but it keeps the dimension line from GetReferArry: 8 mm on
        ''' paper to the side of the wall's start point.
        ''' </summary>
        Private Sub TagWin(ByVal wallWin As List(Of ElementId), ByVal wallEle As Element, ByVal doc As Document, ByVal dimensionTypeDoorWin As DimensionType, ByVal TotalGrid As List(Of Grid),
                           ByVal outWinlist As List(Of ElementId), ByVal ViewScale As Integer)
            If wallWin.Count = 0 Then Exit Sub
            Dim Ref_Array As New ReferenceArray
            Dim standardline As Line = Nothing
            Dim lines As New List(Of Element)
            For Each winid In wallWin
                If outWinlist.Contains(winid) Then Continue For
                Dim host As Element = CType(doc.GetElement(winid), FamilyInstance).Host
                If host.Id <> wallEle.Id Then Continue For
                Dim referArry As ReferenceArray = GetReferArry(winid, wallEle, TotalGrid, ViewScale, standardline, lines)
                If referArry Is Nothing OrElse referArry.Size = 0 Then Continue For
                For Each li In referArry
                    Ref_Array.Append(li)
                Next
            Next
            For Each lineele In lines
                Ref_Array.Append(New Reference(lineele))
            Next
            If standardline Is Nothing Then Exit Sub
            Dim [dim] As Dimension = doc.Create.NewDimension(doc.ActiveView, standardline, Ref_Array, dimensionTypeDoorWin)
            RevitDBOClass.AddProperty([dim], RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
            [dim].GetParameters("引线")(0).Set(0)
            RevitDBOClass.SetPropertyValue([dim], "描述", wallEle.Id.ToString, doc)
            RevitDBOClass.SetPropertyValue([dim], "备注", "窗", doc)
            RevitDBOClass.SetPropertyValue([dim], "所属功能", "门窗标注", doc)
        End Sub

        ''' <summary>
        ''' Returns two references marking the outer ends of an opening along its straight host
        ''' wall, or Nothing when the host is missing, is not a wall, is curved, or yields fewer
        ''' than two distinct positions. If host-wall edges lie within the opening's span, those
        ''' edges are used instead. The method also sets standardLine and adds at most one
        ''' perpendicular grid to GridList.
        ''' </summary>
        Private Function GetReferArry(ByVal inWinId As ElementId, ByVal host As Element, ByVal TotalGrid As List(Of Grid), ByVal ViewScale As Integer, ByRef standardLine As Line, ByRef GridList As List(Of Element)) As ReferenceArray
            Dim refArry As ReferenceArray
            Dim inWindowid As ElementId = inWinId '原来的
            Dim isPoint As Boolean = False '新的门窗标注方式是针对柱的
            Dim listXYZ As New List(Of Object)   '点参照
            Dim winElement As Element = doc.GetElement(inWinId)
            If host Is Nothing Then

            ElseIf TypeOf host Is Wall = False Then

            ElseIf TypeOf CType(host.Location, LocationCurve).Curve Is Arc Then

            Else
                Dim hostLine = CType(CType(host.Location, LocationCurve).Curve, Line)
                Dim wallEdgeList = CreateStairsFrm.GetAllEdgeList(doc, winElement)
                Dim wallLineList = CreateStairsFrm.GetAllLineList(doc, winElement)
                Dim hostedgeList = CreateStairsFrm.GetAllEdgeList(doc, host)
                '逐个判断墙边是否在承载墙的范围内
                Dim pointlist As New List(Of XYZ)

                ' Uses the opening's edges when it has any; otherwise it uses its lines, taking
                ' the two normalized endpoints of each.
                If wallEdgeList.Count > 0 Then
                    For Each ee In wallEdgeList
                        If ee.AsCurve.IsCyclic Then Continue For
                        pointlist.Add(ee.Evaluate(0))
                        pointlist.Add(ee.Evaluate(1))
                    Next
                Else
                    For Each ee In wallLineList
                        pointlist.Add(CType(ee, Curve).Evaluate(0, True))
                        pointlist.Add(CType(ee, Curve).Evaluate(1, True))
                    Next
                End If
                If pointlist.Count = 0 Then Exit Function
                ' Origin stays at zero, and the axes become wall direction, horizontal normal and
                ' up, so Inverse.OfPoint(p).X is the distance along the wall. For example, with a
                ' wall along (0,1,0), BasisY = Z × Y = (-1,0,0), and the point (2,5,0) gets local
                ' X = 5.
                Dim transform1 As Transform = Transform.Identity
                transform1.BasisX = hostLine.Direction
                transform1.BasisZ = XYZ.BasisZ
                transform1.BasisY = XYZ.BasisZ.CrossProduct(hostLine.Direction)
                Dim pointlistMin As Double = pointlist.Select(Function(x)
                                                                  Dim pto As XYZ = transform1.Inverse.OfPoint(x)
                                                                  Return pto.X
                                                              End Function).Min
                Dim pointlistMax As Double = pointlist.Select(Function(x)
                                                                  Dim pto As XYZ = transform1.Inverse.OfPoint(x)
                                                                  Return pto.X
                                                              End Function).Max
                ' Keeps host edges whose two endpoints both fall within the opening's span, with a
                ' 0.01 ft tolerance on each side.
                Dim inhostEdge As List(Of Edge) = hostedgeList.Where(Function(x) transform1.Inverse.OfPoint(x.Evaluate(0)).X >= pointlistMin - 0.01 AndAlso
                    transform1.Inverse.OfPoint(x.Evaluate(0)).X <= pointlistMax + 0.01 AndAlso
                    transform1.Inverse.OfPoint(x.Evaluate(1)).X >= pointlistMin - 0.01 AndAlso
                    transform1.Inverse.OfPoint(x.Evaluate(1)).X <= pointlistMax + 0.01).ToList
                If inhostEdge.Count > 0 Then '柱范围有墙边，需参照
                    wallEdgeList = inhostEdge
                    ' References now come from the wall's own edges, so ToRightDimension is given
                    ' the wall id instead of the opening id.
                    inWindowid = host.Id
                End If
                '获取所参照柱的点集
                Dim pointSet As New Dictionary(Of Double, List(Of PtReference))
                ' Groups endpoint references by local X. ListContains merges positions within
                ' 0.001 ft into the first key seen, so nearly coincident corners count as one
                ' position.
                For Each eleee In wallEdgeList
                    If eleee.AsCurve.IsCyclic Then Continue For
                    Dim pt As XYZ = eleee.AsCurve.GetEndPoint(0)
                    Dim ref As Reference = eleee.GetEndPointReference(0)
                    If ref IsNot Nothing Then
                        Dim XValue As Double = 0.0
                        If Not ListContains(transform1.Inverse.OfPoint(pt).X, pointSet.Keys.ToList, XValue, 0.001) Then
                            pointSet.Add(transform1.Inverse.OfPoint(pt).X, {New PtReference(pt, ref)}.ToList)
                        Else
                            pointSet(XValue).Add(New PtReference(pt, ref))
                        End If
                    End If

                    pt = eleee.AsCurve.GetEndPoint(1)
                    ref = eleee.GetEndPointReference(1)

                    If ref IsNot Nothing Then
                        Dim XValue As Double = 0.0
                        If Not ListContains(transform1.Inverse.OfPoint(pt).X, pointSet.Keys.ToList, XValue, 0.001) Then
                            pointSet.Add(transform1.Inverse.OfPoint(pt).X, {New PtReference(pt, ref)}.ToList)
                        Else
                            pointSet(XValue).Add(New PtReference(pt, ref))
                        End If
                    End If
                Next

                ' Two distinct positions along the wall are needed for a dimension segment.
                If pointSet.Count <= 1 Then Exit Function
                '取所参照柱的第一个和最后一个点
                Dim dicList = (From x In pointSet Order By x.Key Select x).ToList
                refArry = New ReferenceArray

                ' Uses the first reference stored at the smallest and at the largest position.
                refArry.Append(dicList(0).Value.First.Ref)
                refArry.Append(dicList(dicList.Count - 1).Value.First.Ref)
                ' Unbound line parallel to the wall, 8 mm on paper to the BasisY side of the wall
                ' start; at a scale of 100 that is about 2.62 ft.
                standardLine = Line.CreateUnbound(hostLine.GetEndPoint(0) + transform1.BasisY * 8 * ViewScale / 304.8, transform1.BasisX)

                ' Trial dimension: when it has no bounding box in the view, the references are
                ' replaced by ToRightDimension. It is then deleted within the same transaction.
                Dim dimTemp As Dimension = doc.Create.NewDimension(doc.ActiveView, standardLine, refArry)
                If dimTemp.BoundingBox(doc.ActiveView) Is Nothing Then
                    refArry = MethodPublicClass.ToRightDimension(doc, inWindowid, refArry)
                End If
                doc.Delete(dimTemp.Id)
                ' Searches from the two extreme points for a grid perpendicular to the wall.
                Dim gri As Grid = FindGridByLine(TotalGrid, dicList(0).Value.First.Pt, dicList(dicList.Count - 1).Value.First.Pt, transform1.BasisX)
                If gri IsNot Nothing Then
                    ' Compares ids, so a grid found for several openings on one wall is referenced
                    ' only once.
                    If GridList.Where(Function(x) x.Id.IntegerValue = gri.Id.IntegerValue).ToList.Count = 0 Then
                        GridList.Add(gri)
                    End If
                End If
                Return refArry
            End If
            Return refArry
        End Function

        ''' <summary>
        ''' Gathers lines from the element's first geometry instance that are parallel to the grid,
        ''' have a start point less than 1 ft below maxXyz.Z, and whose length in millimetres,
        ''' rounded, is at most the wall type's "厚度" value. It sets newline to the first such line.
        ''' </summary>
        Private Shared Function Findtwoline(ByVal testDoor As Element, ByRef newline As Line, ByVal baseGrid As Grid, ByVal hostWall As Wall, ByVal maxXyz As XYZ, ByVal doc As Document)
            Dim geoOptions As New Options
            geoOptions.IncludeNonVisibleObjects = True
            geoOptions.ComputeReferences = True
            Dim doorGeometry As GeometryElement = testDoor.Geometry(geoOptions)
            Dim wallType As Element = doc.GetElement(hostWall.GetTypeId)
            Dim thickness As String = wallType.GetParameters("厚度")(0).AsValueString
            Dim geoInstance As GeometryInstance = CType(doorGeometry.ElementAtOrDefault(0), GeometryInstance)
            Dim instanceGeometry As GeometryElement = geoInstance.GetInstanceGeometry
            Dim lineList As New List(Of Line)
            For Each geoObj In instanceGeometry
                If TypeOf geoObj Is Line Then
                    Dim geoLine As Line = CType(geoObj, Line)
                    If GeometryCalculation.IsParallelLine(CType(geoObj, Curve), baseGrid.Curve) And maxXyz.Z - geoLine.GetEndPoint(0).Z < 1 Then
                        If Math.Round(geoLine.Length * 304.8) <= CDbl(thickness) Then lineList.Add(geoLine)
                    End If
                End If
            Next
            If lineList.Count > 0 Then newline = lineList(0)
            Return lineList
        End Function

        ''' <summary>
        ''' Keeps each endpoint together with its reference, so the chosen extremes give references
        ''' for the dimension and points for the grid search.
        ''' </summary>
        Public Class PtReference
            Public Pt As XYZ = Nothing
            Public Ref As Reference = Nothing
            Public Sub New(ppt As XYZ, pref As Reference)
                Pt = ppt
                Ref = pref
            End Sub
        End Class
        ''' <summary>
        ''' Linear search that returns True for the first value within per of X and writes it to
        ''' Rnum; Rnum is left unchanged when nothing matches.
        ''' </summary>
        Public Shared Function ListContains(ByVal X As Double, ByVal Dic As List(Of Double), ByRef Rnum As Double, Optional ByVal per As Double = 0.001) As Boolean
            For Each aa In Dic
                Dim tValue As Double = aa
                If Math.Abs(tValue - X) < per Then
                    Rnum = tValue
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Fixed name that Revit uses to identify this external event handler.
        ''' </summary>
        Public Function GetName() As String Implements IExternalEventHandler.GetName
            Return "name"
        End Function
#End Region
    End Class
End Class
