' A dialog that lists the prj_layer3D categories as a check tree, with every node checked at
' first. Checking a node cascades the state to its whole subtree. The OK button rebuilds
' CPT3DViewClass.ClassName and Layer3DClass1.nodeName from the checked nodes, may set isClear, and
' closes with DialogResult.OK. Show3D draws floor floornum in 3D behind a progress marquee.
Imports system.Data
Imports Cad3DLib
Public Class PaperViewComponent
    Public floornum As Integer
    Private Sub PaperViewComponent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call InitNode()
    End Sub
    Private Sub InitNode()
        Dim layerDtl As DataSet = Nothing

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select  * from prj_layer3D where parentname is null  order by id", layerDtl, "查询图层信息") Then
            Return
        End If
        TreeViewPaperCom.Nodes.Clear()
        ' The root and all children start checked, so without changes the OK button selects
        ' everything.
        Dim pnode As TreeNode = TreeViewPaperCom.Nodes.Add("所有构件")
        pnode.Checked = True
        For Each LayerRow As DataRow In layerDtl.Tables(0).Rows
            Dim ChildNode As TreeNode = pnode.Nodes.Add(LayerRow.Item("name"))
            Call AddSubNode(ChildNode, LayerRow.Item("name"))
            ChildNode.Checked = True
        Next
        pnode.Expand()
        layerDtl.Dispose()
        layerDtl = Nothing


    End Sub
    ''' <summary>
    ''' Unlike Layer3DClass1, no child rows are skipped here.
    ''' </summary>
    Private Sub AddSubNode(ByRef PNode As TreeNode, ByVal LayerName As String)
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(LayerName)
        If Not g_db.QueryInterfacePara("select name ,layername  from prj_layer3d where parentname=? order by id", ds, "查询图层信息出错！") Then
            Return
        End If

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim FndChildNode As TreeNode = PNode.Nodes.Add(ds.Tables(0).Rows(i).Item("name"))
            FndChildNode.Name = ds.Tables(0).Rows(i).Item("layername")
            FndChildNode.Checked = True
        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    Public Sub Show3D()
        If View() = False Then Return

    End Sub
    ''' <summary>
    ''' The marquee is ended in Finally on both paths. A failure shows the message and returns
    ''' False, and any other outcome returns True.
    ''' </summary>
    Private Function View() As Boolean
        Dim MarqueeProgressClass As New Func.MarqueeProgressClass
        Try
            MarqueeProgressClass.StartProgress("正在生成")
            Dim view3d As New CPT3DViewClass
            view3d.View(floornum, True)

        Catch ex As Exception
            MsgBox(ex.Message & "显示出错！")
            Return False
        Finally
            MarqueeProgressClass.EndProgress()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Matching is on exact text, so "板,楼梯" matches only that whole string. For example "柱" gives
    ''' 1, "梁" gives 2, and unlisted names give 0.
    ''' </summary>
    Private Function CalPapertypeId(ByVal layername As String) As Integer
        Dim id As Integer = 0
        Select Case layername
            Case "柱"
                Return 1
            Case "梁", "板,楼梯"
                Return 2
            Case "墙,栏板(杆)", "门窗洞", "装饰", "圈,反,过梁", "基础", "杂项"
                Return 3
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Both collections are cleared first, so they hold only this dialog's choices. isClear is
    ''' assigned only when the clear radio button is checked.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        CPT3DViewClass.ClassName.Clear()
        Layer3DClass1.nodeName.Clear()
        If Me.RdiBtnClear.Checked = True Then
            isClear = True
        End If
        Dim typeNode As TreeNode = TreeViewPaperCom.Nodes.Item(0)
        Dim childnode As TreeNode
        For i As Integer = 0 To typeNode.Nodes.Count - 1
            childnode = typeNode.Nodes.Item(i)
            If childnode.Checked Then
                Layer3DClass1.nodeName.Add(childnode.Text, childnode.Text)
            End If
            ' A checked axis node adds only its own name to ClassName. Other top-level nodes
            ' contribute each checked child, even under an unchecked parent, while the top-level
            ' name itself goes only to nodeName.
            If childnode.Checked AndAlso childnode.Text = "轴网" Then
                CPT3DViewClass.ClassName.Add(childnode.Text, childnode.Text)
            Else
                For j As Integer = 0 To childnode.Nodes.Count - 1
                    If Not childnode.Nodes.Item(j).Checked Then
                        Continue For
                    End If
                    CPT3DViewClass.ClassName.Add(childnode.Nodes.Item(j).Text, childnode.Nodes.Item(j).Text)
                    Layer3DClass1.nodeName.Add(childnode.Nodes.Item(j).Text, childnode.Nodes.Item(j).Text)
                Next
            End If

        Next
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Return
    End Sub

    Private Sub TreeViewPaperCom_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewPaperCom.AfterCheck
        CheckNode(e.Node, e.Node.Checked)
    End Sub

    'Don't Foget To Set Property in Treeview CheckBoxes to true
    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        ' Copies a state down every level by recursion; leaf nodes end the recursion at once.
        Dim Cnode As TreeNode
        If Node.Nodes.Count = 0 Then Exit Sub
        For i As Integer = 0 To Node.Nodes.Count - 1
            Node.Nodes(i).Checked = state
            Cnode = Node.Nodes(i)
            If Cnode.Nodes.Count > 0 Then CheckNode(Cnode, (Cnode.Checked))
        Next
    End Sub
End Class
