' Provides a tree-checklist dialog for picking drawings for one table type and passes the chosen
' rows to a Revit external event handler. On load, the names in listPoleName fill the tree under a
' single root node; outside the pole-table mode, only names that match a plan view are shown. On
' confirm, the checked names choose entries from the per-drawing dictionaries, which are then
' given to m_Handler before m_ExEvent is raised. The caller must set doc, listPoleName,
' getTypeName, the dictionaries and m_ExEvent before the form loads or the button is clicked.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik

Public Class BatchCreateTable
    Public listPoleName As List(Of String)
    Public listPoleName_Beam As List(Of String)
    ''' <summary>
    ''' Its fields are filled on each confirm, and it does the drawing when m_ExEvent fires.
    ''' </summary>
    Public m_Handler As New DrawTABLE
    ''' <summary>
    ''' Stays Nothing unless the caller assigns it; SelectPoint_Click raises it without checking.
    ''' </summary>
    Public m_ExEvent As ExternalEvent = Nothing
    Public commandData As ExternalCommandData
    ''' <summary>
    ''' Passed through unchanged to the handler.
    ''' </summary>
    Public getRow As Integer
    Public app As Autodesk.Revit.ApplicationServices.Application
    Public drawNameSettingDic As New Dictionary(Of String, List(Of DrawNameClass))
    Public doc As Document
    ''' <summary>
    ''' True lists every name in listPoleName; False keeps only the names of plan views in doc.
    ''' </summary>
    Public IsPoleTable As Boolean = False

    Public getTypeName As String    '获取点击按钮中的类型
    ''' <summary>
    ''' Keyed by drawing name; on confirm, only rows with IsTable set are passed on.
    ''' </summary>
    Public colInfo As Dictionary(Of String, List(Of ColDataClass))
    Public wallInfo As Dictionary(Of String, List(Of WallNameClass))
    Public beamInfo As Dictionary(Of String, List(Of BeamNameClass))
    Public MCDInfo As Dictionary(Of String, List(Of MCDNameClass))

    Public isWhichForm As Integer   '1柱 2墙 3梁 4门窗

    Private Sub BatchCreateTable_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim nodeSelect As DevExpress.XtraTreeList.Nodes.TreeListNode
        ' 加载根节点 
        nodeSelect = DrawingBatch.AppendNode(New Object() {"图纸视图选择"}, -1)


        '获取所有的平面视图
        Dim filter = New Autodesk.Revit.DB.FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.ViewPlan))
        ' With no names, the tree keeps only its root and is left collapsed.
        If listPoleName.Count = 0 Then Exit Sub
        If IsPoleTable Then '柱表类型
            For i As Integer = 0 To listPoleName.Count - 1
                Dim poleName = listPoleName(i)
                DrawingBatch.AppendNode(New Object() {listPoleName(i)}, nodeSelect)
            Next
        Else
            For i As Integer = 0 To listPoleName.Count - 1
                Dim viewName As String = listPoleName(i)
                ' These entries are table-type or summary labels rather than drawings, so they are
                ' never offered as choices.
                If viewName = "全部" Then
                    Continue For
                End If

                If viewName = "柱表" Then
                    Continue For
                End If

                If viewName = "砼墙表" Then
                    Continue For
                End If

                If viewName = "连梁表" Then
                    Continue For
                End If

                If viewName = "门窗表" Then
                    Continue For
                End If

                ' Exact, case-sensitive match against plan view names; a name with no matching
                ' ViewPlan is dropped silently.
                Dim r = filter.FirstOrDefault(Function(v) v.Name.Equals(viewName))
                If r IsNot Nothing Then
                    DrawingBatch.AppendNode(New Object() {listPoleName(i)}, nodeSelect)
                End If
            Next
        End If

        DrawingBatch.ExpandAll()
    End Sub

    Private Sub BcClose_Click(sender As Object, e As EventArgs) Handles BcClose.Click
        Me.Close()
        ' Brings the parent "CreateTable" window back to normal size after this dialog closes.
        RestoreFatherForms()
    End Sub

    Private Sub DrawingBatch_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles DrawingBatch.AfterCheckNode
        ' Hands the node's new check state to the helpers for its child nodes and its parent
        ' nodes, so the tree stays consistent.
        NewUserControlProjectLorleRel.DevOperatingClass.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        NewUserControlProjectLorleRel.DevOperatingClass.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    Private Sub SelectPoint_Click(sender As Object, e As EventArgs) Handles SelectPoint.Click
        Dim listSelected As New List(Of String)


        ' Only second-level nodes are read, so ticking just the root contributes nothing by
        ' itself.
        For Each pn As DevExpress.XtraTreeList.Nodes.TreeListNode In Me.DrawingBatch.Nodes
            For Each pt As DevExpress.XtraTreeList.Nodes.TreeListNode In pn.Nodes
                If pt.Checked = True Then
                    listSelected.Add(pt.GetValue(0).ToString)
                End If
            Next
        Next

        ' With nothing ticked, the dialog stays open so the user can choose again.
        If listSelected.Count = 0 Then
            MessageBox.Show("请选择需要布置的图纸", "提示")
            Exit Sub
        End If

        Me.Close()


        Dim iCol As Integer = 0
        ' An empty type name closes the dialog without raising any event.
        If getTypeName <> "" Then
            Dim selectInfo As New Dictionary(Of String, List(Of ColDataClass))
            Dim selectInfoW As New Dictionary(Of String, List(Of WallNameClass))
            Dim selectInfoB As New Dictionary(Of String, List(Of BeamNameClass))
            Dim selectInfoM As New Dictionary(Of String, List(Of MCDNameClass))

            ' For example, with "柱表" and ticked A (3 IsTable rows) and B (none), selectInfo ends
            ' as A→3, B→0, one warning is shown at B, and the event is raised twice.
            For Each st As String In listSelected
                If getTypeName = "柱表" Then
                    For Each key As String In colInfo.Keys
                        If st = key Then
                            selectInfo.Add(st, colInfo(key).Where(Function(x) x.IsTable = True).ToList)
                        End If
                    Next

                    If iCol = 0 Then
                        ' A ticked drawing without rows of this kind has no key and counts as
                        ' empty. iCol limits the empty-table warning to one per click, even when
                        ' several views are empty.
                        If Not selectInfo.ContainsKey(st) OrElse selectInfo.Item(st).Count = 0 Then
                            MsgBox("存在无数据表格！", vbInformation, "提示")
                            iCol += 1
                        End If
                    End If
                ElseIf getTypeName = "砼墙表" Then
                    For Each key As String In wallInfo.Keys
                        If st = key Then
                            selectInfoW.Add(st, wallInfo(key).Where(Function(x) x.IsTable = True).ToList)
                        End If
                    Next
                    If iCol = 0 Then
                        If Not selectInfoW.ContainsKey(st) OrElse selectInfoW.Item(st).Count = 0 Then
                            MsgBox("存在无数据表格！", vbInformation, "提示")
                            iCol += 1
                        End If
                    End If
                ElseIf getTypeName = "连梁表" Then
                    For Each key As String In beamInfo.Keys
                        If st = key Then
                            selectInfoB.Add(st, beamInfo(key).Where(Function(x) x.IsTable = True).ToList)
                        End If
                    Next
                    If iCol = 0 Then
                        If Not selectInfoB.ContainsKey(st) OrElse selectInfoB.Item(st).Count = 0 Then
                            MsgBox("存在无数据表格！", vbInformation, "提示")
                            iCol += 1
                        End If
                    End If
                End If


                ' The handler receives the same dictionary objects on each pass, and these keep
                ' growing as later names are added. Raise only queues the request; Revit runs the
                ' handler later.
                m_Handler.doc = doc
                m_Handler.getInfo = selectInfo
                m_Handler.getInfo1 = selectInfoW
                m_Handler.getInfo2 = selectInfoB
                m_Handler.getRow = getRow
                ' False marks this as a batch run rather than a single table.
                m_Handler.isSingle = False
                m_Handler.gettypeName = getTypeName
                m_ExEvent.Raise()
            Next

        End If

    End Sub

    ''' <summary>
    ''' Shared, so it can be called without an instance. It restores only the first open form named
    ''' "CreateTable" and leaves every other form as it is.
    ''' </summary>
    Public Shared Sub RestoreFatherForms()
        For Each f As System.Windows.Forms.Form In Application.OpenForms '应用程序激活窗口关闭
            If f.Name = "CreateTable" Then
                f.WindowState = FormWindowState.Normal
                Exit For
            End If
        Next
    End Sub
End Class
