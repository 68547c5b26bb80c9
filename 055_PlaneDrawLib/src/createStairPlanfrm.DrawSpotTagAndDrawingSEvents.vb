' Handles the stair-plan form's events. Tree checks, focus changes, combo-box edits and buttons
' write a request into the shared m_Handler: a numeric excute code plus whatever view name, node,
' type name or view it needs. They then raise m_ExEvent for the handler to act on. Most handlers
' first call FlashNodeDicAndDraw, which turns a rename begun in DrawingS_ShowingEditor (recorded
' in NodeStr and tempNode) into updated dictionary keys and a queued view rename. View names are
' the level-0 text, a space, the level-1 text without 楼梯, then 临时. DrawSpotTag and GetRightView
' are document-side helpers.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Partial Public Class CreateStairPlanfrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Places a spot elevation on the element's top face (the face chosen by GetMaxFaceByBasisZ
    ''' among those GetFaceList returns for BasisZ), sets its type, and records the new id in
    ''' IdCol1.
    ''' </summary>
    Private Sub DrawSpotTag(ByVal ele As Element, ByVal Viewpm As View, ByVal PtList As List(Of XYZ), ByVal pSpotElevationType As SpotDimensionType, ByRef IdCol1 As List(Of ElementId))
        Dim faceList As List(Of PlanarFace) = CreateStairsFrm.GetFaceList(doc, ele, XYZ.BasisZ)
        Dim maxFace As PlanarFace = CreateStairsFrm.GetMaxFaceByBasisZ(faceList)
        ' Starts from the XY centre of the element's box in this view, at the chosen face's
        ' height. For example, box Min (0,0) and Max (4,2) give (2,1,face Z).
        Dim maxPoint As XYZ = New XYZ((ele.get_BoundingBox(Viewpm).Max.X + ele.get_BoundingBox(Viewpm).Min.X) / 2, (ele.get_BoundingBox(Viewpm).Max.Y + ele.get_BoundingBox(Viewpm).Min.Y) / 2, maxFace.Origin.Z)
        ' The centre is kept when it lies within the crop box's Min/Max X and Y; only otherwise is
        ' a point from PtList tried.
        If maxPoint.X <= Viewpm.CropBox.Max.X AndAlso maxPoint.X >= Viewpm.CropBox.Min.X AndAlso maxPoint.Y >= Viewpm.CropBox.Min.Y AndAlso maxPoint.Y <= Viewpm.CropBox.Max.Y Then

        Else
            ' The loop stops at Count-2, so the last point is never tried. The first point that
            ' projects onto the face wins. With fewer than two points nothing is tried and the
            ' centre stays.
            For ptNumber = 0 To PtList.Count - 2
                Dim result As IntersectionResult = maxFace.Project(PtList(ptNumber))
                If result IsNot Nothing Then
                    maxPoint = result.XYZPoint
                    Exit For
                End If
            Next
        End If

        ' All four points are the same and hasLeader is False, so the tag sits at the point with
        ' no leader.
        Dim newSpot As SpotDimension = Nothing
        Try
            '确认标高点位置
            newSpot = doc.Create.NewSpotElevation(Viewpm, maxFace.Reference, maxPoint, maxPoint, maxPoint, maxPoint, False)
            If newSpot IsNot Nothing Then
                newSpot.ChangeTypeId(pSpotElevationType.Id)

            End If
            ' When creation returns Nothing, reading Id throws into the Catch. Any failure is only
            ' shown in a message box, and IdCol1 is left unchanged.
            IdCol1.Add(newSpot.Id)
        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Same as the other overload but always uses the box centre, with no crop-box check or
    ''' fallback points.
    ''' </summary>
    Private Sub DrawSpotTag(ByVal ele As Element, ByVal Viewpm As View, ByVal pSpotElevationType As SpotDimensionType, ByRef IdCol1 As List(Of ElementId))
        Dim faceList As List(Of PlanarFace) = CreateStairsFrm.GetFaceList(doc, ele, XYZ.BasisZ)
        Dim maxFace As PlanarFace = CreateStairsFrm.GetMaxFaceByBasisZ(faceList)
        Dim maxPoint As XYZ = New XYZ((ele.get_BoundingBox(Viewpm).Max.X + ele.get_BoundingBox(Viewpm).Min.X) / 2, (ele.get_BoundingBox(Viewpm).Max.Y + ele.get_BoundingBox(Viewpm).Min.Y) / 2, maxFace.Origin.Z)

        Dim newSpot As SpotDimension = Nothing
        Try
            '确认标高点位置
            newSpot = doc.Create.NewSpotElevation(Viewpm, maxFace.Reference, maxPoint, maxPoint, maxPoint, maxPoint, False)
            If newSpot IsNot Nothing Then
                newSpot.ChangeTypeId(pSpotElevationType.Id)

            End If
            IdCol1.Add(newSpot.Id)
        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the floor-plan ViewFamilyType with this exact name. If there is none, it tries to
    ''' make one by duplicating a floor-plan type under that name.
    ''' </summary>
    Private Function GetRightView(ByVal doc As Document, ByVal name As String) As ViewFamilyType
        Dim resutlView As ViewFamilyType = Nothing
        Dim typeList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewFamilyType)).ToElements()
        For Each Type As Element In typeList
            If CType(Type, ViewFamilyType).ViewFamily = ViewFamily.FloorPlan Then
                If Type.Name = name Then
                    resutlView = Type
                    Exit For
                End If
            End If
        Next
        ' Fallback when no floor-plan type has the name.
        If (resutlView Is Nothing) Then
            For Each Type As Element In typeList
                If TypeOf Type Is ViewFamilyType Then
                    If CType(Type, ViewFamilyType).ViewFamily = ViewFamily.FloorPlan Then
                        Try
                            resutlView = CType(Type, ViewFamilyType).Duplicate(name)
                        Catch ex As Exception
                            MsgBox(ex.Message + ex.StackTrace)
                        End Try
                        ' Leaves after the first floor-plan type whether or not Duplicate
                        ' succeeded. At most one copy is attempted, and a failure returns Nothing.
                        Exit For
                    End If
                Else
                    Continue For
                End If

            Next
        End If
        Return resutlView
    End Function
    Private Sub Btn_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ok.Click
        Try
            ' Applies any pending rename before view names are read from the tree.
            Call FlashNodeDicAndDraw()
            Dim nameList As New List(Of String)

            isCover = iSCoverB.Checked
            isCreate = iSCreateB.Checked

            Dim revitHandle As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
            SetActiveWindow(revitHandle)
            ' Only level-1 nodes stand for views. Their names are built the same way as in
            ' GetViewByNode's level-1 branch.
            For Each tnode As DevExpress.XtraTreeList.Nodes.TreeListNode In DrawingS.GetAllCheckedNodes()

                If tnode.Level <> 1 Then Continue For

                nameList.Add(tnode.ParentNode.GetDisplayText(0) + " " + tnode.GetDisplayText(0).Replace("楼梯", "") + "临时")
            Next
            ' Except drops names already in DrawingList and also collapses duplicates. CreateList
            ' is assigned even when the empty check below then exits.
            CreateList = nameList.Except(DrawingList).ToList
            If nameList.Count = 0 Then MsgBox("未勾选视图", MsgBoxStyle.Information, "提示") : Exit Sub

            ' Sends the same request code used for previews, with OkClick marking it as the
            ' confirm action.
            m_Handler.excute = 5
            m_Handler.OkClick = True
            m_ExEvent.Raise()
        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace, MsgBoxStyle.Information, "提示")
        End Try


    End Sub

    Private Sub PicStyle_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles PicStyle.SelectedIndexChanged
        Call FlashNodeDicAndDraw()
        Dim typeName As String = PicStyle.Text
        Dim revitHandle As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(revitHandle)

        If m_Handler Is Nothing Then Return


        ' The code is set before the focus checks. If they exit, the event is simply not raised.
        m_Handler.excute = 0
        Dim fNode As DevExpress.XtraTreeList.Nodes.TreeListNode = DrawingS.FocusedNode
        If fNode Is Nothing Then Exit Sub
        If (fNode.Level = 0) Then Exit Sub
        m_Handler.GetView = GetViewByNode(fNode, m_Handler.Node)
        m_Handler.typeName = typeName
        Try
            ' A failure to raise is silently ignored here, unlike the other handlers.
            m_ExEvent.Raise()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' 获取的选中的节点;取消勾选的单独一个删掉，勾选的单独一个添加
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub DrawingS_AfterCheckNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles DrawingS.AfterCheckNode
        Call FlashNodeDicAndDraw()

        Dim revitHandle As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(revitHandle)

        ' A level-2 node maps to its grandparent-plus-parent view. Unchecking asks the handler to
        ' hide by typeName (ishide True), and checking asks it to show (ishide False), both with
        ' code 6. If getNeedview finds no view, nothing is sent.
        If e.Node.Level = 2 And e.Node.Checked = False Then

            Dim nodeStr As String = e.Node.GetDisplayText(0)
            Dim viewName As String = e.Node.ParentNode.ParentNode.GetDisplayText(0) + " " + e.Node.ParentNode.GetDisplayText(0).Replace("楼梯", "") + "临时"
            ' A view whose rename is still queued for the handler goes by its old name until then.
            viewName = If(m_Handler.RenameViews.FindLast(Function(r) r.Value = viewName).Key, viewName)
            Dim Needvioew As ViewPlan = Nothing
            CreateBuildFrm.getNeedview(viewName, Needvioew, doc)
            If Needvioew Is Nothing Then Exit Sub
            m_Handler.typeName = nodeStr


            m_Handler.needview = Needvioew
            m_Handler.ishide = True
            m_Handler.excute = 6
            m_ExEvent.Raise()
        ElseIf e.Node.Level = 2 And e.Node.Checked = True Then
            Dim nodeStr As String = e.Node.GetDisplayText(0)
            Dim viewName As String = e.Node.ParentNode.ParentNode.GetDisplayText(0) + " " + e.Node.ParentNode.GetDisplayText(0).Replace("楼梯", "") + "临时"
            ' A view whose rename is still queued for the handler goes by its old name until then.
            viewName = If(m_Handler.RenameViews.FindLast(Function(r) r.Value = viewName).Key, viewName)
            Dim Needvioew As ViewPlan = Nothing
            CreateBuildFrm.getNeedview(viewName, Needvioew, doc)
            If Needvioew Is Nothing Then Exit Sub
            m_Handler.typeName = nodeStr


            m_Handler.needview = Needvioew
            m_Handler.ishide = False
            m_Handler.excute = 6
            m_ExEvent.Raise()
        ElseIf e.Node.Level = 0 And e.Node.Checked = True Then
            For Each tnode As DevExpress.XtraTreeList.Nodes.TreeListNode In e.Node.Nodes
                tnode.Checked = True
            Next
        ElseIf e.Node.Level = 0 And e.Node.Checked = False Then
            For Each tnode As DevExpress.XtraTreeList.Nodes.TreeListNode In e.Node.Nodes
                tnode.Checked = False
            Next
        End If
    End Sub
    Private Sub DrawingS_AfterFocusNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs)
        Call FlashNodeDicAndDraw()
        ' Tag "in" means the preview panel is collapsed, so focus changes send no redraw.
        If PreviewBtn.Tag = "in" Then Exit Sub
        If e.Node.Level = 0 Then Exit Sub

        m_Handler.GetView = GetViewByNode(e.Node, m_Handler.Node)
        Dim revitHandle As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(revitHandle)

        m_Handler.excute = 5
        m_Handler.typeName = PicStyle.Text
        m_ExEvent.Raise()

    End Sub

    Private Sub ScaleV_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ScaleV.SelectedIndexChanged
        Call FlashNodeDicAndDraw()
        Dim typeName As String = ScaleV.Text
        Dim revitHandle As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(revitHandle)
        If m_Handler Is Nothing Then Return

        m_Handler.excute = 4
        Dim fNode As DevExpress.XtraTreeList.Nodes.TreeListNode = DrawingS.FocusedNode
        If fNode Is Nothing Then Exit Sub
        If (fNode.Level = 0) Then Exit Sub
        m_Handler.GetView = GetViewByNode(fNode, m_Handler.Node)
        m_Handler.typeName = typeName
        m_ExEvent.Raise()
    End Sub
    Private Sub ScaleV_TextChanged(sender As System.Object, e As System.EventArgs) Handles ScaleV.LostFocus
        Call FlashNodeDicAndDraw()
        Dim combox As ComboBox = CType(sender, ComboBox)
        ' Accepts only positive integers without a leading zero. "25" passes, while "0", "025" and
        ' "1.5" fail; on failure the text is reset to 50 and no request is sent.
        If Not System.Text.RegularExpressions.Regex.Match(combox.Text, "^[1-9]\d*$").Success Then
            combox.Text = 50
            MsgBox("请输入正整数", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        Dim typeName As String = ScaleV.Text
        Dim revitHandle As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(revitHandle)
        If m_Handler Is Nothing Then Return

        m_Handler.excute = 4
        Dim fNode As DevExpress.XtraTreeList.Nodes.TreeListNode = DrawingS.FocusedNode
        If fNode Is Nothing Then Exit Sub
        If (fNode.Level = 0) Then Exit Sub
        m_Handler.GetView = GetViewByNode(fNode, m_Handler.Node)
        m_Handler.typeName = typeName
        m_ExEvent.Raise()
    End Sub
    Private Sub PreviewBtn_Click(sender As System.Object, e As System.EventArgs) Handles PreviewBtn.Click
        Call FlashNodeDicAndDraw()
        ' Tag toggles between "in" (panel collapsed, narrow form) and "out" (panel shown, wide
        ' form). Expanding also requests a preview of the focused node with code 5.
        If PreviewBtn.Tag = "in" Then
            Me.PreviewBtn.Text = "预览>>"
            Me.PreviewBtn.Tag = "out"
            Me.SplitContainer2.Panel1Collapsed = False
            Me.Width = 1161
            Dim fNode As DevExpress.XtraTreeList.Nodes.TreeListNode = DrawingS.FocusedNode

            Dim revitHandle As IntPtr
            Try
                revitHandle = Autodesk.Windows.ComponentManager.ApplicationWindow
                SetActiveWindow(revitHandle)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            m_Handler.GetView = GetViewByNode(fNode, m_Handler.Node)

            m_Handler.excute = 5
            m_Handler.typeName = PicStyle.Text
            m_ExEvent.Raise()

        Else
            Me.PreviewBtn.Text = "<<预览"
            Me.PreviewBtn.Tag = "in"
            Me.SplitContainer2.Panel1Collapsed = True

            Me.Width = 264

        End If
    End Sub
    ''' <summary>
    ''' Allows in-place editing only on level-1 nodes. It remembers the text before the edit in
    ''' NodeStr and the node in tempNode, which FlashNodeDicAndDraw later compares.
    ''' </summary>
    Private Sub DrawingS_ShowingEditor(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DrawingS.ShowingEditor
        '规则
        '1、只有视图（不是建筑）才有修改权限

        If DrawingS.FocusedNode.Level <> 1 Then
            e.Cancel = True
            Exit Sub
        End If

        NodeStr = DrawingS.FocusedNode.GetDisplayText(0)
        tempNode = DrawingS.FocusedNode
    End Sub

    ''' <summary>
    ''' Builds the view name for any tree level and returns through node the level-1 node it belongs
    ''' to. For example, parent "1F" and node "楼梯A" give "1F A临时".
    ''' </summary>
    Private Function GetViewByNode(ByVal focusedNode As DevExpress.XtraTreeList.Nodes.TreeListNode, ByRef node As DevExpress.XtraTreeList.Nodes.TreeListNode) As String
        Dim pname As String = ""
        If focusedNode.Level = 2 Then
            pname = focusedNode.ParentNode.ParentNode.GetDisplayText(0) + " " + focusedNode.ParentNode.GetDisplayText(0).Replace("楼梯", "") + "临时"
            node = focusedNode.ParentNode
        ElseIf focusedNode.Level = 0 Then
            ' A level-0 node stands for its first child, which is also marked selected.
            pname = focusedNode.GetDisplayText(0) + " " + focusedNode.Nodes.First.GetDisplayText(0).Replace("楼梯", "") + "临时"
            node = focusedNode.Nodes.First
            focusedNode.Nodes.First.Selected = True

        Else
            pname = focusedNode.ParentNode.GetDisplayText(0) + " " + focusedNode.GetDisplayText(0).Replace("楼梯", "") + "临时"
            node = focusedNode
        End If
        Return pname

    End Function

    ''' <summary>
    ''' Runs once per edit. It acts only while NodeStr holds pre-edit text that differs from
    ''' tempNode's current text, then clears NodeStr.
    ''' </summary>
    Private Sub FlashNodeDicAndDraw()
        Try
            If NodeStr <> "" AndAlso NodeStr <> tempNode.GetDisplayText(0) Then
                '之前事件将视图名称修改了
                '这里更新一下字典

                Dim oldViewName As String = tempNode.ParentNode.GetDisplayText(0) + " " + NodeStr + "临时"
                ' A view already drawn under the old name has its ViewInfDic and DrawingEleDic
                ' entries moved to the new key. The Revit view rename is queued in RenameViews,
                ' and DrawingList takes the new name. New keys turn "~" into "～".
                If DrawingList.Contains(oldViewName) Then     '此时删掉旧字典的键，添加新值
                    ' Add comes before Remove, so an existing new key throws before anything is
                    ' deleted. The Catch then skips clearing NodeStr, and the next handler call
                    ' retries.
                    ViewInfDic.Add((tempNode.ParentNode.GetDisplayText(0) + " " + tempNode.GetDisplayText(0)).Replace("~", "～") + "临时", ViewInfDic(oldViewName))
                    ViewInfDic.Remove(oldViewName)

                    DrawingEleDic.Add((tempNode.ParentNode.GetDisplayText(0) + " " + tempNode.GetDisplayText(0)).Replace("~", "～") + "临时", DrawingEleDic(oldViewName))
                    DrawingEleDic.Remove(oldViewName)


                    ' The view itself is renamed by the handler, in Revit's API context, on the next request.
                    m_Handler.RenameViews.Add(New KeyValuePair(Of String, String)(oldViewName, (tempNode.ParentNode.GetDisplayText(0) + " " + tempNode.GetDisplayText(0)).Replace("~", "～") + "临时"))
                    DrawingList.Add(m_Handler.RenameViews.Last.Value)
                    DrawingList.Remove(oldViewName)

                Else
                    ' For an undrawn view, only the stored setting is renamed. It is the first 楼梯图
                    ' entry whose DrawName without 楼梯 matches the old text, and none matching
                    ' throws into the Catch.
                    If drawNameSettingDic.Keys.Contains("楼梯图") AndAlso drawNameSettingDic("楼梯图").Count > 0 Then
                        Dim dnc As DrawNameClass = (From x In drawNameSettingDic("楼梯图") Where x.DrawName.Replace("楼梯", "") = NodeStr).ToList.First
                        dnc.DrawName = tempNode.GetDisplayText(0)

                    End If
                End If

                NodeStr = ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace, MsgBoxStyle.Information, "提示")
        End Try

    End Sub

    ''' <summary>
    ''' On closing, a pending rename is applied first and then request code 7 is sent.
    ''' </summary>
    Private Sub CreateStairPlanfrm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Call FlashNodeDicAndDraw()
        Dim revitHandle As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(revitHandle)
        If m_Handler Is Nothing Then Return


        m_Handler.excute = 7
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Like PicStyle changes but sends code 5 with the current PicStyle text. It is skipped while
    ''' the preview is collapsed or a level-0 node gains focus.
    ''' </summary>
    Private Sub DrawingS_AfterFocusNode_1(sender As System.Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles DrawingS.AfterFocusNode
        Call FlashNodeDicAndDraw()
        If PreviewBtn.Tag = "in" Then Exit Sub
        If e.Node.Level = 0 Then Exit Sub
        m_Handler.GetView = GetViewByNode(e.Node, m_Handler.Node)
        Dim revitHandle As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(revitHandle)

        m_Handler.excute = 5
        m_Handler.typeName = PicStyle.Text
        m_ExEvent.Raise()
    End Sub

    Private Sub QXBtn_Click(sender As System.Object, e As System.EventArgs) Handles QXBtn.Click
        ' Checks every level-0 and level-1 node. Level-2 nodes are not touched here.
        For Each tnode As DevExpress.XtraTreeList.Nodes.TreeListNode In DrawingS.GetNodeList()
            If tnode.Level = 0 OrElse tnode.Level = 1 Then tnode.Checked = True
        Next
    End Sub

    Private Sub QbxBtn_Click(sender As System.Object, e As System.EventArgs) Handles QbxBtn.Click
        ' Unchecks every level-0 and level-1 node, mirroring QXBtn_Click.
        For Each tnode As DevExpress.XtraTreeList.Nodes.TreeListNode In DrawingS.GetNodeList()
            If tnode.Level = 0 OrElse tnode.Level = 1 Then tnode.Checked = False
        Next
    End Sub
End Class
