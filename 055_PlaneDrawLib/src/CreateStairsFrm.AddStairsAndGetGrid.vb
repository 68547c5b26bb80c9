' Groups Revit stairs into a Staircases record that holds their runs, landings and boards, plus a
' merged bounding box. It also provides shared helpers that pick straight edges by axis, find
' grids around a span, and compare dimensions. Each stair goes through SearchDIrectionAndPath, and
' each of its runs, taken bottom to top, is wrapped in a Run that gets boards where it has no
' landing. The form event handlers set fields on m_Handler and raise m_ExEvent, so the handler
' does the Revit work rather than the form event itself.
Imports DevExpress.XtraTreeList.Nodes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports CXSolidClass
Imports Application = Autodesk.Revit.ApplicationServices.Application
Imports DBArchitecture = Autodesk.Revit.DB.Architecture


Partial Public Class CreateStairsFrm
    Inherits System.Windows.Forms.Form


    Partial Public Class Staircases
        Public Name As String = ""
        Public transfrom As New List(Of Transform)
        ''' <summary>
        ''' Union of the active-view bounding boxes of every stair passed to the constructor or
        ''' AddStairs, in world coordinates.
        ''' </summary>
        Public Box As New BoundingBoxXYZ
        Public Stairs As New List(Of Architecture.Stairs)
        ''' <summary>
        ''' Landings of all added stairs, in the order GetStairsLandings returns them; only the
        ''' local copies are sorted.
        ''' </summary>
        Public Landings As New List(Of Architecture.StairsLanding)
        Public Boards As New List(Of ElementId)
        ''' <summary>
        ''' Runs as SearchDIrectionAndPath returns them, before sorting; CustomizeRuns holds the
        ''' same runs sorted by elevation within each stair.
        ''' </summary>
        Public Runs As New List(Of Architecture.StairsRun)
        ''' <summary>
        ''' Appended stair by stair, so the list is ordered by elevation only inside each stair's
        ''' block, not across stairs.
        ''' </summary>
        Public CustomizeRuns As New List(Of Run)
        Public LevelList As New List(Of Double)
        Public ViewInf As New List(Of Dictionary(Of String, List(Of ElementId)))
        Public DirectionDic As New Dictionary(Of CxXYZ, Curve)

        ''' <summary>
        ''' Starts the record with one stair: it seeds Box from that stair and builds one Run per
        ''' stair run, from the lowest run up.
        ''' </summary>
        Public Sub New(doc As Document, tempStairs As Architecture.Stairs, Optional NeedLandingAndBoard As Boolean = False)
            Stairs.Add(tempStairs)



            '获取坐标系
            Dim tempTrans As Transform = Transform.Identity
            tempTrans.BasisX = XYZ.BasisX
            tempTrans.BasisY = XYZ.BasisY
            tempTrans.BasisZ = XYZ.BasisZ
            Me.Box.Transform = tempTrans
            Me.Box.Min = tempStairs.BoundingBox(doc.ActiveView).Min
            Me.Box.Max = tempStairs.BoundingBox(doc.ActiveView).Max

            Dim LandingList As New List(Of Architecture.StairsLanding)
            For Each pLandingId As ElementId In tempStairs.GetStairsLandings
                Dim pLanding As Element = doc.GetElement(pLandingId)
                ' Landing ids from GetStairsLandings are expected to resolve to StairsLanding, so
                ' the Element is converted when it is added to both lists.
                LandingList.Add(pLanding)
                Me.Landings.Add(pLanding)
            Next
            Dim RunList As New List(Of Architecture.StairsRun)
            Dim DirectionLine As New List(Of Curve)
            ' SearchDIrectionAndPath fills RunList and DirectionLine through the passed lists and
            ' returns the transform used for the board searches below.
            Dim pTransform As Transform = SearchDIrectionAndPath(doc, tempStairs, RunList, DirectionLine)
            Runs.AddRange(RunList)
            ' Sorting runs and landings by BaseElevation lets each Run be built against landings
            ' in ascending order and processes the runs bottom to top.
            RunList = RunList.OrderBy(Function(x) x.BaseElevation).ToList()
            LandingList = LandingList.OrderBy(Function(x) x.BaseElevation).ToList()
            For Each pRun As Architecture.StairsRun In RunList

                Dim tempRun As New Run(doc, pRun, pTransform, LandingList)
                ' A run without an upper landing gets a board from GetBoards, and its id is added
                ' to the run through AddBoardId.
                If tempRun.HasLanding = False Then
                    tempRun.Board = GetBoards(doc, pTransform, tempRun.pRun)
                    tempRun.AddBoardId()
                End If
                If tempRun.HasLowLanding = False Then
                    ' GetLowBoards may find nothing, so HasLowBoard and the id are set only when a
                    ' lower board is returned.
                    tempRun.LowBoard = GetLowBoards(doc, pTransform, tempRun.pRun)

                    If tempRun.LowBoard IsNot Nothing Then
                        tempRun.HasLowBoard = True
                        tempRun.AddLowBoardId()
                    End If
                End If

                CustomizeRuns.Add(tempRun)
            Next
        End Sub
        ''' <summary>
        ''' Adds another stair to the same record, repeating the constructor's run handling and
        ''' growing Box to cover both.
        ''' </summary>
        Public Sub AddStairs(doc As Document, tempStairs As Architecture.Stairs, Optional NeedLandingAndBoard As Boolean = False)
            Stairs.Add(tempStairs)

            ' Takes the per-axis minimum of both boxes. For example, Box.Min (0,0,0) and a new
            ' stair Min (-1,2,3) give (-1,0,0).
            Box.Min = New XYZ(Math.Min(tempStairs.BoundingBox(doc.ActiveView).Min.X, Me.Box.Min.X), Math.Min(tempStairs.BoundingBox(doc.ActiveView).Min.Y, Me.Box.Min.Y), Math.Min(tempStairs.BoundingBox(doc.ActiveView).Min.Z, Me.Box.Min.Z))
            Box.Max = New XYZ(Math.Max(tempStairs.BoundingBox(doc.ActiveView).Max.X, Me.Box.Max.X), Math.Max(tempStairs.BoundingBox(doc.ActiveView).Max.Y, Me.Box.Max.Y), Math.Max(tempStairs.BoundingBox(doc.ActiveView).Max.Z, Me.Box.Max.Z))

            Dim LandingList As New List(Of Architecture.StairsLanding)
            For Each pLandingId As ElementId In tempStairs.GetStairsLandings
                Dim pLanding As Element = doc.GetElement(pLandingId)
                LandingList.Add(pLanding)
                Me.Landings.Add(pLanding)
            Next
            Dim RunList As New List(Of Architecture.StairsRun)
            Dim DirectionLine As New List(Of Curve)
            Dim pTransform As Transform = SearchDIrectionAndPath(doc, tempStairs, RunList, DirectionLine)
            Runs.AddRange(RunList)
            RunList = RunList.OrderBy(Function(x) x.BaseElevation).ToList()
            LandingList = LandingList.OrderBy(Function(x) x.BaseElevation).ToList()
            For Each pRun As Architecture.StairsRun In RunList
                Dim tempRun As New Run(doc, pRun, pTransform, LandingList)
                If tempRun.HasLanding = False Then
                    tempRun.Board = GetBoards(doc, pTransform, tempRun.pRun)
                    tempRun.AddBoardId()
                End If

                If tempRun.HasLowLanding = False Then
                    tempRun.LowBoard = GetLowBoards(doc, pTransform, tempRun.pRun)
                    If tempRun.LowBoard IsNot Nothing Then
                        tempRun.HasLowBoard = True
                        tempRun.AddLowBoardId()
                    End If
                End If
                CustomizeRuns.Add(tempRun)
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Among straight edges exactly perpendicular to Y, returns the one whose start point has the
    ''' smallest Y, or Nothing if none qualifies. Cyclic curves are skipped; every other edge must
    ''' be a Line or DirectCast throws.
    ''' </summary>
    Public Shared Function GetMinFaceByBasisY(ByVal DFaces As List(Of Autodesk.Revit.DB.Edge)) As Autodesk.Revit.DB.Edge
        Dim minY = Double.MaxValue
        Dim touEd As Autodesk.Revit.DB.Edge = Nothing
        For Each ed In DFaces
            If ed.AsCurve.IsCyclic Then Continue For
            ' The dot product must be exactly zero, so an edge tilted even by rounding error is
            ' ignored.
            Dim ags = DirectCast(ed.AsCurve, Autodesk.Revit.DB.Line).Direction.DotProduct(XYZ.BasisY)
            If ags <> 0 Then Continue For
            If ed.AsCurve.GetEndPoint(0).Y < minY Then
                minY = ed.AsCurve.GetEndPoint(0).Y
                touEd = ed
            End If
        Next
        Return touEd
    End Function
    ''' <summary>
    ''' Returns the horizontal straight edge with the highest start Z. With JudgeLength, an edge at
    ''' the same Z replaces the current one when it is at least as long. Example: edges at Z 3 with
    ''' lengths 2 and 5 give the second edge; without JudgeLength the first is kept, because the
    ''' later test uses a strict greater-than.
    ''' </summary>
    Public Shared Function GetMaxFaceByBasisZ(ByVal DFaces As List(Of Autodesk.Revit.DB.Edge), Optional ByVal JudgeLength As Boolean = False) As Autodesk.Revit.DB.Edge
        Dim maxZ = Double.MinValue
        Dim touEd As Autodesk.Revit.DB.Edge = Nothing
        For Each ed In DFaces
            If ed.AsCurve.IsCyclic Then Continue For
            Dim ags = DirectCast(ed.AsCurve, Autodesk.Revit.DB.Line).Direction.DotProduct(XYZ.BasisZ)
            If ags <> 0 Then Continue For

            If JudgeLength Then
                ' The tie test uses exact equality, and touEd is already set whenever maxZ has
                ' been raised from Double.MinValue.
                If ed.AsCurve.GetEndPoint(0).Z = maxZ Then
                    If ed.AsCurve.ApproximateLength >= touEd.AsCurve.ApproximateLength Then
                        maxZ = ed.AsCurve.GetEndPoint(0).Z
                        touEd = ed
                    End If

                End If
            End If
            If ed.AsCurve.GetEndPoint(0).Z > maxZ Then
                maxZ = ed.AsCurve.GetEndPoint(0).Z
                touEd = ed
            End If
        Next
        Return touEd
    End Function

    ''' <summary>
    ''' Mirror of GetMaxFaceByBasisZ without the length tie-break: returns the horizontal straight
    ''' edge with the lowest start Z.
    ''' </summary>
    Public Shared Function GetMinFaceByBasisZ(ByVal DFaces As List(Of Autodesk.Revit.DB.Edge)) As Autodesk.Revit.DB.Edge
        Dim minZ = Double.MaxValue
        Dim touEd As Autodesk.Revit.DB.Edge = Nothing
        For Each ed In DFaces
            If ed.AsCurve.IsCyclic Then Continue For
            Dim ags = DirectCast(ed.AsCurve, Autodesk.Revit.DB.Line).Direction.DotProduct(XYZ.BasisZ)
            If ags <> 0 Then Continue For

            If ed.AsCurve.GetEndPoint(0).Z < minZ Then
                minZ = ed.AsCurve.GetEndPoint(0).Z
                touEd = ed
            End If

        Next
        Return touEd
    End Function
    ''' <summary>
    ''' Returns the last edge perpendicular to X whose start X lies within exp of x. The default exp
    ''' is 1/304.8 ft, which is one millimetre in Revit's feet.
    ''' </summary>
    Public Shared Function GetEdgeByX(ByVal DFaces As List(Of Autodesk.Revit.DB.Edge), ByVal x As Double, Optional ByVal exp As Double = 1 / 304.8) As Autodesk.Revit.DB.Edge
        Dim touEd As Autodesk.Revit.DB.Edge = Nothing
        For Each ed In DFaces
            If ed.AsCurve.IsCyclic Then Continue For
            Dim ags = DirectCast(ed.AsCurve, Autodesk.Revit.DB.Line).Direction.DotProduct(XYZ.BasisX)
            If ags <> 0 Then Continue For
            If Math.Abs(ed.AsCurve.GetEndPoint(0).X - x) < exp Then
                touEd = ed
            End If
        Next
        Return touEd
    End Function
    ''' <summary>
    ''' Same as GetEdgeByX, but matches edges perpendicular to Y against the start Y.
    ''' </summary>
    Public Shared Function GetEdgeByY(ByVal DFaces As List(Of Autodesk.Revit.DB.Edge), ByVal y As Double, Optional ByVal exp As Double = 1 / 304.8) As Autodesk.Revit.DB.Edge
        Dim touEd As Autodesk.Revit.DB.Edge = Nothing
        For Each ed In DFaces
            If ed.AsCurve.IsCyclic Then Continue For
            Dim ags = DirectCast(ed.AsCurve, Autodesk.Revit.DB.Line).Direction.DotProduct(XYZ.BasisY)
            If ags <> 0 Then Continue For
            If Math.Abs(ed.AsCurve.GetEndPoint(0).Y - y) < exp Then
                touEd = ed
            End If
        Next
        Return touEd
    End Function
    ''' <summary>
    ''' Highest Z over both endpoints of every edge; an empty list returns Double.MinValue.
    ''' </summary>
    Public Shared Function GetMaxZByEdge(pFaceList As List(Of Edge)) As Double
        Dim tempMax As Double = Double.MinValue
        For Each pFace As Edge In pFaceList
            If pFace.AsCurve.GetEndPoint(0).Z > tempMax Then
                tempMax = pFace.AsCurve.GetEndPoint(0).Z
            End If
            If pFace.AsCurve.GetEndPoint(1).Z > tempMax Then
                tempMax = pFace.AsCurve.GetEndPoint(1).Z
            End If
        Next
        Return tempMax
    End Function
    ''' <summary>
    ''' Lowest Z over both endpoints of every edge; an empty list returns Double.MaxValue.
    ''' </summary>
    Public Shared Function GetMinZByEdge(pFaceList As List(Of Edge)) As Double
        Dim tempMax As Double = Double.MaxValue
        For Each pFace As Edge In pFaceList
            If pFace.AsCurve.GetEndPoint(0).Z < tempMax Then
                tempMax = pFace.AsCurve.GetEndPoint(0).Z
            End If
            If pFace.AsCurve.GetEndPoint(1).Z < tempMax Then
                tempMax = pFace.AsCurve.GetEndPoint(1).Z
            End If
        Next
        Return tempMax
    End Function
    ''' <summary>
    ''' Finds the nearest grid strictly outside each end of the span v1..v2, measured along X in
    ''' ptransform's local frame. MaxGrid and MinGrid are left unchanged when no grid qualifies.
    ''' Grids inside the span are ignored.
    ''' </summary>
    Public Shared Sub GetGrid(listGrids As List(Of Grid), v1 As Double, v2 As Double, ByRef MaxGrid As Grid, ByRef MinGrid As Grid, ptransform As Transform)
        Dim max, min As Double
        max = 0 '最大定位轴线
        min = 0 '最小定位轴线
        If v1 >= v2 Then
            max = v1 : min = v2
        Else
            max = v2 : min = v1
        End If

        Dim maxDis = Double.MaxValue
        Dim minDis = Double.MaxValue
        For Each grid In listGrids
            If grid.Curve.IsCyclic Then Continue For

            Dim curve = grid.Curve
            ' Evaluate with normalized parameter 0.5 takes the grid's midpoint, which is mapped
            ' into the local frame by the inverse transform.
            Dim gridPt = ptransform.Inverse.OfPoint(curve.Evaluate(0.5, True))
            If gridPt.X < min Then
                ' A grid within 1/1000 ft of the bound counts as lying on it and is not taken.
                ' Example: v1=10, v2=4 and grids at X 2, 3.9995 and 12 give MinGrid at 2 and
                ' MaxGrid at 12.
                If Math.Abs(gridPt.X - min) < 1 / 1000 Then '定位轴线最小的 不再判断
                    Continue For
                End If
                If min - gridPt.X < minDis Then
                    minDis = min - gridPt.X
                    MinGrid = grid
                End If
            ElseIf gridPt.X > max Then
                If Math.Abs(gridPt.X - max) < 1 / 1000 Then
                    Continue For
                End If
                If gridPt.X - max < maxDis Then
                    maxDis = gridPt.X - max
                    MaxGrid = grid
                End If
            End If


        Next

    End Sub
    ''' <summary>
    ''' Returns the grid whose local midpoint X is closest to either end of the span, counting grids
    ''' inside the span too. Example: bounds 4 and 10 with grids at 3 and 9.5 pick 9.5, which is 0.5
    ''' from the upper bound.
    ''' </summary>
    Public Shared Sub GetClosestGrid(listGrids As List(Of Grid), v1 As Double, v2 As Double, ByRef clGrid As Grid, ptransform As Transform)
        Dim max, min As Double
        max = 0 '最大定位轴线
        min = 0 '最小定位轴线
        If v1 >= v2 Then
            max = v1 : min = v2
        Else
            max = v2 : min = v1
        End If
        Dim distance = Double.MaxValue
        For Each grid In listGrids
            If grid.Curve.IsCyclic Then Continue For

            Dim curve = grid.Curve
            Dim gridPt = ptransform.Inverse.OfPoint(curve.Evaluate(0.5, True))
            If Math.Abs(gridPt.X - min) < distance OrElse Math.Abs(gridPt.X - max) < distance Then '距离最小值或最大值
                '取距离最小值或最大值最近的定位线
                distance = If(Math.Abs(gridPt.X - min) < Math.Abs(gridPt.X - max), Math.Abs(gridPt.X - min), Math.Abs(gridPt.X - max))
                clGrid = grid
            End If
        Next

    End Sub

    ''' <summary>
    ''' Maps a dimension segment index to a run's ActualRisersNumber when the reference is one of
    ''' that run's landings. The run's upper Landing keys i-1 and its LowerLanding keys i. The first
    ''' value stored for a key is kept, and references not found in a run's IdList are ignored.
    ''' </summary>
    Private Sub GetSegDicLand(sc As Staircases, ref As Reference, pEle As Element, i As Integer, ByRef DimSegDic As Dictionary(Of Integer, Integer))
        For Each pruns In sc.CustomizeRuns
            If pruns.IdList.Contains(ref.ElementId.IntegerValue) Then
                Dim tempIndex As Integer = -1
                If pruns.Landing IsNot Nothing Then
                    If pruns.Landing.Id.IntegerValue = ref.ElementId.IntegerValue Then
                        tempIndex = i - 1
                    End If
                End If
                If tempIndex = -1 Then
                    If pruns.LowerLanding IsNot Nothing Then
                        If pruns.LowerLanding.Id.IntegerValue = ref.ElementId.IntegerValue Then
                            tempIndex = i
                        End If
                    End If

                End If
                If tempIndex = -1 Then
                    Continue For
                End If
                If DimSegDic.Keys.Contains(tempIndex) Then Continue For
                DimSegDic.Add(tempIndex, pruns.pRun.ActualRisersNumber)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Board counterpart of GetSegDicLand: the run's Board keys i-1, its LowBoard keys i, and the
    ''' value is the run's riser count.
    ''' </summary>
    Private Sub GetSegDicBoard(sc As Staircases, ref As Reference, pEle As Element, i As Integer, ByRef DimSegDic As Dictionary(Of Integer, Integer))
        For Each pruns In sc.CustomizeRuns
            If pruns.IdList.Contains(ref.ElementId.IntegerValue) Then
                Dim tempIndex As Integer = -1
                If pruns.Board IsNot Nothing Then
                    If pruns.Board.Id.IntegerValue = ref.ElementId.IntegerValue Then
                        tempIndex = i - 1
                    End If
                End If
                If tempIndex = -1 Then
                    If pruns.LowBoard IsNot Nothing Then
                        If pruns.LowBoard.Id.IntegerValue = ref.ElementId.IntegerValue Then
                            tempIndex = i
                        End If
                    End If

                End If
                If tempIndex = -1 Then
                    Continue For
                End If
                If DimSegDic.Keys.Contains(tempIndex) Then Continue For
                DimSegDic.Add(tempIndex, pruns.pRun.ActualRisersNumber)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Treats two dimensions as equal when every segment of pDim is within 0.5 mm (0.5/304.8 ft) of
    ''' the matching segment of tempDim. tempDim needs at least as many segments, and any extra ones
    ''' are not compared. A dimension without segments is compared by its single Value.
    ''' </summary>
    Public Shared Function SameSegment(tempDim As Dimension, pDim As Dimension) As Boolean
        If pDim.Segments.Size > 0 Then
            For i = 0 To pDim.Segments.Size - 1
                If Math.Abs(pDim.Segments.Item(i).Value - tempDim.Segments().Item(i).Value) > 0.5 / 304.8 Then
                    Return False
                End If
            Next
        Else
            If Math.Abs(pDim.Value - tempDim.Value) > 0.5 / 304.8 Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sends the chosen scale to the handler for the temporary view of the focused drawing. The
    ''' view name is the top-level node's text plus the suffix "临时".
    ''' </summary>
    Private Sub ScaleV_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ScaleV.SelectedIndexChanged
        Dim scaleS As String = ScaleV.Text
        Dim hwnd = Autodesk.Windows.ComponentManager.ApplicationWindow
        ' Focus goes back to the Revit application window before the event is raised.
        SetActiveWindow(hwnd)
        If m_Handler IsNot Nothing Then
            m_Handler.excute = 4
            Dim tempN As TreeListNode = DrawingS.FocusedNode
            ' A child node uses its parent's text, so every node under one drawing targets the
            ' same temporary view.
            If tempN.Level = 0 Then
                m_Handler.GetView = tempN.GetDisplayText(0) & "临时"
            Else
                m_Handler.GetView = tempN.ParentNode.GetDisplayText(0) & "临时"
            End If
            m_Handler.typeName = scaleS
            m_ExEvent.Raise()
        End If

    End Sub

    ''' <summary>
    ''' Runs when the scale box loses focus, so typed values get the same handling as picked ones
    ''' after validation.
    ''' </summary>
    Private Sub ScaleV_TextChanged(sender As Object, e As EventArgs) Handles ScaleV.LostFocus
        Dim mc As System.Windows.Forms.ComboBox = CType(sender, System.Windows.Forms.ComboBox)
        ' Accepts only positive integers without leading zeros; anything else resets the box to
        ' 50, shows a message, and raises nothing.
        If Not System.Text.RegularExpressions.Regex.Match(mc.Text, "^[1-9]\d*$").Success Then
            mc.Text = 50
            MsgBox("请输入正整数", MsgBoxStyle.Information, "提示")
            Return
        End If
        Dim scaleS As String = ScaleV.Text
        Dim hwnd = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        If m_Handler IsNot Nothing Then
            m_Handler.excute = 4
            Dim tempN As TreeListNode = DrawingS.FocusedNode
            If tempN.Level = 0 Then
                m_Handler.GetView = tempN.GetDisplayText(0) & "临时"
            Else
                m_Handler.GetView = tempN.ParentNode.GetDisplayText(0) & "临时"
            End If
            m_Handler.typeName = scaleS
            m_ExEvent.Raise()
        End If
    End Sub

    ''' <summary>
    ''' Focusing a drawing node asks the handler (mode 5) to act on that drawing's temporary view
    ''' and passes the node itself. Nothing happens while PreviewBtn.Tag is "in".
    ''' </summary>
    Private Sub DrawingS_AfterFocusNode_1(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles DrawingS.AfterFocusNode
        If PreviewBtn.Tag = "in" Then
            Return
        End If
        Dim tempS As String = ""
        If e.Node.Level = 0 Then
            tempS = e.Node.GetDisplayText(0)
        Else
            tempS = e.Node.ParentNode.GetDisplayText(0)
        End If

        Dim hwnd = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        m_Handler.excute = 5
        m_Handler.GetView = tempS & "临时"
        m_Handler.Node = e.Node
        m_ExEvent.Raise()

    End Sub

    ''' <summary>
    ''' Checks every top-level drawing node; child nodes keep their own state.
    ''' </summary>
    Private Sub QXBtn_Click(sender As Object, e As EventArgs) Handles QXBtn.Click
        For Each pnode In DrawingS.GetNodeList
            If pnode.Level = 0 Then
                pnode.Checked = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every top-level drawing node; child nodes are left as they are.
    ''' </summary>
    Private Sub QbxBtn_Click(sender As Object, e As EventArgs) Handles QbxBtn.Click
        For Each pnode In DrawingS.GetNodeList
            If pnode.Level = 0 Then
                pnode.Checked = False
            End If
        Next
    End Sub
End Class
