' Copies drawn components from one floor range of a paper type to other floor ranges of the same
' type. On load it fills, in order, the paper-type combo, the source-floor combo, the target-floor
' checked list (which leaves out the source) and the component tree. Each is a g_db query keyed on
' the selected paper-type text, so that text must be set before the other loaders run. OK resolves
' the source paper id once and allots a paper id for each checked target. It then walks the
' component tree, handing each checked class to a component object's CopyObj with both ids.
Imports System.Data.OleDb
Imports System.Data.SqlServerCe
Imports Func

Public Class CopyFloordlg
    ''' <summary>
    ''' CAD document that every copy writes into and that is saved after the copy run; the caller
    ''' sets it before OK is pressed.
    ''' </summary>
    Public CadObj As CadLib.CadCore
    ''' <summary>
    ''' Project data folder handed to each component object as its ProjectPath before copying.
    ''' </summary>
    Public DataPath As String
    ''' <summary>
    ''' Paper-type name written into ComboPaperType.Text on load, which the floor and component
    ''' loaders then query by.
    ''' </summary>
    Public Papertypetext As String = ""
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If TreeViewFloor.Items Is Nothing Then
            Exit Sub
        End If
        ' The marquee stays up for the whole copy and is ended on both the success and the failure
        ' path.
        Dim marquee As New Func.MarqueeProgressClass
        marquee.StartProgress("正在复制...")
        Try
            Dim i As Integer
            Dim yPaperId As Integer
            Dim mPaperId As Integer

            ' The source paper id is resolved once, from the paper-type index and the starting
            ' floor parsed from the source label, and is reused for every target.
            yPaperId = PaperClass.GetPaperId(ComboPaperType.SelectedIndex, PaperClass.Getlayerfrom(ComboOriFloor.Text))

            ' Each checked target floor gets its own paper id from AllotPaperId, built the same
            ' way from its label, so one run can fill several floor ranges.
            For i = 0 To TreeViewFloor.Items.Count - 1
                If TreeViewFloor.GetItemChecked(i) Then
                    mPaperId = PaperClass.AllotPaperId(ComboPaperType.SelectedIndex, PaperClass.Getlayerfrom(TreeViewFloor.GetItemText(TreeViewFloor.Items(i))))

                    Dim MNode, SubNode, CNode As TreeNode
                    Dim j, k, m As Integer

                    ' The tree has three levels: the "所有构件" root, one node per component type,
                    ' then that type's classes.
                    MNode = TreeViewCom.Nodes(0)

                    For j = 0 To MNode.Nodes.Count - 1
                        SubNode = MNode.Nodes(j)

                        ' For the "轴网" paper type the tree holds a single "轴网" node with no
                        ' classes, and the axes are copied whenever that node is reached, without
                        ' reading its check box.
                        If SubNode.Text = "轴网" Then
                            Dim Axisobj As New AxesClass
                            Axisobj.CadObj = CadObj
                            Axisobj.ProjectPath = DataPath
                            Axisobj.CopyObj(CadObj, yPaperId, mPaperId, "轴网")
                        Else
                            For k = 0 To SubNode.Nodes.Count - 1
                                CNode = SubNode.Nodes(k)
                                If CNode.Nodes Is Nothing Then
                                    If CNode.Checked Then
                                        ' "0墙" and "板洞" are extra nodes appended by AddSubNode
                                        ' rather than rows from pub_cpt_class, so they go to their
                                        ' own classes; every other class name is resolved through
                                        ' CopyModle.
                                        If CNode.Text = "0墙" Then
                                            Dim wallobj As WallClass
                                            wallobj = New WallClass
                                            wallobj.CadObj = CadObj
                                            wallobj.ProjectPath = DataPath
                                            wallobj.CopyObj(CadObj, yPaperId, mPaperId, "0墙")
                                            Continue For
                                        ElseIf CNode.Text = "板洞" Then
                                            Dim boarddongobj As BoardWDClass
                                            boarddongobj = New BoardWDClass
                                            boarddongobj.CadObj = CadObj
                                            boarddongobj.ProjectPath = DataPath
                                            boarddongobj.CopyObj(CadObj, yPaperId, mPaperId, "板洞")
                                            Continue For
                                        Else
                                            Call CopyModle(yPaperId, mPaperId, CNode.Text)
                                        End If
                                    End If
                                Else '有二级节点
                                    ' When a class node has children, each checked child triggers
                                    ' a copy keyed by the class node's own text, CNode.Text,
                                    ' through the same three-way dispatch.
                                    For m = 0 To CNode.Nodes.Count - 1
                                        With CNode.Nodes(m)
                                            If .Checked Then
                                                If CNode.Text = "0墙" Then
                                                    Dim wallobj As New WallClass
                                                    wallobj.CadObj = CadObj
                                                    wallobj.ProjectPath = DataPath
                                                    wallobj.CopyObj(CadObj, yPaperId, mPaperId, "0墙")
                                                ElseIf CNode.Text = "板洞" Then
                                                    Dim boarddongobj As New BoardWDClass
                                                    boarddongobj.CadObj = CadObj
                                                    boarddongobj.ProjectPath = DataPath
                                                    boarddongobj.CopyObj(CadObj, yPaperId, mPaperId, "板洞")
                                                Else
                                                    CopyModle(yPaperId, mPaperId, CNode.Text)
                                                End If
                                            End If

                                        End With
                                    Next
                                End If
                                ' A checked class node is copied here through the same dispatch on
                                ' its text.
                                If CNode.Checked Then

                                    If CNode.Text = "0墙" Then
                                        Dim wallobj As New WallClass
                                        wallobj.CadObj = CadObj
                                        wallobj.ProjectPath = DataPath
                                        wallobj.CopyObj(CadObj, yPaperId, mPaperId, "0墙")
                                    ElseIf CNode.Text = "板洞" Then
                                        Dim boarddongobj As New BoardWDClass
                                        boarddongobj.CadObj = CadObj
                                        boarddongobj.ProjectPath = DataPath
                                        boarddongobj.CopyObj(CadObj, yPaperId, mPaperId, "板洞")
                                    Else
                                        CopyModle(yPaperId, mPaperId, CNode.Text)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Next

            marquee.EndProgress()
        Catch ex As Exception
            marquee.EndProgress()
            MsgBox(ex.Message)
            CadObj.Save()
            Exit Sub
        Finally
            marquee.EndProgress()
        End Try

        ' Saved once, after all targets and classes have been processed.
        CadObj.Save()
        MsgBox("楼层复制成功！", vbInformation, "算量")


    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Order matters: each loader reads the combo or list filled by the one before it.
    ''' </summary>
    Private Sub CopyFloordlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LoadPaperType()
        LoadOriFloor()
        LoadFloor()
        LoadCom()
    End Sub

    ''' <summary>
    ''' Fills the paper-type combo with every name in prj_paper_type; if the query fails the combo
    ''' keeps its old items.
    ''' </summary>
    Private Sub LoadPaperType()
        Dim ds As DataSet = Nothing
        Dim sql As String = "select name from prj_paper_type "

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询图纸类型出错！") Then
            Exit Sub

        End If

        ComboPaperType.Items.Clear()
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

            ComboPaperType.Items.Add(CType(ds.Tables(0).Rows(i).Item(0), String))
        Next

        ComboPaperType.Text = Papertypetext
    End Sub

    ''' <summary>
    ''' Rebuilds the source-floor combo with one "from~to" label per prj_paper row of the selected
    ''' paper type, ordered by layerfrom, and tries to keep the selection near the previous source.
    ''' </summary>
    Private Sub LoadOriFloor()
        Dim ds As DataSet = Nothing
        Dim layerfrom As Integer
        Dim sql As String
        sql = "select a.layerfrom ,a.layerto from prj_paper a ,prj_paper_type b  where b.name=? and b.id=a.pid order by a.layerfrom"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ComboPaperType.Text, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sql, ds, "查询源楼层出错！") Then
            Exit Sub

        End If
        ' The starting floor of the current selection is read before Items.Clear wipes it.
        layerfrom = PaperClass.Getlayerfrom(ComboOriFloor.Text)
        ComboOriFloor.Items.Clear()
        Dim rowindex As Integer
        ' "结构平面图" labels append the value from PaperClass.GetfloorJGBG plus an "m" to each end;
        ' other types show bare numbers. A floor of -100 is shown as "基础层" in both forms, e.g.
        ' rows (-100, 2) give "基础层~2" for a non-structural type.
        If ComboPaperType.Text = "结构平面图" Then
            For rowindex = 0 To ds.Tables(0).Rows.Count - 1

                Dim stry As String = ""
                Dim strt As String = ""
                If CInt(ds.Tables(0).Rows(rowindex).Item("layerfrom")) = -100 Then
                    stry = "基础层(" & PaperClass.GetfloorJGBG(g_db, -100) & "m)"
                Else
                    stry = CStr(ds.Tables(0).Rows(rowindex).Item("layerfrom")) & "(" & PaperClass.GetfloorJGBG(g_db, CInt(ds.Tables(0).Rows(rowindex).Item("layerfrom"))) & "m)"
                End If
                If CInt(ds.Tables(0).Rows(rowindex).Item("layerto")) = -100 Then
                    strt = "基础层(" & PaperClass.GetfloorJGBG(g_db, -100) & "m)"
                Else
                    strt = CStr(ds.Tables(0).Rows(rowindex).Item("layerto")) & "(" & PaperClass.GetfloorJGBG(g_db, CInt(ds.Tables(0).Rows(rowindex).Item("layerto"))) & "m)"
                End If
                ComboOriFloor.Items.Add(stry & "~" & strt)
            Next

        Else
            For rowindex = 0 To ds.Tables(0).Rows.Count - 1

                Dim stry As String = ""
                Dim strt As String = ""
                If CInt(ds.Tables(0).Rows(rowindex).Item("layerfrom")) = -100 Then
                    stry = "基础层"
                Else
                    stry = CStr(ds.Tables(0).Rows(rowindex).Item("layerfrom"))
                End If
                If CInt(ds.Tables(0).Rows(rowindex).Item("layerto")) = -100 Then
                    strt = "基础层"
                Else
                    strt = CStr(ds.Tables(0).Rows(rowindex).Item("layerto"))
                End If
                ComboOriFloor.Items.Add(stry & "~" & strt)
            Next
        End If
        ' Selects the first label whose ending floor is at least the old starting floor; e.g. an
        ' old start of 4 with labels 1~3 and 4~6 selects 4~6. If no label qualifies, nothing is
        ' selected. A change of SelectedIndex also fires ComboOriFloor_SelectedIndexChanged and so
        ' LoadFloor.
        For rowindex = 0 To ComboOriFloor.Items.Count - 1

            Dim layerto As Integer = PaperClass.Getlayerto(CStr(ComboOriFloor.Items(rowindex)))
            If layerto >= layerfrom Then
                ComboOriFloor.SelectedIndex = rowindex
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the target checked list from the same rows as LoadOriFloor, without ordering, and
    ''' skips the label equal to the current source text. The labels must therefore be built exactly
    ''' as in LoadOriFloor for that exclusion to match.
    ''' </summary>
    Private Sub LoadFloor()
        Dim ds As DataSet = Nothing
        Dim sql As String = "select a.layerfrom ,a.layerto from prj_paper a ,prj_paper_type b  where b.name=? and b.id=a.pid"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ComboPaperType.Text, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sql, ds, "查询源楼层出错！") Then
            Exit Sub

        End If

        ' Clearing drops any previous checks, so target choices reset whenever the source or the
        ' paper type changes.
        TreeViewFloor.Items.Clear()
        Dim rowindex As Integer

        If ComboPaperType.Text = "结构平面图" Then
            For rowindex = 0 To ds.Tables(0).Rows.Count - 1

                Dim stry As String = ""
                Dim strt As String = ""
                If CInt(ds.Tables(0).Rows(rowindex).Item("layerfrom")) = -100 Then
                    stry = "基础层(" & PaperClass.GetfloorJGBG(g_db, -100) & "m)"
                Else
                    stry = CStr(ds.Tables(0).Rows(rowindex).Item("layerfrom")) & "(" & PaperClass.GetfloorJGBG(g_db, CInt(ds.Tables(0).Rows(rowindex).Item("layerfrom"))) & "m)"
                End If
                If CInt(ds.Tables(0).Rows(rowindex).Item("layerto")) = -100 Then
                    strt = "基础层(" & PaperClass.GetfloorJGBG(g_db, -100) & "m)"
                Else
                    strt = CStr(ds.Tables(0).Rows(rowindex).Item("layerto")) & "(" & PaperClass.GetfloorJGBG(g_db, CInt(ds.Tables(0).Rows(rowindex).Item("layerto"))) & "m)"
                End If

                If stry & "~" & strt <> ComboOriFloor.Text Then
                    TreeViewFloor.Items.Add(stry & "~" & strt)
                End If
            Next
        Else
            For rowindex = 0 To ds.Tables(0).Rows.Count - 1
                Dim stry As String = ""
                Dim strt As String = ""
                If CInt(ds.Tables(0).Rows(rowindex).Item("layerfrom")) = -100 Then
                    stry = "基础层"
                Else
                    stry = CStr(ds.Tables(0).Rows(rowindex).Item("layerfrom"))
                End If
                If CInt(ds.Tables(0).Rows(rowindex).Item("layerto")) = -100 Then
                    strt = "基础层"
                Else
                    strt = CStr(ds.Tables(0).Rows(rowindex).Item("layerto"))
                End If

                If stry & "~" & strt <> ComboOriFloor.Text Then
                    TreeViewFloor.Items.Add(stry & "~" & strt)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the component tree for the selected paper type: each case picks which pub_cpt_type
    ''' rows apply, then every type becomes a child of the "所有构件" root and AddSubNode adds its
    ''' classes. An empty query result leaves the previous tree in place.
    ''' </summary>
    Private Sub LoadCom()
        Dim sql As String = Nothing
        Dim ds As DataSet = Nothing
        Dim rowindex As Integer
        Dim PNode As TreeNode
        If ComboPaperType.Text = "" Then
            Exit Sub
        End If
        If ComboPaperType.Text Is Nothing Then
            Exit Sub
        End If

        Select Case ComboPaperType.Text
            Case "柱网平面图"
                sql = "select cpttype ,id from pub_cpt_type where cpttype='柱'"
                g_db.SqlParameters.Clear()
                If Not g_db.QueryInterfacePara(sql, ds, "查询构件划分表不成功！") Then
                    Exit Sub
                Else
                    If ds.Tables(0).Rows.Count = 0 Then
                        Exit Sub
                    End If
                End If
            Case "结构平面图"
                sql = "select cpttype ,id from pub_cpt_type where cpttype='梁' or cpttype='板,楼梯' "
                g_db.SqlParameters.Clear()
                If Not g_db.QueryInterfacePara(sql, ds, "查询构件划分表不成功！") Then
                    Exit Sub
                Else
                    If ds.Tables(0).Rows.Count = 0 Then
                        Exit Sub
                    End If
                End If
            Case "建筑平面图"
                sql = "select cpttype ,id from pub_cpt_type where cpttype<>'柱' and cpttype<>'梁' and cpttype<>'板,楼梯'"
                g_db.SqlParameters.Clear()
                If Not g_db.QueryInterfacePara(sql, ds, "查询构件划分表不成功！") Then
                    Exit Sub
                Else
                    If ds.Tables(0).Rows.Count = 0 Then
                        Exit Sub
                    End If
                End If
            ' "轴网" needs no query: the tree gets just the root and a "轴网" node, which the OK
            ' handler treats specially.
            Case "轴网"
                TreeViewCom.Nodes.Clear()
                Dim pNode2 As TreeNode
                pNode2 = TreeViewCom.Nodes.Add("所有构件")
                pNode2.Nodes.Add("轴网")
                Exit Sub
        End Select

        TreeViewCom.Nodes.Clear()

        PNode = TreeViewCom.Nodes.Add("所有构件")
        For rowindex = 0 To ds.Tables(0).Rows.Count - 1

            Dim SNode As TreeNode
            SNode = PNode.Nodes.Add(CType(ds.Tables(0).Rows(rowindex).Item("cpttype"), String))
            Call AddSubNode(SNode)
        Next
        PNode.Expand()
    End Sub

    ''' <summary>
    ''' Adds one child per pub_cpt_class typename linked to the type named by PNode.Text, then
    ''' appends "0墙" or "板洞" for the two types that carry them.
    ''' </summary>
    Private Sub AddSubNode(ByRef PNode As TreeNode)
        Dim sql As String = Nothing
        Dim ds As DataSet = Nothing
        Dim rowindex As Integer
        sql = "select a.typename from pub_cpt_class a,pub_cpt_type b where b.cpttype=? and b.id=a.pid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(PNode.Text, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sql, ds, "查询图层信息出错！") Then
            Exit Sub

        End If

        For rowindex = 0 To ds.Tables(0).Rows.Count - 1
            Dim CNode As TreeNode
            CNode = PNode.Nodes.Add(CType(ds.Tables(0).Rows(rowindex).Item("typename"), String))
        Next
        If PNode.Text = "墙,栏板(杆)" Then
            PNode.Nodes.Add("0墙")
        ElseIf PNode.Text = "板,楼梯" Then
            PNode.Nodes.Add("板洞")
        End If

    End Sub

    ''' <summary>
    ''' Lists the component items of one class on the source paper as children, storing each
    ''' ins_cpt_item id in the node's Tag; a node without a parent, such as the root, is skipped.
    ''' </summary>
    Private Sub AddCPTName(ByRef PNode As TreeNode)

        If PNode.Parent Is Nothing Then
            Exit Sub
        End If
        ' The same placeholder pattern binds the class id to b.pid and the paper id to a.pid, in
        ' the order the parameters are added below.
        Dim sql = "select a.id,b.name  from ins_cpt_item as a , pub_cpt_item as b where b.pid=? and a.pid=? and a.pub_id=b.id and b.id=a.pub_id order by a.orderid asc"
        Dim rs2 As DataSet = Nothing

        Dim cptclassid = DBOperationClass.GetCptClassID(PNode.Parent.Text, PNode.Text)
        Dim paperid = PaperClass.GetPaperId(ComboPaperType.Text, ComboOriFloor.Text)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptclassid, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(paperid, Nothing, Nothing, Nothing)

        If Not g_db.QueryInterfacePara(sql, rs2, "查询构件不成功！") Then
            Exit Sub
        End If
        If rs2.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        For Each cr As DataRow In rs2.Tables(0).Rows
            Dim CptNode As TreeNode
            CptNode = PNode.Nodes.Add(CStr(cr("name")))
            CptNode.Tag = cr("id")

        Next
        If rs2 IsNot Nothing Then
            rs2.Dispose()
            rs2 = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Re-filtering the targets keeps the newly chosen source floor out of the checked list.
    ''' </summary>
    Private Sub ComboOriFloor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboOriFloor.SelectedIndexChanged
        LoadFloor()
    End Sub

    ''' <summary>
    ''' A new paper type changes which floors and components exist, so all three dependent loaders
    ''' rerun in load order.
    ''' </summary>
    Private Sub ComboPaperType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPaperType.SelectedIndexChanged
        LoadOriFloor()
        LoadFloor()
        LoadCom()
    End Sub
    ''' <summary>
    ''' 拷贝构件
    ''' </summary>
    Private Sub CopyModle(ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal className As String)
        ' Resolves a component object from the class name through BaseComponet.GetCPTClass and
        ' copies that class from the source paper to the target; a name that resolves to Nothing
        ' is skipped silently.
        Dim cptObj As BaseComponet
        cptObj = Nothing
        BaseComponet.GetCPTClass(g_db, className, cptObj)
        If cptObj Is Nothing Then
            Exit Sub
        End If
        cptObj.CadObj = CadObj
        cptObj.ProjectPath = DataPath
        cptObj.CopyObj(CadObj, yPaperId, mPaperId, className)

    End Sub
    ''' <summary>
    ''' Same steps as CopyModle: resolve by class name, wire in CadObj and DataPath, then copy
    ''' between the two paper ids.
    ''' </summary>
    Private Sub CopySingleModle(ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal className As String)
        Dim cptObj As BaseComponet
        cptObj = Nothing
        BaseComponet.GetCPTClass(g_db, className, cptObj)
        If cptObj Is Nothing Then
            Exit Sub
        End If
        cptObj.CadObj = CadObj
        cptObj.ProjectPath = DataPath
        cptObj.CopyObj(CadObj, yPaperId, mPaperId, className)
    End Sub
    ''' <summary>
    ''' Checking or unchecking any node pushes the same state to all its descendants, so ticking a
    ''' type ticks all its classes.
    ''' </summary>
    Private Sub TreeViewCom_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewCom.AfterCheck
        CheckNode(e.Node, e.Node.Checked)
    End Sub
    ''' <summary>
    ''' Recurses depth-first; each assignment to Checked also raises AfterCheck for that child,
    ''' which repeats the propagation from there.
    ''' </summary>
    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        Dim NodeC As TreeNode
        Dim i As Integer
        If Node.Nodes.Count = 0 Then
            Exit Sub
        End If
        For i = 0 To Node.Nodes.Count - 1
            Node.Nodes(i).Checked = state
            NodeC = Node.Nodes(i)
            If NodeC.Nodes.Count > 0 Then
                Call CheckNode(NodeC, NodeC.Checked)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Checks every target floor; an empty list is left as it is.
    ''' </summary>
    Private Sub BtnAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAll.Click
        If TreeViewFloor.Items.Count > 0 Then
            For i As Integer = 0 To TreeViewFloor.Items.Count - 1
                TreeViewFloor.SetItemChecked(i, True)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Unchecks every target floor, mirroring BtnAll.
    ''' </summary>
    Private Sub BtnNotAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNotAll.Click
        If TreeViewFloor.Items.Count > 0 Then
            For i As Integer = 0 To TreeViewFloor.Items.Count - 1
                TreeViewFloor.SetItemChecked(i, False)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Closes and disposes the dialog without setting DialogResult, unlike Cancel_Button.
    ''' </summary>
    Private Sub Btnclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnclose.Click
        Me.Close()
        Me.Dispose()


    End Sub
End Class
