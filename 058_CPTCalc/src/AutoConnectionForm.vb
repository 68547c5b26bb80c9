' Presents a dialog with two check-box trees: one of component classes read from the TempCaption
' table, and one of the document's floors. It then runs automatic node connection on the checked
' floors. Load builds both trees. OK requires at least one checked floor and one checked
' component, copies the checked component captions into the shared lists, and connects floor by
' floor inside a single Revit transaction before opening the connection log. InitFloor fills the
' floor-number and level-id collections that Connect later reads, so InitFloor must run before
' Connect.
Imports FuncIxreVik.PubModule
Imports System.Windows.Forms
Imports Func
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLib
Imports SqlDbOperating
Imports SqlDbOperating.SqlPublicModule

Public Class AutoConnectionForm
    '连接构件表中的类型
    Private CptNodes As List(Of TreeNode)

    ''' <summary>
    ''' Rebuilt on each OK click. Class names are deduplicated, but s_selectedCaption gets one entry
    ''' per checked node, so the two lists can differ in length.
    ''' </summary>
    Public Shared s_selectedClassNames As List(Of String) = Nothing '选定的构件名称
    Public Shared s_selectedCaption As List(Of Caption) = Nothing '选定的构件
    Private Sub AotoConnectionForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_ExEvent = ExternalEvent.Create(m_Handler)
        InitNode()
        InitFloor()
    End Sub
    ''' <summary>
    ''' 初始化连接构件
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitNode()
        ' Reset together with the tree so GetSelectedClassnames never reads nodes left from an
        ' earlier build.
        CptNodes = New List(Of TreeNode)
        TreeViewCom.Nodes.Clear()
        Dim ParentNode As TreeNode = TreeViewCom.Nodes.Add("家具")
        Dim Reader As DataSet = Nothing
        g_db.SqlParameters.Clear()
        Dim Node As TreeNode

        ' Each distinct classification/PID pair becomes one branch, and AddSubNode uses the PID to
        ' pick that branch's child rows.
        If g_db.QueryInterfacePara("select distinct SystemClassify,PID from TempCaption", Reader, "temp") Then

            Dim c As New Collection
            Dim row As DataRow
            Dim FurnitureTyep As String
            For Each row In Reader.Tables(0).Rows
                FurnitureTyep = CStr(row("SystemClassify"))
                ' 如果是家具可不选择
                If Not FurnitureTyeps.Contains(FurnitureTyep) Then
                    Node = New TreeNode(FurnitureTyep)
                    AddSubNode(Node, CInt(row("PID")))
                    ' The classification text is the collection key, so Add only succeeds if each
                    ' classification comes with a single PID. The collection just keeps insertion
                    ' order for the loop below.
                    c.Add(Node, CStr(row("SystemClassify")))
                End If

            Next
            For Each keyCollItem As TreeNode In c
                ParentNode.Nodes.Add(keyCollItem)
            Next
            ParentNode.Expand()
        End If
    End Sub

    Private Sub InitFloor()
        TreeViewFloor.Nodes.Clear()
        Dim ParentNode As TreeNode = TreeViewFloor.Nodes.Add("楼层")
        ColLeveId = New Collection
        ' When the result is Nothing, the floor tree keeps only its root node.
        Dim listFloor As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(m_doc, listProjectLevel)
        If listFloor IsNot Nothing Then
            Dim CollNode As List(Of TreeNode)
            Dim node As TreeNode
            Dim i As Integer
            Try
                ' Every floor, including a single one, gets a node so it can be selected.
                If listFloor.Count > 0 Then
                    CollNode = New List(Of TreeNode)
                    For i = 1 To listFloor.Count

                        ' floorNum maps a floor-number text to its integer so Connect can turn a
                        ' checked node's text back into a number. It is never cleared, hence the
                        ' Contains guard.
                        If Not floorNum.Contains(listFloor(i - 1).Number) Then
                            floorNum.Add(CInt(listFloor(i - 1).Number), listFloor(i - 1).Number)
                        End If
                        node = New TreeNode(listFloor(i - 1).Number)
                        CollNode.Add(node)
                        ' Also keyed by the number text, so a repeated floor number makes this Add
                        ' throw. The catch below then reports the repeat.
                        ColLeveId.Add(listFloor(i - 1).mElementId, listFloor(i - 1).Number)
                    Next
                    ' Reversed so the last floor returned is shown at the top of the tree. Connect
                    ' walks the nodes backwards to get back the original order.
                    CollNode.Reverse()
                    For Each keyCollItem As TreeNode In CollNode
                        ParentNode.Nodes.Add(keyCollItem)
                    Next
                End If
            Catch ex As Exception
                Dim msg = New Prompt
                msg.ShowFloorNumRepeat(ex.ToString)
            End Try
            ParentNode.Expand()

        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the root's direct children are tested. Checking the root still counts because CheckNode
    ''' cascades its state down to them.
    ''' </summary>
    Private Function IsFloorSelecte() As Boolean
        Dim floor As TreeNode = TreeViewFloor.Nodes(0)
        For i = 0 To floor.Nodes.Count - 1
            If floor.Nodes(i).Checked Then
                Return True
            End If
        Next
        System.Windows.Forms.MessageBox.Show("请选择楼层！")
        Return False
    End Function

    ''' <summary>
    ''' 获取选中的构件名称
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetSelectedClassnames()
        s_selectedClassNames = New List(Of String)
        s_selectedCaption = New List(Of Caption)
        For i = 0 To CptNodes.Count - 1
            Dim node = CptNodes(i)
            If node.Checked Then
                Dim className As String = DirectCast(node.Tag, Caption).ClassName
                If Not s_selectedClassNames.Contains(className) Then
                    s_selectedClassNames.Add(className)
                End If

                s_selectedCaption.Add(DirectCast(node.Tag, Caption))
            End If
        Next
    End Sub

    ''' <summary>
    ''' 没有选择连接构件弹出信息并返回true
    ''' </summary>
    ''' <param name="classnames">构件名称</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ShowNoClassnameMessage(ByVal classnames As List(Of String)) As Boolean
        If classnames.Count = 0 Then
            System.Windows.Forms.MessageBox.Show("请在连接构件中选择构件！", "软件提示", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Floor check first, then component check; connection only starts when both pass.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If IsFloorSelecte() Then

            GetSelectedClassnames()
            If Not ShowNoClassnameMessage(s_selectedClassNames) Then
                Me.MinimizeBox = True
                Me.WindowState = FormWindowState.Minimized '隐藏窗体
                Connect()  '开始连接
                ' The log opens after Connect returns, whether the transaction was committed or
                ' rolled back.
                Dim logForm As New ConnectLog '显示连接日志对话框 
                logForm.Show()

                Me.Close()

            End If
        End If
    End Sub


    ''' <summary>
    ''' 开始连接
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Connect()
        ' Fresh collections for every run, so errors from an earlier connection are not carried
        ' over.
        projCalcErrorComponent = New Collection
        projCalcErrorString = New Collection

        Pro = New FormProgress
        Pro.StartProgress("开始连接...")
        Dim Autoconnectclass As New ConnectClass
        Dim selectedFloor As TreeNode = TreeViewFloor.Nodes(0)
        Dim trans As New Transaction(m_doc, "节点自动连接")
        ' FailureAutoHandler preprocesses Revit failures raised inside the transaction, and
        ' ClearAfterRollback discards them on rollback. All checked floors are therefore connected
        ' as one undoable step or not at all.
        Dim failureOpt As FailureHandlingOptions = trans.GetFailureHandlingOptions
        Dim handler = New FailureAutoHandler
        failureOpt.SetFailuresPreprocessor(handler)
        failureOpt.SetClearAfterRollback(True)
        trans.SetFailureHandlingOptions(failureOpt)
        Try
            trans.Start()
            For i = 0 To selectedFloor.Nodes.Count - 1
                ' Closing the progress window disposes it and ends the loop early. Floors already
                ' processed stay in the transaction and are committed.
                If Pro.IsDisposed Then Exit For
                ' Index Count-1-i walks from the bottom node upwards. For example, with floors
                ' shown as 3, 2, 1, it processes 1, then 2, then 3.
                Dim floor As TreeNode = selectedFloor.Nodes(selectedFloor.Nodes.Count - 1 - i)
                If floor.Checked Then
                    If Pro.IsDisposed Then Exit For
                    Dim numbase = 0 '起始楼层编号
                    Dim numRoof = 0 '顶楼层编号
                    ' Both numbers come from the same entry, so for floor 2 the label reads
                    ' 2层--2层.
                    If floorNum.Contains(floor.Text) Then
                        numbase = floorNum.Item(floor.Text)
                        numRoof = floorNum.Item(floor.Text)
                    End If
                    ' CBool on the number text is False only when the value is zero, so floor 0 is
                    ' skipped. Non-numeric text throws, and the whole run is rolled back.
                    If CBool(floor.Text) Then
                        ' ColLeveId is keyed by the floor text, so the integer is turned back into
                        ' a string to look up the level id.
                        Autoconnectclass.ConnectFloorCPT(numbase, ColLeveId.Item(CStr(numbase)), numbase & "层--" & numRoof & "层")
                    End If
                End If
            Next
            trans.Commit()

        Catch ex As Exception
            trans.RollBack()
            System.Windows.Forms.MessageBox.Show("连接失败：" & ex.Message, "软件提示", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
        ' Runs after either commit or rollback.
        Pro.Close()
    End Sub

    ''' <summary>
    ''' Adds one child for each ClassName row with a matching PID. Each child is tagged with a
    ''' Caption built from the name and registered in CptNodes, which is what GetSelectedClassnames
    ''' reads.
    ''' </summary>
    Private Sub AddSubNode(ByVal PNode As TreeNode, ByVal pid As Integer)
        Dim Reader As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara("select ID,PID,ClassName from [TempCaption] where PID=@PID", Reader, "temp") Then
            Dim strType As String = PNode.Text
            Dim strClassify As String

            For i = 0 To Reader.Tables(0).Rows.Count - 1
                strClassify = CStr(Reader.Tables(0).Rows(i).Item("ClassName"))
                ' Under a classification literally named 家具, only the two floor slab classes are
                ' shown. Every other classification keeps all of its rows.
                If strType <> "家具" OrElse strClassify = "楼板" OrElse strClassify = "楼板(结构)" Then
                    Dim TmpNode As TreeNode = PNode.Nodes.Add(CStr(Reader.Tables(0).Rows(i).Item("ClassName")))
                    TmpNode.Tag = New Caption(TmpNode.Text, TmpNode.Text)
                    Me.CptNodes.Add(TmpNode)
                End If
            Next
        End If
    End Sub

    Private Sub TreeViewFloor_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewFloor.AfterCheck
        CheckNode(e.Node, e.Node.Checked)
        OK_Button.Enabled = True
    End Sub

    Private Sub TreeViewCom_Aftercheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewCom.AfterCheck
        CheckNode(e.Node, e.Node.Checked)
        OK_Button.Enabled = True
    End Sub

    ''' <summary>
    ''' Recursively sets every descendant to the given state. Each assignment raises AfterCheck
    ''' again, so children are also reached through the handlers.
    ''' </summary>
    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        If Node.Nodes.Count <> 0 Then
            For i = 0 To Node.Nodes.Count - 1
                Node.Nodes(i).Checked = state
                Dim node1 As TreeNode = Node.Nodes(i)
                If node1.Nodes.Count > 0 Then
                    CheckNode(node1, node1.Checked)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Checking both roots cascades to every floor and component through CheckNode. OK then runs
    ''' its usual validation and the connection.
    ''' </summary>
    Private Sub AllConnect_Button_Click(sender As Object, e As EventArgs)
        TreeViewFloor.Nodes(0).Checked = True
        TreeViewCom.Nodes(0).Checked = True
        OK_Button.PerformClick()
    End Sub

#Region "全局变量"
    Private ColLeveId As Collection '所选楼层LevelId
    Private floorNum As New Collection '所选楼层层号
    ''' <summary>
    ''' Classifications listed here are left out of the component tree by InitNode.
    ''' </summary>
    Private FurnitureTyeps() As String = {RevitDefaultCptClassName.Furniture, RevitDefaultCptClassName.FurnitureSystem,
                                RevitDefaultCptClassName.specialityEquipment, RevitDefaultCptClassName.CurtainWalls,
                                RevitDefaultCptClassName.CurtainWallsSystem, RevitDefaultCptClassName.Openings,
                                RevitDefaultCptClassName.Top, RevitDefaultCptClassName.Facia,
                                RevitDefaultCptClassName.StairsRailingsEx, RevitDefaultCptClassName.StairsRailingsInner}

#End Region

End Class
