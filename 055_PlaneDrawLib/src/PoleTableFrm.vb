' Builds a preview of column detail drawings for a Revit document and places the chosen ones
' through an external event. On load, each defined drawing name is expanded into its column types.
' For each type, the distinct rebar layouts are rendered to bitmaps and cached in dic. A
' three-level tree (all / drawing / type) drives which cached bitmaps fill the grid, and
' SelectListObj holds that current selection. The two place buttons copy the selection, row count
' and check flag into the shared event handler, pick a point, and raise the event.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports FuncIxreVik
Imports GraphicsMathLib
Imports Newtonsoft.Json
Imports RebarEngine
Imports RebarFunc
Imports System.Text.RegularExpressions
Imports CxGeometryLib
Imports CXSolidClass

Public Class PoleTableFrm
    Public doc As Document
    Public EventHandler As New DrawPoleBmpEventHandlerClass
    ''' <summary>
    ''' Created once with the handler instance, so every Raise runs that same handler; its fields
    ''' must be set before Raise.
    ''' </summary>
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(EventHandler)
    Public app As Autodesk.Revit.ApplicationServices.Application
    ''' <summary>
    ''' Drawing name, then column type ElementId, then the distinct section layouts found for that
    ''' type within that drawing.
    ''' </summary>
    Public dic As New Dictionary(Of String, Dictionary(Of ElementId, List(Of PoleBmpDataClass)))
    ''' <summary>
    ''' Drawing names in load order; handed to the batch dialog in Button1_Click_1.
    ''' </summary>
    Public listPoleName As New List(Of String)
    Public commandData As ExternalCommandData
    Private Sub PoleTableFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PoleListTable.Appearance.FocusedCell.BackColor = System.Drawing.Color.DodgerBlue
        listPoleName = New List(Of String)
        Dim tablename As New Dictionary(Of String, List(Of DrawNameClass))
        PlanDrawPublicClass.GetDrawStteing(doc, "柱墙图", tablename)
        ' A single key holding an empty list means no drawing names are defined, so the form
        ' closes before building anything.
        If tablename.Count = 1 AndAlso tablename("柱墙图").Count = 0 Then
            MsgBox("请先进行图名定义", MsgBoxStyle.Information, "提示")
            Me.Close()
            Exit Sub
        End If
        '1.获取图名下的柱大样数据
        Dim dicAllBmp = PlanDrawPublicClass.GetAllPoleBmp(doc, app, tablename("柱墙图"))
        NewUserControlProjectGongJinag.DevOperatingClass.SetTreeListAppearance(PoleListTable)
        dic = New Dictionary(Of String, Dictionary(Of ElementId, List(Of PoleBmpDataClass)))
        ' Root node at level 0; FocusedNodeChanged treats level 0 as "show everything".
        Dim nodetop As DevExpress.XtraTreeList.Nodes.TreeListNode = PoleListTable.AppendNode(New Object() {"全部"}, -1)
        For Each item1 In tablename
            Dim drawList = item1.Value
            For Each item In drawList
                ' Per drawing name, records which type ids already got a tree node, so a type
                ' reached from several ids or layout groups is listed once.
                Dim structSet1 = New HashSet(Of ElementId)
                Dim nodeSec As DevExpress.XtraTreeList.Nodes.TreeListNode = PoleListTable.AppendNode(New Object() {item.DrawName}, nodetop)
                ' Maps the displayed type label to its type id; used only to build the sorted
                ' level-2 nodes below.
                Dim dicPole As New Dictionary(Of String, ElementId)(New PlanDrawPublicClass.MyDictionaryComparer)
                listPoleName.Add(item.DrawName)
                For Each id In item.ListId
                    ' Ids with no collected detail data are skipped entirely.
                    If Not dicAllBmp.ContainsKey(id) Then Continue For
                    Dim dicAllType As Dictionary(Of String, Dictionary(Of ElementId, Collection)) = dicAllBmp(id)
                    For Each item2 In dicAllType
                        For Each v In item2.Value
                            If Not structSet1.Contains(v.Key) Then
                                structSet1.Add(v.Key)
                                Dim elm As Element = doc.GetElement(v.Key)
                                Dim strType As String = elm.GetParameters("类型标记")(0).AsString()
                                ' Falls back to the element name when the type mark is empty, so
                                ' every node gets a label.
                                If strType = "" Then strType = elm.Name
                                dicPole.Add(strType, v.Key)
                            End If
                            '加载数据到dic
                            If Not dic.ContainsKey(item.DrawName) Then
                                dic.Add(item.DrawName, New Dictionary(Of ElementId, List(Of PoleBmpDataClass)))
                            End If
                            If Not dic(item.DrawName).ContainsKey(v.Key) Then
                                dic(item.DrawName).Add(v.Key, New List(Of PoleBmpDataClass))
                            End If
                            '获取具体数据
                            Dim pid As Integer = 0
                            If Not v.Value.Contains("pid") Then Continue For
                            ' Parsed through Double first, so a stored text such as "3.0" still
                            ' yields 3.
                            pid = CInt(CDbl(v.Value.Item("pid")))
                            Dim oLimb As New LimbGraphClass
                            oLimb.init(20)
                            Dim JMBJ As Integer = 0
                            ' JMBJ becomes 1 only when the stored value equals the literal on the
                            ' next line; missing or other values leave 0.
                            If v.Value.Contains("JMBJ") Then
                                If v.Value.Item("JMBJ").ToString = "是" Then
                                    JMBJ = 1
                                End If
                            End If
                            Dim jmObj1 As GraphicsBlock = Nothing
                            Dim dqxObjs As GraphicsBlock() = Nothing
                            Dim orderCj As New Dictionary(Of Integer, CJinfo)
                            Dim hoopDic As New Dictionary(Of Integer, List(Of HoopRebarInfo))
                            ' The graphics, longitudinal bar and hoop variables passed here are
                            ' what build the data object on the next line.
                            oLimb.GetPoleLimbGraphy(doc.GetElement(v.Key), pid, JMBJ, jmObj1, dqxObjs, orderCj, hoopDic)
                            Dim Objdata As PoleBmpDataClass = New PoleBmpDataClass(id, v.Key, v.Value, jmObj1, dqxObjs, orderCj, hoopDic)
                            ' Layouts identical to one already stored for this type are dropped,
                            ' so each type keeps only distinct layouts and only those get bitmaps.
                            If IsPoleSame(dic(item.DrawName).Item(v.Key), Objdata) Then Continue For
                            Drawbitmap(Objdata)
                            dic(item.DrawName).Item(v.Key).Add(Objdata)
                        Next
                    Next
                Next
                '根据名称排序
                For Each item4 In dicPole.OrderBy(Function(k) k.Key)
                    ' The type id is stored as the node tag; level-2 selection reads it back in
                    ' FocusedNodeChanged.
                    PoleListTable.AppendNode(New Object() {item4.Key}, nodeSec, item4.Value)      '第二层
                Next
            Next
        Next
        PoleListTable.OptionsView.ShowCheckBoxes = False
        CheckBox1.Checked = True
        PoleListTable.ExpandAll()
        ' Focuses the root and calls the handler directly so the grid shows all bitmaps right
        ' after loading.
        PoleListTable.FocusedNode = PoleListTable.Nodes(0)
        PoleListTable_FocusedNodeChanged(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Builds parallel arrays of shapes and pens: first the section outline in white, then one
    ''' small graphic per longitudinal bar and one entry per hoop, both yellow. With 8 bars and hoop
    ''' groups of 1 and 2 hoops, the arrays hold 1+8+3 = 12 entries. The shapes are drawn into a
    ''' 200x200 image, then copied onto a 210x230 image with the two caption texts underneath.
    ''' </summary>
    Public Sub Drawbitmap(ByRef obj As PoleBmpDataClass)
        Dim jmObj() As GraphicsBlock = Nothing
        Dim pen() As Pen = Nothing
        If jmObj Is Nothing Then
            ReDim jmObj(0)
            ReDim pen(0)
        End If
        ' Slot 0 always holds the outline, since the arrays were just sized to one element above.
        jmObj(jmObj.Length - 1) = obj.jmObj
        pen(pen.Length - 1) = New Pen(Brushes.White, 1)
        For Each item In obj.orderCjDic
            If jmObj Is Nothing Then
                ReDim jmObj(0)
                ReDim pen(0)
            Else
                ReDim Preserve jmObj(jmObj.Length)
                ReDim Preserve pen(pen.Length)
            End If
            ' Each bar is drawn from its point with size 10 rather than its own geometry.
            jmObj(jmObj.Length - 1) = LayerObjectClass.ConstructGraphy(item.Value.oPt, 10)
            pen(pen.Length - 1) = New Pen(Brushes.Yellow, 1)
        Next
        For Each item1 In obj.hoopDic
            For Each item2 In item1.Value
                If jmObj Is Nothing Then
                    ReDim jmObj(0)
                    ReDim pen(0)
                Else
                    ReDim Preserve jmObj(jmObj.Length)
                    ReDim Preserve pen(pen.Length)
                End If
                jmObj(jmObj.Length - 1) = item2.obj
                pen(pen.Length - 1) = New Pen(Brushes.Yellow, 1)
            Next
        Next
        Dim out As New DrawBitmap()
        Dim tmpbmp = New Bitmap(200, 200)
        out.DrawBmp(tmpbmp, jmObj, pen)
        ' Pens are disposed right after DrawBmp, once the 200x200 image is rendered.
        For Each p In pen
            If p IsNot Nothing Then p.Dispose()
        Next
        Dim TotalBmp = New Bitmap(210, 230)
        Using grap3 = Graphics.FromImage(TotalBmp), fnt As New Font("arial", 10)
            grap3.DrawImage(tmpbmp, New PointF(0, 0))
            Dim diif1 = grap3.MeasureString(obj.CjValue, fnt)
            Dim diff2 = grap3.MeasureString(obj.HoopValue, fnt)
            ' Centers each caption on x = 105, half the 210 width; for text 60 wide it starts at
            ' 75. The captions sit at y 190 and 210, below the 200-high drawing.
            grap3.DrawString(obj.CjValue, fnt, Brushes.Yellow, 105 - diif1.Width / 2, 190)
            grap3.DrawString(obj.HoopValue, fnt, Brushes.Yellow, 105 - diff2.Width / 2, 210)
        End Using
        tmpbmp.Dispose()
        obj.bmp = TotalBmp
    End Sub
    ''' <summary>
    ''' Lays the bitmaps out three per row, giving ceil(n/3) rows. With 7 items, i runs 0, 3, 6, so
    ''' the third row holds item 6 and two blank 200x200 bitmaps.
    ''' </summary>
    Public Sub Drawbitmap(ByVal listObj As List(Of PoleBmpDataClass))
        gridbmp.Rows.Clear()
        Dim rowindex As Integer = 0
        For i = 0 To listObj.Count - 1 Step 3
            gridbmp.Rows.Insert(rowindex, New Object() {})
            If i < listObj.Count Then
                gridbmp.Rows(rowindex).Cells(0).Value = listObj(i).bmp
            Else
                gridbmp.Rows(rowindex).Cells(0).Value = New Bitmap(200, 200)
            End If
            If (i + 1) < listObj.Count Then
                gridbmp.Rows(rowindex).Cells(1).Value = listObj(i + 1).bmp
            Else
                gridbmp.Rows(rowindex).Cells(1).Value = New Bitmap(200, 200)
            End If
            If (i + 2) < listObj.Count Then
                gridbmp.Rows(rowindex).Cells(2).Value = listObj(i + 2).bmp
            Else
                gridbmp.Rows(rowindex).Cells(2).Value = New Bitmap(200, 200)
            End If
            rowindex += 1
        Next
    End Sub
    ''' <summary>
    ''' Current selection shown in the grid; both place buttons read it, and Button1_Click_1
    ''' replaces it.
    ''' </summary>
    Dim SelectListObj As New List(Of PoleBmpDataClass)
    ''' <summary>
    ''' Level 0 gathers every layout, level 1 those of one drawing name, level 2 those of one type
    ''' (via the tag set at load). The result is then ordered by type name before drawing.
    ''' </summary>
    Private Sub PoleListTable_FocusedNodeChanged(sender As Object, e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles PoleListTable.FocusedNodeChanged
        SelectListObj = New List(Of PoleBmpDataClass)
        '根節點
        If PoleListTable.FocusedNode.Level = 0 Then
            '遍歷所有
            For Each item In dic
                For Each item2 In item.Value
                    SelectListObj.AddRange(item2.Value)
                Next
            Next
        ElseIf PoleListTable.FocusedNode.Level = 1 Then
            Dim name1 As String = PoleListTable.FocusedNode.GetValue(0).ToString()
            ' A drawing with no collected data clears the grid rather than showing the previous
            ' selection.
            If Not dic.ContainsKey(name1) Then
                gridbmp.Rows.Clear()
                Exit Sub
            End If
            For Each item2 In dic(name1)
                SelectListObj.AddRange(item2.Value)
            Next
        ElseIf PoleListTable.FocusedNode.Level = 2 Then
            If PoleListTable.FocusedNode.Tag Is Nothing Then Exit Sub
            Dim id As ElementId = PoleListTable.FocusedNode.Tag
            Dim poleName As String = PoleListTable.FocusedNode.ParentNode.GetValue(0).ToString()
            If Not dic.ContainsKey(poleName) Then Exit Sub
            If Not dic(poleName).ContainsKey(id) Then Exit Sub
            SelectListObj.AddRange(dic(poleName)(id))
        End If
        '根据柱类型名排序
        Dim dicsort As New Dictionary(Of String, PoleBmpDataClass)(New PlanDrawPublicClass.MyDictionaryComparer)
        For Each item In SelectListObj
            Dim ElmName = doc.GetElement(item.typeId).Name
            dicsort.Add(ElmName, item)
        Next
        ' Sorted on the type name keys, then copied back into SelectListObj so placement uses the
        ' same order as the grid.
        Dim ResultList1 = From k In dicsort Order By k.Key
        SelectListObj.Clear()
        For Each item In ResultList1
            SelectListObj.Add(item.Value)
        Next
        Drawbitmap(SelectListObj)
    End Sub
    ''' <summary>
    ''' Returns False as soon as any stored layout differs from obj in bar count, hoop group count,
    ''' bar keys, bar captions or bar points. It returns True only when obj matches every stored
    ''' layout. Hoops are compared by group count alone.
    ''' </summary>
    Public Function IsPoleSame(ByVal listData As List(Of PoleBmpDataClass), ByVal obj As PoleBmpDataClass) As Boolean
        ' An empty list means nothing to match, so the first layout of each type is always kept.
        If listData.Count = 0 Then Return False
        Dim jmObj As GraphicsBlock = obj.jmObj
        Dim dqxObj() As GraphicsBlock = obj.dqxObjs
        Dim dicOrderCj As Dictionary(Of Integer, CJinfo) = obj.orderCjDic
        Dim dicHoop As Dictionary(Of Integer, List(Of HoopRebarInfo)) = obj.hoopDic
        For i = 0 To listData.Count - 1
            Dim item = listData.Item(i)
            '判断
            If dicOrderCj.Count <> item.orderCjDic.Count Then Return False
            If dicHoop.Count <> item.hoopDic.Count Then Return False
            For Each item1 In dicOrderCj
                If Not item.orderCjDic.ContainsKey(item1.Key) Then Return False
                If item.orderCjDic(item1.Key).cjCaption.info <> item1.Value.cjCaption.info Then Return False
                If Not ComponentMath.IsSamePoint(item.orderCjDic(item1.Key).oPt, item1.Value.oPt) Then Return False
            Next
        Next
        Return True
    End Function


    Private Sub ExpandPole_Click(sender As Object, e As EventArgs) Handles ExpandPole.Click
        PoleListTable.ExpandAll()
    End Sub

    Private Sub ShrinkPole_Click(sender As Object, e As EventArgs) Handles ShrinkPole.Click
        PoleListTable.CollapseAll()
    End Sub

    Private Sub BtnPickPoint_Click_1(sender As Object, e As EventArgs) Handles BtnPickPoint.Click
        ' Placement is allowed only on a sheet, legend or drafting view.
        Dim Issheet As Boolean = TypeOf doc.ActiveView Is ViewSheet
        Dim IsFloor As Boolean = doc.ActiveView.ViewType = ViewType.Legend
        Dim Iselevation As Boolean = doc.ActiveView.ViewType = ViewType.DraftingView
        If Not Issheet AndAlso Not IsFloor And Not Iselevation Then
            MessageBox.Show("请切换到图例视图，视图比例要为1:25", "提示")
            Exit Sub
        End If
        If SelectListObj.Count = 0 Then
            MessageBox.Show("无数据，请重新选择", "提示")
            Exit Sub
        End If
        ' Minimized so the user can pick in the Revit window; restored whether or not the pick
        ' succeeds.
        Me.WindowState = FormWindowState.Minimized
        EventHandler.SelectListObj = SelectListObj
        ' A numeric row count is passed through. Otherwise the box is reset to 10 and the handler
        ' gets 10.
        If PtableRow.Text.ToString <> "" AndAlso IsNumeric(PtableRow.Text.ToString) Then EventHandler.RowCount = PtableRow.Text.ToString Else PtableRow.Text = 10 : EventHandler.RowCount = 10
        EventHandler.IsCheck = CheckBox1.Checked
        Dim ptxyz As XYZ = Nothing
        Try
            ptxyz = commandData.Application.ActiveUIDocument.Selection.PickPoint()
        Catch ex As Exception
            Me.WindowState = FormWindowState.Normal
            Exit Sub
        End Try
        EventHandler.ptxyz = ptxyz
        ' The document is set on the handler class itself, shared by all its instances, not on
        ' this handler instance.
        DrawPoleBmpEventHandlerClass.doc = doc
        Me.WindowState = FormWindowState.Normal
        ' The drawing runs later, when Revit calls the handler through the external event, not
        ' inside this click.
        m_ExEvent.Raise()
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Issheet As Boolean = TypeOf doc.ActiveView Is ViewSheet
        ' Unlike the single placement, this one also accepts floor plans and does not accept other
        ' view types besides the four checked here.
        Dim IsFloor As Boolean = doc.ActiveView.ViewType = ViewType.FloorPlan
        Dim Isstructural As Boolean = doc.ActiveView.ViewType = ViewType.Legend
        Dim Iselevation As Boolean = doc.ActiveView.ViewType = ViewType.DraftingView
        If Not Issheet AndAlso Not IsFloor AndAlso Not Isstructural And Not Iselevation Then
            MessageBox.Show("当前视图无法生成柱大样，请切换至平面视图", "提示")
            Exit Sub
        End If
        Me.WindowState = FormWindowState.Minimized
        Dim frm As New BatchCreateTable
        frm.listPoleName = listPoleName
        frm.doc = doc
        frm.IsPoleTable = True
        If PlanDrawPublicClass.IsFromOpen(frm) Then Exit Sub
        If Not frm.ShowDialog() = DialogResult.Cancel Then Exit Sub
        SelectListObj = New List(Of PoleBmpDataClass)
        ' Collects the layouts of every checked drawing name in the dialog; names without data are
        ' skipped.
        For Each item1 In frm.DrawingBatch.GetAllCheckedNodes
            If Not item1.Checked Then Continue For
            Dim name1 As String = item1.GetValue(0).ToString()
            If Not dic.ContainsKey(name1) Then Continue For
            For Each item In dic(name1)
                SelectListObj.AddRange(item.Value)
            Next
        Next
        EventHandler.SelectListObj = SelectListObj
        ' Without a valid number the handler keeps its previous RowCount, unlike the default of 10
        ' in the single placement.
        If PtableRow.Text IsNot Nothing AndAlso PtableRow.Text.ToString <> "" AndAlso IsNumeric(PtableRow.Text.ToString) Then EventHandler.RowCount = PtableRow.Text.ToString
        EventHandler.IsCheck = CheckBox1.Checked
        Dim ptxyz As XYZ = Nothing
        Try
            ptxyz = commandData.Application.ActiveUIDocument.Selection.PickPoint()
        Catch ex As Exception
            Me.WindowState = FormWindowState.Normal
            Exit Sub
        End Try
        EventHandler.ptxyz = ptxyz
        DrawPoleBmpEventHandlerClass.doc = doc
        Me.WindowState = FormWindowState.Normal
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Runs on MouseLeave. The pattern accepts only positive integers without leading zeros, so "0"
    ''' or "05" reset the box to 10, while an empty box is left as it is.
    ''' </summary>
    Private Sub PtableRow_Leave(sender As Object, e As EventArgs) Handles PtableRow.MouseLeave
        Dim rg1 As New Regex("^[1-9]\d*$")
        Dim Issuce As Boolean = rg1.IsMatch(PtableRow.Text)
        If Not Issuce And PtableRow.Text <> "" Then
            MessageBox.Show("请输入大于0的正整数", "提示")
            PtableRow.Text = "10"
        End If
    End Sub
End Class
