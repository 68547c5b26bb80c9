' Manages named groups of Revit elements stored in the T_Cpt_Element_CalculationModel table and
' shows them in a three-level tree: a root node, one node per group name, and one node per element
' in that group. InitForm hands out one shared instance, and Init must supply the UI document and
' document before the form loads, because BindData resolves the stored ids through doc. colData
' mirrors the table in memory, keyed by group name with a semicolon-joined id string as its value.
' Adding, deleting and looking up a group each go through colData together with the tree and the
' database. Clicking a group or element node zooms the active view to the group and selects its
' elements in Revit.
Imports Autodesk.Revit.UI.Selection
Imports SqlDbOperating

Public Class CalculationModelSettingFrm

#Region "字段"

    ''' <summary>
    ''' Single instance returned by InitForm; it is cleared on close so the next InitForm builds a
    ''' fresh form.
    ''' </summary>
    Public Shared s_from As CalculationModelSettingFrm
    ''' <summary>
    ''' Group name read by btnSelect_Click after the parameter dialog closes; an empty value means
    ''' no group is created. Being shared, it keeps its last value between selections.
    ''' </summary>
    Public Shared typeName As String = ""
    ''' <summary>
    ''' Keyed by group name, with the stored Info string such as "101;102" as the value; Contains on
    ''' it is what rejects duplicate names, both when loading and when adding.
    ''' </summary>
    Private colData As New Collection
    Private uiDoc As Autodesk.Revit.UI.UIDocument
    Private doc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' Last node reported by AfterSelect; btnDelete_Click acts on it.
    ''' </summary>
    Private selctedNode As TreeNode
#End Region

#Region "方法"

    ''' <summary>
    ''' Creates the shared form on first use; callers get the same instance until it is closed.
    ''' </summary>
    Public Shared Function InitForm() As CalculationModelSettingFrm
        If (CalculationModelSettingFrm.s_from Is Nothing) Then
            CalculationModelSettingFrm.s_from = New CalculationModelSettingFrm()

        End If
        Return CalculationModelSettingFrm.s_from
    End Function

    Public Sub Init(iUIdoc As Autodesk.Revit.UI.UIDocument, iDoc As Autodesk.Revit.DB.Document)
        uiDoc = iUIdoc
        doc = iDoc

    End Sub

    ''' <summary>
    ''' Rows come highest id first, so when two rows share a name only the one with the highest id
    ''' is kept, because later duplicates fail the colData check. When the query returns no rows,
    ''' nothing is added, not even the root node.
    ''' </summary>
    Private Sub BindData()
        Dim tempDs As DataSet = Nothing
        Dim sqlStr As String = ""


        sqlStr = "select * from T_Cpt_Element_CalculationModel order by id desc"
        g_db.SqlParameters.Clear()

        If g_db.QueryInterfacePara(sqlStr, tempDs, "表") = True Then

            If (tempDs Is Nothing OrElse tempDs.Tables(0).Rows.Count = 0) Then
                If tempDs IsNot Nothing Then tempDs.Dispose()
                tempDs = Nothing
                Return
            End If

            Dim myNode As TreeNode = Me.tvData.Nodes.Add("中心")

            Dim row As DataRow
            For Each row In tempDs.Tables(0).Rows
                ' Rows missing Info or Name are skipped, as is any Name already in colData.
                If Not IsDBNull(row("Info")) AndAlso Not IsDBNull(row("Name")) AndAlso Not colData.Contains(CStr(row("Name"))) Then
                    colData.Add(row("Info"), row("Name"))
                    Dim node_center As New System.Windows.Forms.TreeNode
                    node_center.Text = row("Name")
                    ' Tag has the form "name,com,info", for example "Beam,com,101;102".
                    node_center.Tag = row("Name") + ",com," + row("Info")
                    myNode.Nodes.Add(node_center)
                    ' Empty pieces are skipped, and ids that no longer resolve in this document
                    ' get no child node, though they stay in colData.
                    Dim collectionIds As String() = row("Info").ToString().Split(";")
                    Dim element As Autodesk.Revit.DB.Element = Nothing
                    For Each e In collectionIds
                        If (Not e Is Nothing AndAlso e.Length <> 0) Then
                            element = doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(e)))
                            If (Not element Is Nothing AndAlso element.Id.IntegerValue <> -1) Then
                                Dim node_child As New System.Windows.Forms.TreeNode
                                node_child.Text = element.Name
                                node_child.Tag = element.Name & ",com," & element.Id.IntegerValue.ToString
                                node_center.Nodes.Add(node_child)
                            End If
                        End If

                    Next
                End If
            Next

            myNode.ExpandAll()
            tempDs.Dispose()
            tempDs = Nothing
        End If
    End Sub

#End Region

#Region "事件"
    Private Sub CalculationModelSettingFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call BindData()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' The root (level 0) cannot be deleted; an element node (level 2) stands for its whole
        ' group, so deleting it removes the group.
        If Not selctedNode Is Nothing AndAlso selctedNode.Level <> 0 Then
            Dim selctedNodeTemp As TreeNode = Nothing
            If selctedNode.Level = 2 Then
                selctedNodeTemp = selctedNode.Parent
            Else
                selctedNodeTemp = selctedNode
            End If


            If colData.Count > 0 AndAlso colData.Contains(selctedNodeTemp.Text) Then
                ' Removes every row with that name from the table, then the in-memory entry and
                ' the tree node, keeping all three in step.
                Dim sql As String = "delete from T_Cpt_Element_CalculationModel where Name ='" & selctedNodeTemp.Text.Replace("'", "''") & "'"
                g_db.SqlParameters.Clear()
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
                colData.Remove(selctedNodeTemp.Text)
                tvData.Nodes.Remove(selctedNodeTemp)
            End If
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Closing and clearing the shared reference lets InitForm create a new instance next time.
        CalculationModelSettingFrm.s_from.Close()
        CalculationModelSettingFrm.s_from = Nothing
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click

        ' Minimized so the user can pick elements in the Revit window behind it.
        CalculationModelSettingFrm.s_from.WindowState = FormWindowState.Minimized
        Dim hindModeleLists As List(Of Autodesk.Revit.DB.Reference) = Me.uiDoc.Selection.PickObjects(ObjectType.Element, "请选择构件")

        If hindModeleLists Is Nothing OrElse hindModeleLists.Count = 0 Then
            MsgBox("请选择构件", MsgBoxStyle.Information, "提示")
            Return
        End If

        ' The parameter dialog is shown modally after picking, and typeName is read only once it
        ' closes.
        Dim tempFrm As New CalculationModelParameterFrm()
        tempFrm.ShowDialog()

        CalculationModelSettingFrm.s_from.WindowState = FormWindowState.Normal

        Dim strIds As String = String.Empty
        Dim element As Autodesk.Revit.DB.Element = Nothing
        ' Picking elements 101 and 205 gives "101;205;", which the trim below turns into
        ' "101;205".
        For Each pickedRef In hindModeleLists
            element = doc.GetElement(pickedRef.ElementId)
            If (Not element Is Nothing AndAlso element.Id.IntegerValue <> -1) Then
                strIds = strIds & element.Id.IntegerValue & ";"
            End If

        Next

        If strIds.Length = 0 Then

            Return
        End If


        If strIds.EndsWith(";") Then
            strIds = strIds.Substring(0, strIds.Length - 1)
        End If
        If (Not typeName = "") Then
            ' An existing group name is left untouched: nothing is stored and the picked elements
            ' are dropped.
            If colData.Contains(typeName) Then

            Else

                colData.Add(strIds, typeName)

                Dim tempNode As TreeNode = Nothing
                ' The root only exists if BindData found rows, so an empty tree gets its root
                ' here.
                If Me.tvData.Nodes.Count > 0 Then
                    tempNode = Me.tvData.Nodes(0)
                Else
                    tempNode = Me.tvData.Nodes.Add("中心")
                End If

                Dim node_center As New System.Windows.Forms.TreeNode
                node_center.Text = typeName
                node_center.Tag = typeName & ",com," & strIds
                tempNode.Nodes.Add(node_center)

                Dim collectionIds As String() = strIds.Split(";")

                element = Nothing
                For Each idStr In collectionIds
                    If (Not idStr Is Nothing AndAlso idStr.Length <> 0) Then
                        element = doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(idStr)))
                        If (Not element Is Nothing AndAlso element.Id.IntegerValue <> -1) Then
                            Dim node_child As New System.Windows.Forms.TreeNode
                            node_child.Text = element.Name
                            node_child.Tag = element.Name & ",com," & element.Id.IntegerValue.ToString
                            node_center.Nodes.Add(node_child)
                        End If
                    End If
                Next

                ' Info is built only from integer ids and semicolons; the name has its single
                ' quotes doubled before going into the statement.
                Dim sql As String = String.Format("insert into T_Cpt_Element_CalculationModel(Info,Name) values('{0}','{1}')", strIds, typeName.Replace("'", "''"))
                g_db.SqlParameters.Clear()
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)


                ' Selecting the node raises AfterSelect, so selctedNode then points to the new
                ' group for btnDelete_Click.
                tvData.SelectedNode = node_center
                Me.tvData.Focus()

            End If

        End If
        hindModeleLists = Nothing

        Me.tvData.Refresh()
        Me.tvData.ExpandAll()

    End Sub

    Private Sub tvData_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvData.NodeMouseClick
        Dim selctedNodeTemp As TreeNode = e.Node
        ' Uses the same level mapping as delete: clicking an element node highlights its whole
        ' group, not just that element.
        If Not selctedNodeTemp Is Nothing AndAlso selctedNodeTemp.Level <> 0 Then
            Dim selctedNodeTemp1 As TreeNode = Nothing
            If selctedNodeTemp.Level = 2 Then
                selctedNodeTemp1 = selctedNodeTemp.Parent
            Else
                selctedNodeTemp1 = selctedNodeTemp
            End If

            Dim strKey As String = selctedNodeTemp1.Text

            If colData.Count > 0 AndAlso colData.Contains(strKey) Then

                Dim collectionIdsStr As String = colData(strKey)
                If (collectionIdsStr.Length <> 0) Then
                    Dim collectionIds As String() = collectionIdsStr.Split(";")
                    Dim list As New List(Of Autodesk.Revit.DB.ElementId)()
                    Dim element As Autodesk.Revit.DB.Element = Nothing
                    For Each idStr In collectionIds
                        If idStr Is Nothing OrElse idStr.Length = 0 Then
                            Continue For
                        End If
                        element = doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(idStr)))
                        If (Not element Is Nothing AndAlso element.Id.IntegerValue <> -1) Then
                            list.Add(element.Id)
                        End If

                    Next
                    ' The zoom gets the raw id strings and resolves them itself; the selection
                    ' gets only the ids that still resolve.
                    ShowElementsCenterAndHighlight(uiDoc, collectionIds)
                    uiDoc.Selection.SetElementIds(list)
                End If


            End If

        End If
    End Sub

    ''' <summary>
    ''' Zooms the view that shows the active view to the combined extents of the listed elements,
    ''' padded on all sides.
    ''' </summary>
    Public Sub ShowElementsCenterAndHighlight(ByVal uiDoc As Autodesk.Revit.UI.UIDocument, ByVal strIds As String())

        If strIds Is Nothing OrElse strIds.Length = 0 Then
            Exit Sub
        End If

        ' Schedules have no model geometry to zoom to, so the user is asked to switch to a model
        ' view instead.
        If TypeOf uiDoc.ActiveView Is Autodesk.Revit.DB.ViewSchedule Then
            Dim dialog As New Autodesk.Revit.UI.TaskDialog("Error")
            dialog.MainInstruction = "定位构件需要激活模型视图"
            dialog.CommonButtons = Autodesk.Revit.UI.TaskDialogCommonButtons.Ok
            dialog.TitleAutoPrefix = False
            Dim dailogResult As Autodesk.Revit.UI.TaskDialogResult = dialog.Show()
            Exit Sub
        End If

        Try
            Dim doc As Autodesk.Revit.DB.Document = uiDoc.Document
            Dim uiViews As IList(Of Autodesk.Revit.UI.UIView) = uiDoc.GetOpenUIViews()
            If uiViews Is Nothing OrElse uiViews.Count = 0 Then Exit Sub
            'the move distance when set hightlight element at center
            Dim movePtDist As New Autodesk.Revit.DB.XYZ(5, 5, 5) '表视图中中心点向内偏移5英尺可保证更美观
            ' The open view that shows the active view is zoomed.
            Dim uiView As Autodesk.Revit.UI.UIView = uiViews(0)
            ' Falls back to the first open view when none matches the active view.
            For Each openView As Autodesk.Revit.UI.UIView In uiViews
                If openView.ViewId.Equals(doc.ActiveView.Id) Then
                    uiView = openView
                    Exit For
                End If
            Next
            Dim boundingBox As New Autodesk.Revit.DB.BoundingBoxXYZ()
            ' Extents start at opposite extremes so the first element box sets the bounds, and
            ' each later box can only widen them.
            Dim maxXGroup As Double = System.Double.MinValue
            Dim maxYGroup As Double = System.Double.MinValue
            Dim maxZGroup As Double = System.Double.MinValue
            Dim minXGroup As Double = System.Double.MaxValue
            Dim minYGroup As Double = System.Double.MaxValue
            Dim minZGroup As Double = System.Double.MaxValue
            Dim element As Autodesk.Revit.DB.Element = Nothing
            Dim elementBoundingBox As Autodesk.Revit.DB.BoundingBoxXYZ = Nothing
            For Each strId In strIds
                If strId Is Nothing OrElse strId.Length = 0 Then
                    Continue For
                End If
                element = doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(strId)))
                If (Not element Is Nothing AndAlso element.Id.IntegerValue <> -1) Then
                    ' Boxes are taken in the active view; elements without one there are left out
                    ' of the union.
                    elementBoundingBox = element.BoundingBox(doc.ActiveView())
                    If (Not elementBoundingBox Is Nothing) Then
                        maxXGroup = Math.Max(maxXGroup, elementBoundingBox.Max.X)
                        maxYGroup = Math.Max(maxYGroup, elementBoundingBox.Max.Y)
                        maxZGroup = Math.Max(maxZGroup, elementBoundingBox.Max.Z)
                        minXGroup = Math.Min(minXGroup, elementBoundingBox.Min.X)
                        minYGroup = Math.Min(minYGroup, elementBoundingBox.Min.Y)
                        minZGroup = Math.Min(minZGroup, elementBoundingBox.Min.Z)
                    End If
                End If
            Next
            boundingBox.Max = New Autodesk.Revit.DB.XYZ(maxXGroup, maxYGroup, maxZGroup)
            boundingBox.Min = New Autodesk.Revit.DB.XYZ(minXGroup, minYGroup, minZGroup)
            If (boundingBox Is Nothing) Then Exit Sub

            ' Pads by 5 units on each axis. For example, element boxes (0,0,0)-(10,2,3) and
            ' (4,-1,0)-(6,8,12) give the union (0,-1,0)-(10,8,12), which becomes
            ' (-5,-6,-5)-(15,13,17).
            boundingBox.Min -= movePtDist
            boundingBox.Max += movePtDist
            uiView.ZoomAndCenterRectangle(boundingBox.Min, boundingBox.Max)



        Catch ex As System.Exception
            ' Any exception during the zoom, such as a non-numeric id string failing CInt, ends in
            ' this message instead of propagating.
            Dim p As New Prompt()
            p.ShowComponentDeletedMessage()
        End Try
    End Sub

    Private Sub CalculationModelSettingFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Also clears the shared instance when the window is closed other than through btnClose.
        CalculationModelSettingFrm.s_from = Nothing
    End Sub

    Private Sub tvData_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvData.AfterSelect
        ' Remembered for btnDelete_Click, which reads the node at click time.
        selctedNode = e.Node
    End Sub
#End Region

End Class
