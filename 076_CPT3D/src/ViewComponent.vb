' A dialog that lets the user choose component layers from a tree loaded from the prj_layer table
' and floors from a checked list, then has CPT3DViewClass draw each chosen floor in 3D. On load,
' InitNode builds the layer tree and InitFloor fills the floor list. OK copies the checked layer
' names into CPT3DViewClass.ClassName and Layer3DClass1.nodeName. Callers then use Show3D for a
' normal view, or call setReShowData and then ReShow3D for a redraw limited to given ids. Floors
' are handled as integers, with the base floor entry "基础层" mapped to -100.
Imports Func
Public Class ViewComponent
    ''' <summary>
    ''' Floor to precheck in InitFloor, where -100 selects the "基础层" entry; it must be set before
    ''' the form loads.
    ''' </summary>
    Public floornum As Integer
    ''' <summary>
    ''' Set together by setReShowData and passed to every CPT3DViewClass created in ReView; ReShow3D
    ''' and ExitShow3D reset both to Nothing.
    ''' </summary>
    Private ReCnos() As Integer
    Private ReShowFids() As Integer

    'View
    Private ObjAxis As New Func.AxisClass
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim TemNode As TreeNode
        Dim TemNode1 As TreeNode
        Dim i As Integer
        Dim j As Integer
        ' Both collections are cleared first, so each OK replaces the previous selection instead
        ' of adding to it.
        CPT3D.CPT3DViewClass.ClassName.Clear()
        Layer3DClass1.nodeName.Clear()

        ' Only the checked case is written here; when the button is unchecked, isClear keeps
        ' whatever value it already had.
        If RBtnClear.Checked = True Then
            isClear = True
        End If

        ' Walks two levels under the root: a checked layer adds its name to nodeName, and to
        ' ClassName only when it is "轴网". Each checked child adds its name to both, whether or not
        ' its parent is checked.
        TemNode = TreeViewCom.Nodes.Item(0)
        For i = 0 To TemNode.Nodes.Count - 1
            TemNode1 = TemNode.Nodes.Item(i)
            If TemNode1.Checked = True Then
                If TemNode1.Text = "轴网" Then
                    CPT3DViewClass.ClassName.Add(TemNode1.Text, TemNode1.Text)
                End If
                Layer3DClass1.nodeName.Add(TemNode1.Text, TemNode1.Text)
            End If
            For j = 0 To TemNode1.Nodes.Count - 1
                If TemNode1.Nodes.Item(j).Checked = True Then
                    CPT3DViewClass.ClassName.Add(TemNode1.Nodes.Item(j).Text, TemNode1.Nodes.Item(j).Text)
                    Layer3DClass1.nodeName.Add(TemNode1.Nodes.Item(j).Text, TemNode1.Nodes.Item(j).Text)
                End If
            Next
        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


    ''' <summary>
    ''' Collects checked floors in list order and grows the array by one slot per hit; it stays
    ''' Nothing when none are checked, which callers treat as nothing to draw. For example, checking
    ''' "基础层", "1" and "3" gives {-100, 1, 3}.
    ''' </summary>
    Private Sub GetCalcfloors(ByVal tvFloor As CheckedListBox, ByRef floorNums() As Integer)
        floorNums = Nothing
        Dim i As Integer
        If tvFloor.Items.Count = 0 Then
            Return
        End If
        For i = 0 To tvFloor.Items.Count - 1
            If tvFloor.GetItemChecked(i) = True Then
                If floorNums Is Nothing Then
                    ReDim floorNums(0)
                Else
                    ' ReDim Preserve to the current Length adds one slot, so the new value goes at
                    ' index Length - 1.
                    ReDim Preserve floorNums(floorNums.Length)
                End If

                If tvFloor.GetItemText(tvFloor.Items.Item(i)) = "基础层" Then
                    floorNums(floorNums.Length - 1) = -100
                Else
                    floorNums(floorNums.Length - 1) = CInt(tvFloor.GetItemText(tvFloor.Items.Item(i)))
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Takes the first checked item, which is the lowest floor because InitFloor adds the base
    ''' floor first and the other floors in ascending order. minNum is left unchanged when nothing
    ''' is checked.
    ''' </summary>
    Public Sub GetMinfloor(ByRef minNum As Integer)
        Dim i As Integer
        If TreeViewFloor.Items.Count = 0 Then
            Return
        End If
        For i = 0 To TreeViewFloor.Items.Count - 1
            If TreeViewFloor.GetItemChecked(i) = True Then
                If TreeViewFloor.GetItemText(TreeViewFloor.Items.Item(i)) = "基础层" Then
                    minNum = -100
                    Return
                Else
                    minNum = CInt(TreeViewFloor.GetItemText(TreeViewFloor.Items.Item(i)))
                    Return
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Uses a fresh CPT3DViewClass for each floor; only the first floor passes True as the second
    ''' argument. The first exception shows a message and returns False, and the Finally block still
    ''' stops the progress display.
    ''' </summary>
    Private Function View(ByVal floorNums() As Integer) As Boolean
        If floorNums Is Nothing Then Return False
        Dim mq As New MarqueeProgressClass
        Try
            mq.StartProgress("正在生成")
            For i As Integer = 0 To floorNums.Length - 1
                Dim CPT3DViewClass1 As New CPT3DViewClass
                Try
                    If i = 0 Then
                        CPT3DViewClass1.View(floorNums(i), True)
                    Else
                        CPT3DViewClass1.View(floorNums(i), False)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message + "显示出错！", MsgBoxStyle.OkOnly)
                    Return False
                End Try
            Next
        Finally
            mq.EndProgress()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Follows the same flow as View, but each instance first receives the current
    ''' ReCnos/ReShowFids before ReView is called.
    ''' </summary>
    Private Function ReView(ByVal floorNums() As Integer) As Boolean
        If floorNums Is Nothing Then Return False
        Dim mq As New MarqueeProgressClass
        Try
            mq.StartProgress("正在生成")
            For i As Integer = 0 To floorNums.Length - 1
                Dim CPT3DViewClass1 As New CPT3DViewClass
                CPT3DViewClass1.SetReShowFids(ReCnos, ReShowFids)
                Try
                    If i = 0 Then
                        CPT3DViewClass1.ReView(floorNums(i), True)
                    Else
                        CPT3DViewClass1.ReView(floorNums(i), False)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message + "显示出错！", MsgBoxStyle.OkOnly)
                    Return False
                End Try
            Next
        Finally
            mq.EndProgress()
        End Try
        Return True
    End Function

    Public Sub Show3D()
        Dim floorNums() As Integer = Nothing
        GetCalcfloors(TreeViewFloor, floorNums)
        If floorNums Is Nothing Then Return
        If Not View(floorNums) Then Return

    End Sub

    Public Sub setReShowData(ByVal cnos() As Integer, ByVal fids() As Integer)
        ReCnos = cnos
        ReShowFids = fids
    End Sub

    ''' <summary>
    ''' The re-show arrays are cleared on every path, whether floors were chosen or not, so
    ''' setReShowData must be called again before each redraw.
    ''' </summary>
    Public Sub ReShow3D()
        Dim floorNums() As Integer = Nothing
        GetCalcfloors(TreeViewFloor, floorNums)
        If floorNums Is Nothing Then
            ReCnos = Nothing
            ReShowFids = Nothing
            Return
        End If
        ReView(floorNums)
        ReCnos = Nothing
        ReShowFids = Nothing
    End Sub
    Public Sub ExitShow3D()
        ReCnos = Nothing
        ReShowFids = Nothing
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The tree is built before the floors are listed; InitFloor reads floornum, so the caller must
    ''' set it before showing the form.
    ''' </summary>
    Private Sub CalcComponent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitNode()
        Me.InitFloor()
    End Sub

    Private Sub InitNode()
        TreeViewCom.Nodes.Clear()
        Dim AllNode As TreeNode
        ' The root is checked while it still has no children, so the cascade from AfterCheck
        ' reaches nothing at this point.
        AllNode = TreeViewCom.Nodes.Add("所有构件")
        AllNode.Checked = True
        Dim TemNode As TreeNode
        Dim TemDataRow As DataRow
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        ' If the query fails, the tree keeps only the root node. Top-level layers are rows whose
        ' parentname is null, taken in id order, and "辅助线" and "尺寸标注" are left out.
        If Not g_db.QueryInterfacePara("select  * from prj_layer where parentname is null  order by id", ds, "查询图层信息") Then Return
        For Each TemDataRow In ds.Tables(0).Rows
            If TemDataRow("name") = "辅助线" Or TemDataRow("name") = "尺寸标注" Then
                Continue For
            End If
            TemNode = AllNode.Nodes.Add(CStr(TemDataRow("name")))
            AddSubNode(TemNode, CStr(TemDataRow("name")))
            ' This runs after AddSubNode, so it replaces the parent check that AddSubNode set.
            ' Because setting Checked raises AfterCheck, CheckNode then copies this state to all
            ' of the children just added.
            If CStr(TemDataRow("name")) = "板,楼梯" Then
                TemNode.Checked = False
            Else
                TemNode.Checked = True
            End If

        Next
        AllNode.Expand()
        ds.Dispose()
        ds = Nothing
    End Sub


    ''' <summary>
    ''' Adds the rows whose parentname equals layerName, skipping "0墙" and "直形楼梯". Each node's Name
    ''' stores the layername column, and each row also sets the parent's Checked value, so the last
    ''' row's setting is the one that remains.
    ''' </summary>
    Private Sub AddSubNode(ByRef PNode As TreeNode, ByVal layerName As String)
        Dim TemNode As TreeNode
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(layerName)
        If Not g_db.QueryInterfacePara("select name ,layername  from prj_layer where parentname=? order by id", ds, "查询图层信息出错！") Then Return
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If CStr(ds.Tables(0).Rows(i).Item("name")) = "0墙" Then Continue For
            If CStr(ds.Tables(0).Rows(i).Item("name")) = "直形楼梯" Then Continue For
            TemNode = PNode.Nodes.Add(CStr(ds.Tables(0).Rows(i).Item("name")))
            TemNode.Name = CStr(ds.Tables(0).Rows(i).Item("layername"))
            If CStr(ds.Tables(0).Rows(i).Item("layername")) = "板,楼梯" Then
                PNode.Checked = False
            Else
                PNode.Checked = True
            End If
        Next
        ds.Dispose()
        ds = Nothing
    End Sub

    Private Sub TreeViewCom_Aftercheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewCom.AfterCheck
        Me.CheckNode(e.Node, e.Node.Checked)
    End Sub

    ''' <summary>
    ''' Copies state down the subtree. Setting a child's Checked raises AfterCheck for that child as
    ''' well, so deeper levels are reached both through that event and through this explicit
    ''' recursion.
    ''' </summary>
    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        Dim MyNode As TreeNode
        Dim i As Integer
        If Node.Nodes.Count = 0 Then Return
        For i = 0 To Node.Nodes.Count - 1
            Node.Nodes.Item(i).Checked = state
            MyNode = Node.Nodes.Item(i)
            If MyNode.Nodes.Count > 0 Then
                Me.CheckNode(MyNode, MyNode.Checked)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Item 0 is always "基础层". Floors MinFloor to MaxFloor follow with 0 skipped, and j tracks each
    ''' item's index. For example, Min -1 and Max 2 give 基础层, -1, 1, 2 at indexes 0 to 3, and
    ''' floornum 1 checks index 2.
    ''' </summary>
    Private Sub InitFloor()
        Dim MinFloor As Integer
        Dim MaxFloor As Integer
        Dim i As Integer
        Dim j As Integer
        MinFloor = PaperClass.GetMinLay
        MaxFloor = PaperClass.GetMaxLay
        Me.TreeViewFloor.Items.Add("基础层")
        If Me.floornum = -100 Then
            Me.TreeViewFloor.SetItemChecked(0, True)
        End If
        j = 0
        For i = MinFloor To MaxFloor
            If i <> 0 Then
                Me.TreeViewFloor.Items.Add(CStr(i))
                j = j + 1
                If Me.floornum = i Then
                    Me.TreeViewFloor.SetItemChecked(j, True)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks every floor entry, including "基础层".
    ''' </summary>
    Private Sub BtnAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAll.Click
        Dim i As Integer
        If TreeViewFloor.Items.Count = 0 Then
            Return
        End If
        For i = 0 To TreeViewFloor.Items.Count - 1
            TreeViewFloor.SetItemChecked(i, True)
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every floor, after which Show3D draws nothing.
    ''' </summary>
    Private Sub BtnNotAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNotAll.Click
        Dim i As Integer
        If TreeViewFloor.Items.Count = 0 Then
            Return
        End If
        For i = 0 To TreeViewFloor.Items.Count - 1
            TreeViewFloor.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' 删除楼层数据
    ''' </summary>
    Private Sub DeleteFloorData(ByVal floornums() As Integer, ByVal classNames() As String)
        ' Runs one parameterized delete per floor and class pair and stops at the first failure;
        ' rows already deleted stay deleted.
        If floornums Is Nothing Or classNames Is Nothing Then Return
        Dim i, j As Integer
        Dim str As String
        For i = 0 To floornums.Length - 1
            For j = 0 To classNames.Length - 1
                str = "delete from ins_compute_result  where  floornum=? and cptclass=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(floornums(i))
                g_db.SqlParameters.Add(classNames(j))
                If Not g_db.ExecSQLPara(str, True, "删除楼层计算结果出错！", CommandType.Text) Then
                    MsgBox("删除楼层计算结果出错！")
                    Return
                End If
            Next
        Next
    End Sub
End Class
