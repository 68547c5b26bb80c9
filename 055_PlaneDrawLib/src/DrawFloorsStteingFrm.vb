' Lets the user assign a drawing name to each floor of a Revit document, with one tab for each
' drawing category, and writes those names back to the floor elements. On load, the names already
' stored on each floor are read and grouped into rows of DrawNameClass per category. A single grid
' is moved into whichever tab is selected and bound to that category's rows. A tree of floor
' numbers shows the floors checked for the focused row. Checking floors rebuilds the row's floor
' list and generates a name from it. BtnOk clears every category property on every floor and
' rewrites them inside one transaction.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList.Nodes
Imports RevitLibIxreVik

Public Class DrawFloorsStteingFrm
    Public doc As Document
    ''' <summary>
    ''' Keyed by floor number, so AddTlfloor adds only one tree node per number even if several
    ''' levels share a number; AddTlfloor replaces it on every rebuild.
    ''' </summary>
    Dim FloorCol As Collection = New Collection()
    Private existingLevels As List(Of FloorDefinition) = New List(Of FloorDefinition)()
    ''' <summary>
    ''' Maps each category key in listname to its grid rows; each row holds a drawing name plus the
    ''' comma-joined floor numbers it covers.
    ''' </summary>
    Private drawNameStteingDic As Dictionary(Of String, List(Of DrawNameClass)) = New Dictionary(Of String, List(Of DrawNameClass))()
    ''' <summary>
    ''' These strings are both the tab keys (matched against each tab's Tag) and the property names
    ''' read from and written to the floor elements.
    ''' </summary>
    Public listname As List(Of String) = New List(Of String) From {"柱墙图", "梁图", "板图", "门窗图", "独立基础图", "基础梁图", "底板图"}
    Private Sub DrawFloorsStteingFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        NewUserControlProjectLorleRel.DevOperatingClass.SetGridViewAppearance(GridView1)
        NewUserControlProjectLorleRel.DevOperatingClass.SetTreeListAppearance(TreeList1)
        ' existingLevels must be loaded before GetDrawStteing runs, because it iterates these
        ' floors.
        existingLevels = RevitDBOClass.GetRevitFloor(doc)
        TabControl1.Dock = DockStyle.Fill
        For Each item In listname
            ' The empty list is added before GetDrawStteing because that method indexes the
            ' dictionary by key.
            drawNameStteingDic.Add(item, New List(Of DrawNameClass))
            GetDrawStteing(item)
        Next
        ' The handler is called directly so the initially selected tab gets the grid and its data
        ' without waiting for a selection change.
        TabControl1_SelectedIndexChanged(Nothing, Nothing)
        TreeList1.ExpandAll()
    End Sub
    ''' <summary>
    ''' Groups floors by the value of property key; for example, floors 1 and 2 both holding "X"
    ''' become one row with FloorStr "1,2" and two ids in ListId. Floors with an empty value get no
    ''' row.
    ''' </summary>
    Private Sub GetDrawStteing(key As String)
        Dim propertyValue As String
        ' The loop stops at Count - 2, so the last entry of existingLevels is never read here;
        ' AddTlfloor skips it the same way.
        For i As Integer = 0 To existingLevels.Count - 2
            Dim element = doc.GetElement(existingLevels(i).mElementId)
            propertyValue = RevitDBOClass.GetPropertyValue(element, key, doc)
            If propertyValue = "" Then Continue For
            Dim listdraw = drawNameStteingDic(key)
            If listdraw.Count > 0 Then
                Dim ts As Boolean = False
                For Each draw In listdraw
                    If draw.DrawName = propertyValue Then
                        draw.FloorStr &= "," & existingLevels(i).Number
                        draw.ListId.Add(existingLevels(i).mElementId)
                        ts = True
                    End If
                Next
                ' When an existing row matched, the floor was merged into it, so no new row is
                ' created.
                If ts Then Continue For
            End If
            Dim dr = New DrawNameClass()
            dr.ListId.Add(existingLevels(i).mElementId)
            dr.DrawName = propertyValue
            dr.FloorStr = existingLevels(i).Number
            drawNameStteingDic(key).Add(dr)
        Next
    End Sub
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Tabs whose Tag is not a category key leave the grid and tree untouched.
        If Not drawNameStteingDic.ContainsKey(TabControl1.SelectedTab.Tag.ToString()) Then
            Exit Sub
        End If
        ' Only one GridControl exists, so it is moved into the selected tab each time the tab
        ' changes.
        TabControl1.SelectedTab.Controls.Clear()
        TabControl1.SelectedTab.Controls.Add(GridControl1)
        GridControl1.Dock = DockStyle.Fill
        Dim draws As List(Of DrawNameClass) = drawNameStteingDic(TabControl1.SelectedTab.Tag.ToString())
        ' A blank row is added to an empty category so the grid has a focused row for CreateName
        ' to write into.
        If draws.Count = 0 Then
            draws.Add(New DrawNameClass())
        End If
        GridControl1.DataSource = draws
        ' Rebuilds the floor tree for the newly bound rows, since focus changes may not raise the
        ' event on rebinding.
        GridView1_FocusedRowChanged(Nothing, Nothing)
    End Sub

    Private Sub GridView1_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        AddTlfloor()
    End Sub

    ''' <summary>
    ''' Rebuilds the tree so that it offers only floors not yet claimed by another row of this tab.
    ''' Floors of the focused row are also offered, and they start checked.
    ''' </summary>
    Private Sub AddTlfloor()
        TreeList1.Nodes.Clear()
        ' floorList collects every floor used by any row of the current tab.
        Dim floorList As HashSet(Of String) = New HashSet(Of String)()
        For Each dr In drawNameStteingDic(TabControl1.SelectedTab.Tag.ToString())
            Dim floorStrs As List(Of String) = dr.FloorStr.Split(",").ToList()
            For Each item In floorStrs
                floorList.Add(item)
            Next
        Next
        Dim selFloor As List(Of String) = New List(Of String)()
        Dim currentDr As DrawNameClass = GridView1.GetRow(GridView1.FocusedRowHandle)
        If currentDr IsNot Nothing Then
            selFloor = currentDr.FloorStr.Split(",").ToList()
        End If
        FloorCol = New Collection()
        ' All floor nodes hang under this single root node; CreateName and BtnDel read the floors
        ' from its children.
        Dim tag As TreeListNode = TreeList1.AppendNode(New Object() {"楼层编号"}, -1)
        For i As Integer = 0 To existingLevels.Count - 2
            If FloorCol.Contains(existingLevels(i).Number) Then
                Continue For
            End If
            ' Skips floors that belong to other rows, so a floor can be checked in only one row
            ' per tab.
            If floorList.Contains(existingLevels(i).Number) AndAlso Not selFloor.Contains(existingLevels(i).Number) Then
                Continue For
            End If

            FloorCol.Add(existingLevels(i).Number, existingLevels(i).Number)
            ' The floor number is stored as the node Tag, which CreateName and CreateAllFLoor read
            ' back.
            Dim node As TreeListNode = TreeList1.AppendNode(New Object() {existingLevels(i).Number}, tag, existingLevels(i).Number)
            If selFloor.Contains(existingLevels(i).Number) Then
                node.Checked = True
            End If
        Next
        TreeList1.ExpandAll()
    End Sub

    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        NewUserControlProjectLorleRel.DevOperatingClass.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        NewUserControlProjectLorleRel.DevOperatingClass.SetCheckedParentNodes(e.Node, e.Node.CheckState)
        ' With several nodes selected, one check click applies the same state to all of them.
        Dim xx = TreeList1.Selection
        If xx.Count > 1 Then
            For Each item In xx
                item.Checked = Not e.Node.CheckState = 0
            Next
        End If
        ' After any check change, the focused row's floor list and name are regenerated and the
        ' grid is refreshed to show them.
        CreateName()
        GridView1.RefreshData()
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        If Not drawNameStteingDic.ContainsKey(TabControl1.SelectedTab.Tag.ToString()) Then
            Exit Sub
        End If
        Dim flagCanAdd As Boolean = True
        ' 创建一行待选择的楼层参数。
        For Each firstLevelNode As TreeListNode In TreeList1.Nodes
            For Each secondLevelNode As TreeListNode In firstLevelNode.Nodes
                If secondLevelNode.Checked Then
                    flagCanAdd = True
                    Exit For
                End If
            Next
        Next

        If flagCanAdd Or drawNameStteingDic(TabControl1.SelectedTab.Tag.ToString()).Count = 0 Then

            drawNameStteingDic(TabControl1.SelectedTab.Tag.ToString()).Add(New DrawNameClass())
            GridView1.RefreshData()
        End If
        ' Moves focus to the last row, which is the new row when one was added.
        GridView1.FocusedRowHandle = GridView1.RowCount - 1
    End Sub

    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles BtnDel.Click
        If Not drawNameStteingDic.ContainsKey(TabControl1.SelectedTab.Tag.ToString()) Then
            Exit Sub
        End If
        ' Removes the row at the focused handle, which matches the list index because the list is
        ' bound directly as the data source.
        drawNameStteingDic(TabControl1.SelectedTab.Tag.ToString()).RemoveAt(GridView1.FocusedRowHandle)
        If drawNameStteingDic(TabControl1.SelectedTab.Tag.ToString()).Count = 0 Then
            ' The category keeps at least one blank row, and the tree checks are cleared to match.
            drawNameStteingDic(TabControl1.SelectedTab.Tag.ToString()).Add(New DrawNameClass())
            GridView1.RefreshData()
            For Each node As TreeListNode In TreeList1.Nodes(0).Nodes
                node.Checked = False
            Next
        Else
            AddTlfloor()
            Dim f = False
            ' If the removed row was the last one, the old handle now equals RowCount, so focus is
            ' moved to the new last row after refresh.
            If GridView1.FocusedRowHandle = GridView1.RowCount Then
                f = True
            End If
            GridView1.RefreshData()
            If f Then GridView1.FocusedRowHandle = GridView1.RowCount - 1
        End If
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        ' Maps each floor number to its element id. The first level with a given number wins, and
        ' unlike the other loops every level is included.
        Dim exitFloors As Dictionary(Of String, ElementId) = New Dictionary(Of String, ElementId)()
        For i As Integer = 0 To existingLevels.Count - 1
            If Not exitFloors.ContainsKey(existingLevels(i).Number) Then
                exitFloors.Add(existingLevels(i).Number, existingLevels(i).mElementId)
            End If
        Next
        Dim trans = New Transaction(doc, "Eventhing")
        Try
            trans.Start()
            ' Levels are fetched again inside the transaction, so this loop uses fresh data rather
            ' than the field of the same name.
            Dim existingLevels = RevitDBOClass.GetRevitFloor(doc)
            For Each item In existingLevels
                For Each str As String In listname
                    ' Every category property is first cleared on every floor, so floors removed
                    ' from all rows end up with an empty name.
                    RevitDBOClass.SetPropertyValue(doc.GetElement(item.mElementId), str, "", doc)
                Next
                Dim proList = RevitDBOClass.GetProperties(doc.GetElement(item.mElementId))
                If proList.Count = 0 Then
                    ' Floors with no properties are given an entity property before names are
                    ' written to them.
                    RevitDBOClass.AddProperty(doc.GetElement(item.mElementId), RevitDBOClass.GetEntity(CType(67, EntityClassNameEnum).ToString(), doc, Nothing, ""))
                End If
            Next
            For Each draw In drawNameStteingDic
                Dim settingStr = draw.Key
                For Each dr In draw.Value
                    If dr.FloorStr = "" Then
                        Continue For
                    End If
                    Dim f = dr.FloorStr.Split(",").ToList()
                    For Each item In f
                        ' Floor numbers with no matching level are silently skipped.
                        If Not exitFloors.ContainsKey(item) Then
                            Continue For
                        End If
                        Dim fark = exitFloors(item)
                        Dim flr = doc.GetElement(fark)
                        RevitDBOClass.SetPropertyValue(flr, settingStr, dr.DrawName, doc)
                    Next
                Next
            Next
            trans.Commit()
        Catch ex As Exception
            ' Any failure rolls back all property changes; the form closes whether or not the
            ' commit succeeded.
            trans.RollBack()
        End Try
        Close()
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Close()
    End Sub

    Private Sub BtnAll_Click(sender As Object, e As EventArgs) Handles BtnAll.Click
        TreeList1.CheckAll()
        CreateName()
        GridView1.RefreshData()
    End Sub

    Private Sub BtnClear_Click(sender As Object, e As EventArgs) Handles BtnClear.Click
        TreeList1.UncheckAll()
        CreateName()
        GridView1.RefreshData()
    End Sub

    ''' <summary>
    ''' Turns the checked floor nodes into the focused row's FloorStr and generates its DrawName.
    ''' Several floors produce range text, while a single floor or none goes through the
    ''' single-floor naming path.
    ''' </summary>
    Private Sub CreateName()
        Dim selName As String = ""
        For Each firstLevelNode As TreeListNode In TreeList1.Nodes
            For Each secondLevelNode As TreeListNode In firstLevelNode.Nodes
                If secondLevelNode.Checked Then
                    selName += secondLevelNode.Tag & ","
                End If
            Next
        Next
        selName = selName.TrimStart(",").TrimEnd(",")

        Dim currentDr As DrawNameClass = GridView1.GetFocusedRow()
        If currentDr Is Nothing Then
            ' If nothing is focused, a blank row is added and the grid refreshed, so the following
            ' GetFocusedRow returns that row.
            drawNameStteingDic(TabControl1.SelectedTab.Tag.ToString()).Add(New DrawNameClass())
            GridView1.RefreshData()
        End If
        currentDr = GridView1.GetFocusedRow
        currentDr.FloorStr = selName
        If selName.Contains(",") Then
            Dim selFloors = selName.Split(",").ToList()
            Dim selFloorsInts = New List(Of Integer)()
            ' The strings are converted to integers here; the later arithmetic compares the string
            ' values through implicit conversion.
            For Each item In selFloors
                selFloorsInts.Add(item)
            Next
            Dim drawName As String = ""
            Dim flag As Boolean = False
            ' On the beam and slab tabs each floor number is shifted up by one before naming (see
            ' ReturnName).
            If TabControl1.SelectedTab.Tag = "梁图" OrElse TabControl1.SelectedTab.Tag = "板图" Then
                flag = True
            End If
            ' Collapses runs of consecutive floors into "A～B" ranges; -1 followed by 1 also counts
            ' as consecutive because there is no floor zero. For "1,2,3,5", the run 1..3 is
            ' emitted when 3 is followed by 5, and 5 is then named on its own, giving
            ' ReturnName(1)～ReturnName(3),ReturnName(5).
            For i As Integer = 0 To selFloorsInts.Count - 1
                If i = selFloorsInts.Count - 1 Then
                    drawName += ReturnName(selFloors(i), flag)

                    Continue For
                End If
                If Math.Abs(selFloors(i) - selFloors(i + 1)) = 1 Or selFloors(i) = -1 And selFloors(i + 1) = 1 Then
                    Dim tag = selFloors(i)
                    Dim alltag As List(Of Integer) = New List(Of Integer)()
                    alltag.Add(selFloors(i))
                    While Math.Abs(selFloors(i) - selFloors(i + 1)) = 1 Or selFloors(i) = -1 And selFloors(i + 1) = 1
                        alltag.Add(selFloors(i + 1))
                        i += 1
                        ' When a run reaches the final floor, the range is emitted and the jump to
                        ' ce ends the loop, because i is already the last index.
                        If i = selFloors.Count - 1 Then
                            drawName += ReturnName(alltag(0), flag) + "～" + ReturnName(alltag(alltag.Count - 1), flag) + ","
                            GoTo ce
                        Else
                            ' A range is emitted as soon as the next pair is not consecutive; the
                            ' While condition then fails and the outer loop resumes after the run.
                            If Math.Abs(selFloors(i) - selFloors(i + 1)) <> 1 And Not (selFloors(i) = -1 And selFloors(i + 1) = 1) Then
                                drawName += ReturnName(alltag(0), flag) + "～" + ReturnName(alltag(alltag.Count - 1), flag) + ","
                            End If
                        End If
                    End While
                Else
                    If i = selFloors.Count - 1 Then Continue For
                    drawName += ReturnName(selFloors(i), flag) + ","
                End If
ce:
            Next
            drawName = drawName.TrimEnd(",")
            If TabControl1.SelectedTab.Tag = "梁图" Then
                currentDr.DrawName = drawName + "梁配筋平面图"
            ElseIf TabControl1.SelectedTab.Tag = "板图" Then
                currentDr.DrawName = drawName + "结构平面图"
            ElseIf TabControl1.SelectedTab.Tag = "柱墙图" Then
                currentDr.DrawName = drawName + "柱、墙平面施工图"
            ElseIf TabControl1.SelectedTab.Tag = "独立基础图" Then
                currentDr.DrawName = drawName + "独立基础图"
            ElseIf TabControl1.SelectedTab.Tag = "基础梁图" Then
                currentDr.DrawName = drawName + "基础梁图"
            ElseIf TabControl1.SelectedTab.Tag = "底板图" Then
                currentDr.DrawName = drawName + "底板图"
            Else
                currentDr.DrawName = drawName + "平面图"
            End If

        Else
            ' For a single floor on the beam or slab tab, the number is shifted up by one, and a
            ' result of 0 (floor -1) becomes the first-floor text. Positive and negative results
            ' go to ReturnStr, with the sign passed as the flag.
            If TabControl1.SelectedTab.Tag = "梁图" OrElse TabControl1.SelectedTab.Tag = "板图" Then
                Dim intstr As String = ""
                If selName <> "" Then
                    intstr = (CInt(selName) + 1).ToString()
                    Dim ch = intstr.ToArray()
                    If CInt(intstr) > 0 Then
                        intstr = MethodPublicClass.ReturnStr(ch, False)
                    Else
                        If CInt(intstr) = 0 Then
                            intstr = "首"
                        Else

                            intstr = MethodPublicClass.ReturnStr(ch, True)
                        End If
                    End If
                Else
                    intstr = ""
                End If
                If TabControl1.SelectedTab.Tag = "梁图" Then
                    currentDr.DrawName = intstr + "梁配筋平面图"
                End If
                If TabControl1.SelectedTab.Tag = "板图" Then
                    currentDr.DrawName = intstr + "结构平面图"
                End If
                ' Returns early so the beam and slab names are not overwritten by SetdrawName.
                Exit Sub
            End If
            SetdrawName(TabControl1.SelectedTab.Tag, selName, currentDr)
        End If
    End Sub

    ''' <summary>
    ''' Converts a floor number to display text through ReturnStr, passing True when the number is
    ''' negative. With isBeamOrBan the number is raised by one, and a result of 0 is forced to 1, so
    ''' -1 becomes 1 here instead of the first-floor text.
    ''' </summary>
    Private Function ReturnName(v As String, Optional isBeamOrBan As Boolean = False)
        Dim intstr As String = ""
        Dim linestr As String = ""
        If isBeamOrBan Then
            v = CInt(v) + 1
            If v = "0" Then v = 1
        End If
        Dim ch = v.ToArray()
        Dim f As Boolean = False
        If CDbl(v) < 0 Then
            f = True
        Else
            f = False
        End If
        intstr = MethodPublicClass.ReturnStr(ch, f)
        Return intstr
    End Function

    ''' <summary>
    ''' Names a row that covers at most one floor on the non-beam tabs. Floor 0 gives the
    ''' first-floor text and an empty value gives no prefix. Each tab has its own suffix; a tab not
    ''' listed leaves DrawName unchanged.
    ''' </summary>
    Private Sub SetdrawName(text As String, value As String, r As DrawNameClass)
        Dim ch = value.ToArray()
        Dim intstr = ""
        If value <> "" Then
            If CInt(value) > 0 Then
                intstr = MethodPublicClass.ReturnStr(ch, False)
            Else
                If CInt(value) = 0 Then
                    intstr = "首层"
                Else

                    intstr = MethodPublicClass.ReturnStr(ch, True)
                End If
            End If
        Else
            intstr = ""
        End If

        Select Case text
            Case "柱墙图"
                r.DrawName = intstr + "柱、墙平面施工图"
            Case "板图"
                r.DrawName = intstr + "结构平面图"
            Case "独立基础图"
                r.DrawName = intstr + "基础平面布置图"
            Case "基础梁图"
                r.DrawName = intstr + "基础梁配筋平面图"
            Case "底板图"
                r.DrawName = intstr + "底板结构平面布置图"
            Case "门窗图"
                r.DrawName = intstr + "平面图"
        End Select
    End Sub

    Private Sub TreeList1_FocusedNodeChanged(sender As Object, e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles TreeList1.FocusedNodeChanged

    End Sub

    ''' <summary>
    ''' Creates one row per unchecked floor, so each floor gets its own drawing. A new row is added
    ''' only when the focused row already has floors, so an initial blank row is reused. Only the
    ''' first root node is processed because of the Exit For.
    ''' </summary>
    Private Sub CreateAllFLoor_Click(sender As Object, e As EventArgs) Handles CreateAllFLoor.Click
        For Each item As TreeListNode In TreeList1.Nodes
            For Each cItem As TreeListNode In item.Nodes.Cast(Of TreeListNode)().ToList()
                If Not cItem.Checked Then
                    Dim xdr As DrawNameClass = GridView1.GetFocusedRow()
                    If xdr.FloorStr <> "" Then
                        drawNameStteingDic(TabControl1.SelectedTab.Tag.ToString()).Add(New DrawNameClass())
                        GridView1.RefreshData()
                        GridView1.FocusedRowHandle = GridView1.RowCount - 1
                    End If
                    CreateCorrName(cItem.Tag.ToString())
                    ' The node is checked after naming so the floor shows as taken.
                    cItem.Checked = True
                End If
            Next
            GridView1.FocusedRowHandle = 0
            GridView1.RefreshData()
            Exit For
        Next
    End Sub
    ''' <summary>
    ''' Sets the focused row to a single floor and names it. On the beam and slab tabs the number is
    ''' shifted up by one first, so floor -1 becomes 0 and gets the first-floor text. Negative
    ''' results go through ReturnName without the shift flag, so they are not shifted twice.
    ''' </summary>
    Private Sub CreateCorrName(tag As String)
        Dim currentDr As DrawNameClass = GridView1.GetFocusedRow()
        currentDr.FloorStr = tag
        If TabControl1.SelectedTab.Tag = "梁图" OrElse TabControl1.SelectedTab.Tag = "板图" Then
            tag = (CInt(tag) + 1).ToString()
        End If
        Dim ch = tag.ToArray()
        Dim intstr = ""
        If CInt(tag) > 0 Then
            intstr = MethodPublicClass.ReturnStr(ch, False)
        Else
            If CInt(tag) = 0 Then
                intstr = "首层"
            Else
                intstr = ReturnName(tag)

            End If
        End If
        Select Case TabControl1.SelectedTab.Tag
            Case "柱墙图"
                currentDr.DrawName = (intstr + "柱、墙平面施工图")
            Case "板图"
                currentDr.DrawName = (intstr + "结构平面图")
            Case "独立基础图"
                currentDr.DrawName = (intstr + "基础平面布置图")
            Case "基础梁图"
                currentDr.DrawName = (intstr + "基础梁配筋平面图")
            Case "底板图"
                currentDr.DrawName = (intstr + "底板结构平面布置图")
            Case "门窗图"
                currentDr.DrawName = (intstr + "平面图")
            Case "梁图"
                currentDr.DrawName = (intstr + "梁配筋平面图")
        End Select
    End Sub

    Private Sub DeleteAll_Click(sender As Object, e As EventArgs) Handles DeleteAll.Click
        If Not drawNameStteingDic.ContainsKey(TabControl1.SelectedTab.Tag.ToString()) Then
            Exit Sub
        End If
        ' Rows are removed from the end backwards so that the remaining indexes stay valid while
        ' removing.
        For i As Integer = GridView1.RowCount - 1 To 0 Step -1
            drawNameStteingDic(TabControl1.SelectedTab.Tag.ToString()).RemoveAt(i)
        Next
        If drawNameStteingDic(TabControl1.SelectedTab.Tag.ToString()).Count = 0 Then
            ' As in BtnDel, an emptied category gets one blank row, and the rebuilt tree is left
            ' fully unchecked.
            drawNameStteingDic(TabControl1.SelectedTab.Tag.ToString()).Add(New DrawNameClass())
            GridView1.RefreshData()
            AddTlfloor()
            For Each node As TreeListNode In TreeList1.Nodes(0).Nodes
                node.Checked = False
            Next
        Else
            GridView1.RefreshData()
        End If
    End Sub

End Class
