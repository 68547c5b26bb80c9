' Supports a stair plan drawing form in three ways: it shows model categories in a view, passes
' two room label controls to a Revit external event, and finds a rectangle around a staircase. The
' two event handlers fill fields on the shared m_Handler and then raise m_ExEvent, so the model
' work runs later inside the handler's Revit API context. GetGrid finds the nearest grid line on
' each side of the stair runs. It passes each of those positions to a per-side search, where
' SetTopYByEle handles the top side, and joins the four results into two opposite corners.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Partial Public Class CreateStairPlanfrm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' 设置模型构件类别可见
    ''' </summary>
    Private Sub SetCategorysVisible(doc As Document, view As View, Optional visible As Boolean = True)
        ' Only model categories whose visibility can be controlled in this view are touched, and
        ' only hidden ones are switched on, so the loop shows categories but never hides one.
        For Each cate As Category In doc.Settings.Categories
            If cate.CategoryType = CategoryType.Model Then
                If cate.AllowsVisibilityControl(view) Then
                    If cate.Visible(view) = False Then cate.Visible(view) = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sends the checkbox state as the text "True" or "False" in typeName, with command code 10.
    ''' </summary>
    Private Sub RoomName_CheckedChanged(sender As Object, e As System.EventArgs) Handles RoomName.CheckedChanged '房间名称
        Dim typeValue As String = RoomName.Checked.ToString
        ' Activates the Revit application window, found through
        ' ComponentManager.ApplicationWindow, before the handler fields are filled and the event
        ' is raised.
        SetActiveWindow(Autodesk.Windows.ComponentManager.ApplicationWindow)
        If Not m_Handler Is Nothing Then
            ' excute is set before the node checks, so on an early exit the handler keeps code 10
            ' even though the event is not raised.
            m_Handler.excute = 10
            Dim tempnode As DevExpress.XtraTreeList.Nodes.TreeListNode = DrawingS.FocusedNode
            If tempnode Is Nothing Then Exit Sub
            ' Root nodes (level 0) are ignored. Only a child node is resolved to a view through
            ' GetViewByNode, which also receives the handler's Node.
            If tempnode.Level = 0 Then Exit Sub
            m_Handler.GetView = GetViewByNode(tempnode, m_Handler.Node)
            m_Handler.typeName = typeValue
            ' Raise only queues the request, and Revit later calls the handler in an API context,
            ' where it reads the fields set just above.
            m_ExEvent.Raise()
        End If
    End Sub
    ''' <summary>
    ''' Works like RoomName_CheckedChanged but uses command code 2, with the selected item's text as
    ''' typeName. excute is again set before the early exits.
    ''' </summary>
    Private Sub RoomTagCom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RoomTagCom.SelectedIndexChanged '设置房间名称
        Dim typeValue As String = RoomTagCom.SelectedItem.ToString
        Dim intPr As IntPtr
        intPr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(intPr)
        If Not m_Handler Is Nothing Then
            m_Handler.excute = 2
            Dim tempnode As DevExpress.XtraTreeList.Nodes.TreeListNode = DrawingS.FocusedNode
            If tempnode Is Nothing Then Exit Sub
            If tempnode.Level = 0 Then Exit Sub
            m_Handler.GetView = GetViewByNode(tempnode, m_Handler.Node)
            m_Handler.typeName = typeValue
            m_ExEvent.Raise()
        End If
    End Sub

    ''' <summary> 获取轴网
    ''' 1.在视图下，楼梯的最外矩形框外形找轴网 2、找到轴网范围
    ''' </summary>
    ''' <param name="sc">楼梯的最大最小框</param>
    Private Sub GetGrid(tempView As ViewPlan, runList As List(Of Architecture.Stairs), sc As CreateStairsFrm.Staircases, levelId As ElementId, ByRef xyz1 As XYZ, ByRef xyz2 As XYZ)
        ' Every grid in doc is collected, not only those in tempView. GetXYGrid splits their ids
        ' into Gx, Gy and gz.
        Dim grids As List(Of Grid) = (New FilteredElementCollector(doc).OfCategory((BuiltInCategory.OST_Grids)).OfClass(GetType(Grid))).Select(Function(x) CType(x, Grid)).ToList()
        Dim GridIds As List(Of ElementId) = (grids.Select(Function(x) x.Id)).ToList
        Dim Gx As New List(Of Grid)
        Dim Gy As New List(Of Grid)
        Dim gz As New List(Of Grid)
        DrawNameLogoClass.GetXYGrid(GridIds, Gx, Gy, gz, doc)

        ' Each grid is placed by the start point of its curve: Gx by Y and Gy by X. The code
        ' therefore treats Gx as lines compared against stair Y values and Gy as lines compared
        ' against stair X values.
        Gx = (Gx.OrderBy(Function(x) x.Curve.GetEndPoint(0).Y)).ToList
        Gy = (Gy.OrderBy(Function(x) x.Curve.GetEndPoint(0).X)).ToList
        ' Minima and maxima of every run's view bounding box are pooled, so Min and Max below span
        ' the whole staircase. runList must hold at least one stair, since Max and Min throw on an
        ' empty list.
        Dim stairsYList As List(Of Double) = runList.Select(Function(x) x.BoundingBox(tempView).Min.Y).ToList '楼梯外框Y坐标
        Dim stairsXList As List(Of Double) = runList.Select(Function(x) x.BoundingBox(tempView).Min.X).ToList '楼梯外框X坐标
        stairsYList.AddRange(runList.Select(Function(x) x.BoundingBox(tempView).Max.Y).ToList)
        stairsXList.AddRange(runList.Select(Function(x) x.BoundingBox(tempView).Max.X).ToList)
        '在这个范围中之外的上的轴网
        Dim AddX As IEnumerable(Of Grid) = (From X1 In Gx Where X1.Curve.GetEndPoint(0).Y > stairsYList.Max Where X1.Curve.GetEndPoint(0).Y >= stairsYList.Min)
        Dim allX As List(Of Grid) = (AddX.OrderBy(Function(x) x.Curve.GetEndPoint(0).Y)).ToList
        ' Keeps grids strictly below the stairs, and ascending order makes alldown.Last the
        ' nearest one. The left and right sets follow the same pattern on X, so allleft.Last and
        ' allRight(0) are the nearest on those sides.
        Dim Adddown As IEnumerable(Of Grid) = (From X1 In Gx Where X1.Curve.GetEndPoint(0).Y < stairsYList.Min Where X1.Curve.GetEndPoint(0).Y <= stairsYList.Max)
        Dim alldown As List(Of Grid) = (Adddown.OrderBy(Function(x) x.Curve.GetEndPoint(0).Y)).ToList
        Dim addleft As IEnumerable(Of Grid) = (From Y1 In Gy Where Y1.Curve.GetEndPoint(0).X < stairsXList.Min Where Y1.Curve.GetEndPoint(0).X <= stairsXList.Max)
        Dim allleft As List(Of Grid) = (addleft.OrderBy(Function(x) x.Curve.GetEndPoint(0).X)).ToList
        Dim addRight As IEnumerable(Of Grid) = (From Y1 In Gy Where Y1.Curve.GetEndPoint(0).X > stairsXList.Max Where Y1.Curve.GetEndPoint(0).X >= stairsXList.Min)
        Dim allRight As List(Of Grid) = (addRight.OrderBy(Function(x) x.Curve.GetEndPoint(0).X)).ToList

        ' tempZ is the Z of the first endpoint of the first crop loop and becomes the Z of both
        ' output corners. The crop shape must hold at least one loop.
        Dim tempViewOfPlanBoxShapeManager As Autodesk.Revit.DB.ViewCropRegionShapeManager = tempView.GetCropRegionShapeManager
        Dim listCurveLoopCropShapeVisible As List(Of Autodesk.Revit.DB.CurveLoop) = tempViewOfPlanBoxShapeManager.GetCropShape
        Dim listCheckCurve As List(Of Curve) = New List(Of Curve)
        Dim tempZ As Double = 0
        For Each cropCurve In listCurveLoopCropShapeVisible(0)
            tempZ = cropCurve.GetEndPoint(0).Z
            Exit For
        Next
        ' Walls, columns and doors on the given level are fetched by class name, and five wall
        ' classes are merged into one list.
        Dim WallList As List(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "砌体内墙", doc.GetElement(levelId))
        WallList.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "砌体外墙", doc.GetElement(levelId)))
        WallList.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "砼内墙", doc.GetElement(levelId)))
        WallList.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "砼外墙", doc.GetElement(levelId)))
        WallList.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "幕墙", doc.GetElement(levelId)))
        Dim ColList As List(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "框架柱", doc.GetElement(levelId))
        Dim DoorList As List(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "门", doc.GetElement(levelId))
        '判断最外层柱子和墙体距离最小点范围
        Dim exp As Double = 0.1 / 0.3048
        Dim minX As Double = 0
        Dim maxY As Double = 0
        Dim minY As Double = 0
        Dim maxX As Double = 0
        Dim LeftxMax As Double = 0
        Dim LeftyMax As Double = 0
        Dim LeftxMin As Double = 0
        Dim LeftyMin As Double = 0
        '1.获取被移动图框内的上下左右轴号第一个或者最后一个点值
        If allX IsNot Nothing AndAlso allX.Count > 0 Then
            LeftyMax = allX(0).Curve.GetEndPoint(0).Y + 500 / 304.8
        Else
            LeftyMax = sc.Box.Max.Y + 500 / 304.8
        End If
        If alldown IsNot Nothing AndAlso alldown.Count > 0 Then
            LeftyMin = alldown.Last.Curve.GetEndPoint(0).Y - 500 / 304.8
        Else
            LeftyMin = sc.Box.Min.Y - 500 / 304.8
        End If
        If allleft IsNot Nothing AndAlso allleft.Count > 0 Then
            LeftxMin = allleft.Last.Curve.GetEndPoint(0).X - 500 / 304.8
        Else
            LeftxMin = sc.Box.Min.X - 500 / 304.8
        End If
        If allRight IsNot Nothing AndAlso allRight.Count > 0 Then
            LeftxMax = allRight(0).Curve.GetEndPoint(0).X + 500 / 304.8
        Else
            LeftxMax = sc.Box.Max.X + 500 / 304.8
        End If
        '2.获取楼层被移动之后的最内矩形框（贴墙面的那个）
        '得到这层的柱子，墙的最小化
        Dim topWallList As New List(Of Element)
        Dim topDoorList As New List(Of Element)
        Dim topColList As New List(Of Element)
        Dim NumList As New List(Of Double)
        ' The same scratch lists go to every side search. SetTopYByEle clears NumList and
        ' reassigns the element lists before using them. Each search starts from the nearest grid
        ' on its side, or from the staircase box edge when there is none.
        If allX IsNot Nothing AndAlso allX.Count > 0 Then
            SetTopYByEle(tempView, sc, allX(0).Curve.GetEndPoint(0).Y, LeftxMin, LeftxMax, exp, WallList, DoorList, ColList, topWallList, topDoorList, topColList, NumList, minY)
        Else
            SetTopYByEle(tempView, sc, sc.Box.Max.Y, LeftxMin, LeftxMax, exp, WallList, DoorList, ColList, topWallList, topDoorList, topColList, NumList, minY)
        End If
        If alldown IsNot Nothing AndAlso alldown.Count > 0 Then
            SetLowYByEle(tempView, sc, alldown.Last.Curve.GetEndPoint(0).Y, LeftxMin, LeftxMax, exp, WallList, DoorList, ColList, topWallList, topDoorList, topColList, NumList, maxY)
        Else
            SetLowYByEle(tempView, sc, sc.Box.Min.Y, LeftxMin, LeftxMax, exp, WallList, DoorList, ColList, topWallList, topDoorList, topColList, NumList, maxY)
        End If
        If allleft IsNot Nothing AndAlso allleft.Count > 0 Then
            SetLeftXByEle(tempView, sc, allleft.Last.Curve.GetEndPoint(0).X, LeftyMin, LeftyMax, exp, WallList, DoorList, ColList, topWallList, topDoorList, topColList, NumList, minX)
        Else
            SetLeftXByEle(tempView, sc, sc.Box.Min.X, LeftyMin, LeftyMax, exp, WallList, DoorList, ColList, topWallList, topDoorList, topColList, NumList, minX)
        End If
        If allRight IsNot Nothing AndAlso allRight.Count > 0 Then
            SetRightXByEle(tempView, sc, allRight(0).Curve.GetEndPoint(0).X, LeftyMin, LeftyMax, exp, WallList, DoorList, ColList, topWallList, topDoorList, topColList, NumList, maxX)
        Else
            SetRightXByEle(tempView, sc, sc.Box.Max.X, LeftyMin, LeftyMax, exp, WallList, DoorList, ColList, topWallList, topDoorList, topColList, NumList, maxX)
        End If
        ' The output names cross over: the top search wrote minY, the bottom maxY, the left minX
        ' and the right maxX. So xyz1 holds the right X with the top Y, and xyz2 the left X with
        ' the bottom Y.
        xyz1 = New XYZ(maxX, minY, tempZ)
        xyz2 = New XYZ(minX, maxY, tempZ)
    End Sub


    ''' <summary>
    ''' Finds how far the top side reaches beyond FirstY. Walls that pass
    ''' GridClass.JudgeWallDirection and whose top reaches FirstY are sorted by top Y, and the
    ''' lowest is taken as the bounding wall. Its top plus exp, the tops of doors it hosts and the
    ''' tops of columns near it go into NumList, and the largest value becomes maxPtY.
    ''' </summary>
    Private Sub SetTopYByEle(tempView As ViewPlan, sc As CreateStairsFrm.Staircases, ByVal FirstY As Double, ByVal minPtX As Double, ByVal maxPtX As Double, ByVal exp As Double, ByVal WallList As List(Of Element),
                             ByVal DoorList As List(Of Element), ByVal ColList As List(Of Element), ByRef topWallList As List(Of Element), ByRef topDoorList As List(Of Element), ByRef topColList As List(Of Element), ByRef NumList As List(Of Double), ByRef maxPtY As Double)
        ' Walls are filtered only by their top reaching FirstY, not by the X window
        ' minPtX..maxPtX.
        topWallList = (From wl In WallList Where wl.BoundingBox(tempView) IsNot Nothing Where GridClass.JudgeWallDirection(wl) _
                                   Where wl.BoundingBox(tempView).Max.Y >= FirstY).ToList
        NumList.Clear()
        topWallList = (topWallList.OrderBy(Function(x) x.BoundingBox(tempView).Max.Y)).ToList
        If topWallList.Count > 0 Then
            Dim topwall As Element = topWallList.First
            ' Only doors hosted by the chosen wall count here. Columns must reach FirstY, start no
            ' higher than that wall's top, and lie wholly inside the X window.
            topDoorList = (From wl In DoorList Where wl.BoundingBox(tempView) IsNot Nothing Where CType(wl, FamilyInstance).Host IsNot Nothing _
                                   Where CType(wl, FamilyInstance).Host.Id.Equals(topwall.Id) Where wl.BoundingBox(tempView).Max.Y >= FirstY).ToList
            topColList = (From wl In ColList Where wl.BoundingBox(tempView) IsNot Nothing Where wl.BoundingBox(tempView).Max.Y >= FirstY Where wl.BoundingBox(tempView).Min.Y <= topwall.BoundingBox(tempView).Max.Y _
                                    Where wl.BoundingBox(tempView).Min.X >= minPtX And wl.BoundingBox(tempView).Max.X <= maxPtX).ToList
            ' Example: FirstY = 10, a chosen wall top of 10.5 and one column top of 11 give
            ' NumList = {10.828, 11} and maxPtY = 11.
            NumList.Add(topWallList.First.BoundingBox(tempView).Max.Y + exp)
            NumList.AddRange((From wl In topDoorList Select wl.BoundingBox(tempView).Max.Y).ToList)
            NumList.AddRange((From wl In topColList Select wl.BoundingBox(tempView).Max.Y).ToList)
        Else
            ' With no qualifying wall, the edge comes from doors whose host passes
            ' JudgeWallDirection and from columns reaching FirstY, both inside the X window. No
            ' exp offset is added in this case.
            topDoorList = (From wl In DoorList Where wl.BoundingBox(tempView) IsNot Nothing Where CType(wl, FamilyInstance).Host IsNot Nothing _
                                   Where GridClass.JudgeWallDirection(CType(wl, FamilyInstance).Host) Where wl.BoundingBox(tempView).Max.Y >= FirstY _
                                   Where wl.BoundingBox(tempView).Min.X >= minPtX And wl.BoundingBox(tempView).Max.X <= maxPtX).ToList
            topColList = (From wl In ColList Where wl.BoundingBox(tempView) IsNot Nothing Where wl.BoundingBox(tempView).Max.Y >= FirstY Where wl.BoundingBox(tempView).Min.X >= minPtX _
                                      Where wl.BoundingBox(tempView).Max.X <= maxPtX).ToList
            NumList.AddRange((From wl In topDoorList Select wl.BoundingBox(tempView).Max.Y).ToList)
            NumList.AddRange((From wl In topColList Select wl.BoundingBox(tempView).Max.Y).ToList)
        End If
        ' When nothing reaches FirstY, the staircase box top plus exp is used, so a box top of 15
        ' gives about 15.328.
        If NumList.Count > 0 Then
            maxPtY = NumList.Max
        Else
            maxPtY = sc.Box.Max.Y + exp
        End If
    End Sub


End Class
