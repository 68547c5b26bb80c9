' Lets the user pick which component sub-types and which floor ranges a report covers,
' pre-checking both lists from ChaKanForm.gjNameCol and ChaKanForm.floorCol and writing the
' choices back to them on OK. On load, InitNode builds a two-level component tree from the
' pub_cpt_type and pub_cpt_class tables. InitFloor builds the floor list in three passes:
' ResolveFloor splits the building's floors where the drawing changes, ResolveFloor1 splits those
' ranges again by the spans GetTQDByFloorNum reports, and ResolveFloorByFloorHeight splits each
' result into runs of equal floor height. Ranges pass between these steps as text such as "基础层",
' "基础层~3", "-1" or "1~5", read back through PaperClass.Getlayerfrom and Getlayerto, with -100
' marking the foundation layer and floor 0 never used. The manual-calculation entry
' PubJssClass.ShouG is added last and maps to PubJssClass.SgFloornum.
Imports Func

Public Class SetGuiZeForm

    ''' <summary>
    ''' Rebuilds both shared collections from scratch, so anything unchecked is dropped. Only
    ''' third-level nodes (root, category, sub-type) are read; a ticked category counts only through
    ''' the sub-nodes that CheckNode ticked for it.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim i As Integer, j As Integer
        Dim tnParent As TreeNode, tnChildNode As TreeNode

        ChaKanForm.gjNameCol.Clear()
        ChaKanForm.floorCol.Clear()

        tnParent = TreeViewCom.Nodes(0)

        For i = 0 To tnParent.Nodes.Count - 1
            tnChildNode = tnParent.Nodes(i)
            For j = 0 To tnChildNode.Nodes.Count - 1
                If tnChildNode.Nodes(j).Checked = False Then
                    Continue For
                End If
                ' The name is both item and key, and the key is what SetCptClssCheck tests with
                ' Contains when the dialog opens again.
                ChaKanForm.gjNameCol.Add(tnChildNode.Nodes(j).Text, tnChildNode.Nodes(j).Text)
            Next
        Next

        Dim layerfrom As Integer
        Dim layerto As Integer
        Dim floordata As floorFromTo

        For i = 0 To Me.TreeviewFloor.Items.Count - 1
            If Me.TreeviewFloor.GetItemChecked(i) = True Then
                ' The manual-calculation item has no floor text to parse, so it is stored as the
                ' single floor PubJssClass.SgFloornum; any other item's text, e.g. "3~5", is
                ' parsed into 3 and 5.
                If Me.TreeviewFloor.GetItemText(Me.TreeviewFloor.Items(i)) = PubJssClass.ShouG Then
                    layerfrom = PubJssClass.SgFloornum
                    layerto = PubJssClass.SgFloornum
                Else
                    layerfrom = PaperClass.Getlayerfrom(Me.TreeviewFloor.GetItemText(Me.TreeviewFloor.Items(i)))
                    layerto = PaperClass.Getlayerto(Me.TreeviewFloor.GetItemText(Me.TreeviewFloor.Items(i)))
                End If
                ' floordata is reset to its default before its two fields are filled and it is
                ' added.
                floordata = Nothing
                floordata.layerfrom = layerfrom
                floordata.layerto = layerto
                ChaKanForm.floorCol.Add(floordata)
            End If
        Next

        ' The caller receives DialogResult.Yes on confirm.
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
    ''' <summary>
    ''' Closing with Cancel leaves gjNameCol and floorCol as they were.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each init step fills its control first and only then restores the ticks from ChaKanForm's
    ''' collections.
    ''' </summary>
    Private Sub CalcComponent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InitNode()
        InitFloor()
    End Sub

    ''' <summary>
    ''' 初始化构建树
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitNode()
        ' Clearing first keeps the root at Nodes(0), which OK_Button_Click and SetCptClssCheck
        ' both rely on.
        Me.TreeViewCom.Nodes.Clear()
        Dim tnParent As TreeNode = Me.TreeViewCom.Nodes.Add("所有构件")
        Dim tnParentNode As TreeNode

        Dim tnChildNode As TreeNode
        Dim row As DataRow
        Dim ds As DataSet = Nothing

        ReportModule.g_db.SqlParameters.Clear()
        ' If the type query fails the tree keeps only the root: no manual-calculation node is
        ' added and no ticks are restored.
        If ReportModule.g_db.QueryInterfacePara("select id,cpttype from pub_cpt_type order by id", ds, "查询图层信息") = False Then
            Exit Sub
        End If

        For Each row In ds.Tables(0).Rows
            tnParentNode = tnParent.Nodes.Add(row.Item("cpttype"))
            ' Each type row becomes a category whose sub-nodes are the pub_cpt_class rows whose
            ' pid equals that type's id.
            AddSubNode(tnParentNode, row.Item("id"))
        Next

        ' The manual-calculation category follows the database categories with
        ' PubJssClass.sgCptClass as its only sub-node, so it can be picked like any sub-type.
        tnChildNode = tnParent.Nodes.Add("手工计算")
        tnParentNode = tnChildNode.Nodes.Add(PubJssClass.sgCptClass)

        tnParent.Expand()

        SetCptClssCheck()
    End Sub

    ''' <summary>
    ''' 设置构件树的勾选
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCptClssCheck()
        Dim tnParent As TreeNode, tnChildNode As TreeNode
        Dim i As Integer, j As Integer
        Dim bAllCheck As Boolean

        ' Ticks each sub-node whose text is a key in gjNameCol, and ticks a category only when all
        ' its sub-nodes were ticked; a category with no sub-nodes keeps bAllCheck True and is
        ' ticked as well.
        tnParent = Me.TreeViewCom.Nodes(0)
        bAllCheck = True

        For i = 0 To tnParent.Nodes.Count - 1
            tnChildNode = tnParent.Nodes(i)
            bAllCheck = True
            For j = 0 To tnChildNode.Nodes.Count - 1
                If ChaKanForm.gjNameCol.Contains(tnChildNode.Nodes(j).Text) Then
                    ' Setting Checked raises AfterCheck, but CheckNode returns at once for a leaf.
                    tnChildNode.Nodes(j).Checked = True
                Else
                    bAllCheck = False
                End If
            Next
            ' Ticking the category raises AfterCheck, and CheckNode then re-ticks its sub-nodes,
            ' which are already ticked here.
            If bAllCheck = True Then tnChildNode.Checked = True
        Next
    End Sub

    Private Sub AddSubNode(ByRef PNode As TreeNode, ByVal pid As Integer)
        Dim ds As DataSet = Nothing
        Dim tnNode As TreeNode
        Dim bAllCheck As Boolean = True

        ReportModule.g_db.SqlParameters.Clear()
        ReportModule.g_db.SqlParameters.Add(pid)
        ' pid fills the single ? placeholder. On a failed query the category node stays, without
        ' sub-nodes.
        If ReportModule.g_db.QueryInterfacePara("select typename from pub_cpt_class where pid=?", ds, "查询图层信息出错！") = False Then
            Exit Sub
        End If

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            tnNode = PNode.Nodes.Add(ds.Tables(0).Rows(i)("typename"))

        Next
    End Sub

    Private Sub TreeViewCom_Aftercheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewCom.AfterCheck
        '选中当前节点的所有子节点
        CheckNode(e.Node, e.Node.Checked)

    End Sub

    ''' <summary>
    ''' Pushes state down the whole subtree. Each Checked assignment also raises AfterCheck for that
    ''' child, which runs CheckNode on it again with the same state, so deeper levels are visited
    ''' more than once with the same result.
    ''' </summary>
    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        Dim i As Integer
        Dim tn As TreeNode
        ' A leaf has nothing to push down, which also ends the recursion.
        If Node.Nodes.Count = 0 Then
            Exit Sub
        End If

        For i = 0 To Node.Nodes.Count - 1
            Node.Nodes(i).Checked = state
            tn = Node.Nodes(i)
            If tn.Nodes.Count > 0 Then
                CheckNode(tn, tn.Checked)
            End If
        Next
    End Sub

    ''' <summary>
    ''' ResolveFloor's output feeds ResolveFloor1, whose output feeds the height split, so the
    ''' passes must run in this order. Items are added bottom floor first, the manual-calculation
    ''' item last, and ticks are restored only once every item exists.
    ''' </summary>
    Private Sub InitFloor()
        Dim TrueFloors As ArrayList '计算用到的所有自然层
        Dim uTrueFloors As ArrayList '匹配完图纸中实际起始标高后的不重复结果集
        Dim layerfrom As Integer
        Dim layerto As Integer

        TrueFloors = New ArrayList
        ResolveFloor(TrueFloors)

        uTrueFloors = New ArrayList
        ResolveFloor1(TrueFloors, uTrueFloors)

        layerfrom = 0
        layerto = 0

        For i = 0 To uTrueFloors.Count - 1
            ' Each text range is parsed back into numbers, with the foundation read as -100, which
            ' ResolveFloorByFloorHeight turns back into "基础层".
            layerfrom = PaperClass.Getlayerfrom(uTrueFloors.Item(i))
            layerto = PaperClass.Getlayerto(uTrueFloors.Item(i))
            ResolveFloorByFloorHeight(layerfrom, layerto)
        Next

        TreeviewFloor.Items.Add(PubJssClass.ShouG)
        SetFloorCheck()

    End Sub
    ''' <summary>
    ''' An item is ticked when its start floor lies inside any range saved in floorCol; its end
    ''' floor is not compared. Example: with 1~5 saved, items "1~2" and "3~5" are both ticked
    ''' (starts 1 and 3), while "6~8" is not.
    ''' </summary>
    Private Sub SetFloorCheck()
        Dim i As Integer
        Dim layerfrom As Integer
        Dim layerto As Integer
        Dim floordata As floorFromTo

        For i = 0 To Me.TreeviewFloor.Items.Count - 1

            If Me.TreeviewFloor.GetItemText(Me.TreeviewFloor.Items(i)) = PubJssClass.ShouG Then
                layerfrom = PubJssClass.SgFloornum
                layerto = PubJssClass.SgFloornum
            Else
                layerfrom = PaperClass.Getlayerfrom(Me.TreeviewFloor.GetItemText(Me.TreeviewFloor.Items(i)))
                layerto = PaperClass.Getlayerto(Me.TreeviewFloor.GetItemText(Me.TreeviewFloor.Items(i)))
            End If

            ' floorCol is read by 1-based index, from 1 to Count.
            For j = 1 To ChaKanForm.floorCol.Count
                floordata = ChaKanForm.floorCol(j)
                If layerfrom >= floordata.layerfrom And layerfrom <= floordata.layerto Then
                    TreeviewFloor.SetItemChecked(i, True)
                End If
            Next
        Next
    End Sub

    Private Sub ResolveFloorByFloorHeight(ByVal layerform As Integer, ByVal layerto As Integer)
        '根据起始所在层分解自然层成实际起始标高楼层
        Dim i As Integer, j As Integer, k As Integer, l As Integer, m As Integer, n As Integer
        Dim flootHeight As Integer
        Dim firstlayer As Integer
        Dim firstheight As Integer

        ' A single floor is listed as "n~n", except the foundation alone, which is listed as
        ' "基础层".
        If layerform = layerto Then
            If layerform = -100 Then
                TreeviewFloor.Items.Add("基础层")
            Else
                TreeviewFloor.Items.Add(layerform & "~" & layerto)
            End If

            Exit Sub
        End If

        m = 0
        ' A range starting at the foundation is walked from the lowest natural floor; the
        ' foundation joins that floor's run only when its height equals the lowest floor's height.
        If layerform = -100 Then
            firstlayer = PaperClass.GetMinLay
            flootHeight = PaperClass.GetFloorHeight(-100)
            firstheight = PaperClass.GetFloorHeight(firstlayer)

            If flootHeight = firstheight Then
                layerform = firstlayer
                ' Walks up while heights match the foundation; reaching layerto means the whole
                ' range is one run, "基础层~layerto". At the first floor with another height the
                ' foundation run closes one floor below it, and the general split resumes from
                ' that floor.
                For i = layerform To layerto
                    If i = 0 Then Continue For
                    If flootHeight = PaperClass.GetFloorHeight(i) Then
                        If i = layerto Then
                            TreeviewFloor.Items.Add("基础层" & "~" & layerto)
                            Exit Sub
                        End If
                    Else
                        ' Floor 0 does not exist, so the floor below 1 is written as -1.
                        TreeviewFloor.Items.Add("基础层" & "~" & If(i - 1 = 0, -1, i - 1))
                        layerform = i
                        Exit For
                    End If
                Next
                ' Splits layerform..layerto into runs of equal height; assigning i = j - 1 makes
                ' Next resume at j, the first floor of the next run. Example: floors 1 to 5 with
                ' heights 3000, 3000, 3300, 3300, 3300 give "1~2" at j = 3, then from 3 the inner
                ' loop finds no change and ends with j = 6, so "3~5" is added.
                For i = layerform To layerto
                    If i = 0 Then Continue For
                    flootHeight = PaperClass.GetFloorHeight(i)
                    m = 0
                    For j = i + 1 To layerto
                        If j = 0 Then Continue For
                        If flootHeight <> PaperClass.GetFloorHeight(j) Then
                            TreeviewFloor.Items.Add(i & "~" & If(j - 1 = 0, -1, j - 1))
                            i = j - 1
                            Exit For
                        End If
                    Next
                    ' j past layerto means no change was found up to the top, so the run closes at
                    ' layerto; when only the last floor differs, the next pass has an empty inner
                    ' loop and adds "layerto~layerto".
                    If j > layerto Then
                        TreeviewFloor.Items.Add(i & "~" & layerto)
                        Exit For
                    End If
                Next
            Else
                ' Heights differ, so the foundation is listed alone and the natural floors are
                ' split from the lowest one.
                TreeviewFloor.Items.Add("基础层")
                layerform = firstlayer
                For i = layerform To layerto
                    If i <> 0 Then
                        flootHeight = PaperClass.GetFloorHeight(i)
                        m = 0
                        For j = i + 1 To layerto
                            If j = 0 Then Continue For
                            If flootHeight <> PaperClass.GetFloorHeight(j) Then
                                TreeviewFloor.Items.Add(i & "~" & If(j - 1 = 0, -1, j - 1))
                                i = j - 1
                                Exit For
                            End If
                        Next
                        If j > layerto Then
                            TreeviewFloor.Items.Add(i & "~" & layerto)
                            Exit For
                        End If
                    End If
                Next
            End If

        Else
            ' Range without the foundation: the same equal-height split, with k holding the height
            ' of the run's first floor.
            k = 0
            For i = layerform To layerto
                If i <> 0 Then
                    k = PaperClass.GetFloorHeight(i)
                    m = 0
                    For j = i + 1 To layerto
                        If j = 0 Then Continue For
                        If k <> PaperClass.GetFloorHeight(j) Then
                            TreeviewFloor.Items.Add(i & "~" & If(j - 1 = 0, -1, j - 1))
                            i = j - 1
                            Exit For
                        End If
                    Next
                    If j > layerto Then
                        TreeviewFloor.Items.Add(i & "~" & layerto)
                        Exit For
                    End If
                End If
            Next

        End If
    End Sub

    Private Sub ResolveFloor(ByRef floors As ArrayList)
        '计算用到的所有自然层
        Dim Range_minlay As Integer
        Dim Range_maxlay As Integer
        Dim Range_flrfrom As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' Walks every natural floor from GetMinLay to GetMaxLay, skipping 0, with Range_flrfrom as
        ' the start of the open range (-100 for the foundation). On each floor the drawings of
        ' kinds 1, 2 and 3 are tried in turn; the first whose span does not contain Range_flrfrom
        ' closes the open range at the floor below and opens a new one here. While all three cover
        ' it the range stays open until GetMaxLay.
        floors.Clear()

        Range_minlay = PaperClass.GetMinLay
        Range_maxlay = PaperClass.GetMaxLay
        Range_flrfrom = -100
        i = 0
        j = 0
        k = 0

        For iflr As Integer = Range_minlay To Range_maxlay
            If iflr = 0 Then
                Continue For
            End If

            '砖墙
            i = PaperClass.GetPaperId(1, iflr)
            j = PaperClass.Getlayerfrom(i)
            k = PaperClass.Getlayerto(i)

            ' Example with floors -1 to 3: at -1 a brick drawing starting at -1 lies above -100,
            ' so "基础层" is added and -1 opens; at 1 a drawing spanning 1 to 3 starts above -1, and
            ' since the floor below 1 is 0 the closed range is just "-1"; if the other two
            ' drawings also cover 1, floors 2 and 3 keep it open and "1~3" is added at the top.
            If j > Range_flrfrom Or k < Range_flrfrom Then
                If Range_flrfrom = -100 Then
                    If iflr = Range_minlay Then
                        floors.Add("基础层")
                    Else
                        floors.Add("基础层" & "~" & (iflr - 1))
                    End If
                Else
                    If (iflr - 1) > Range_flrfrom Then
                        If (iflr - 1) = 0 Then
                            ' Floor 0 does not exist, so when this floor is 1 the range closes at
                            ' -1 (iflr - 2); a range that already starts at -1 is written as the
                            ' single floor "-1".
                            If Range_flrfrom < -1 Then floors.Add(Range_flrfrom & "~" & (iflr - 2)) Else floors.Add(CStr(Range_flrfrom))
                        Else
                            floors.Add(Range_flrfrom & "~" & (iflr - 1))
                        End If
                    Else
                        floors.Add(CStr(Range_flrfrom))
                    End If
                End If

                Range_flrfrom = iflr
                ' A range opened on the top floor is closed at once as a single floor.
                If iflr = Range_maxlay Then
                    floors.Add(CStr(Range_flrfrom))
                End If

                Continue For
            End If

            '砼墙
            i = PaperClass.GetPaperId(2, iflr)
            j = PaperClass.Getlayerfrom(i)
            k = PaperClass.Getlayerto(i)

            If j > Range_flrfrom Or k < Range_flrfrom Then
                If Range_flrfrom = -100 Then
                    If iflr = Range_minlay Then
                        floors.Add("基础层")
                    Else
                        floors.Add("基础层" & "~" & (iflr - 1))
                    End If
                Else
                    If (iflr - 1) > Range_flrfrom Then
                        floors.Add(Range_flrfrom & "~" & (iflr - 1))
                    Else
                        floors.Add(CStr(Range_flrfrom))
                    End If
                End If

                Range_flrfrom = iflr
                If iflr = Range_maxlay Then
                    floors.Add(CStr(Range_flrfrom))
                End If

                Continue For
            End If

            '楼板
            i = PaperClass.GetPaperId(3, iflr)
            j = PaperClass.Getlayerfrom(i)
            k = PaperClass.Getlayerto(i)

            If j > Range_flrfrom Or k < Range_flrfrom Then
                If Range_flrfrom = -100 Then
                    If iflr = Range_minlay Then
                        floors.Add("基础层")
                    Else
                        floors.Add("基础层" & "~" & (iflr - 1))
                    End If
                Else
                    If (iflr - 1) > Range_flrfrom Then
                        floors.Add(Range_flrfrom & "~" & (iflr - 1))
                    Else
                        floors.Add(CStr(Range_flrfrom))
                    End If
                End If

                Range_flrfrom = iflr
                If iflr = Range_maxlay Then
                    floors.Add(CStr(Range_flrfrom))
                End If
            Else
                ' All three drawings cover the open range; it is written out only on the top
                ' floor, as "start~top" or "基础层~top".
                If iflr = Range_maxlay Then
                    If Range_flrfrom = -100 Then
                        floors.Add("基础层~" & iflr)
                    Else
                        floors.Add(Range_flrfrom & "~" & iflr)
                    End If
                    Continue For
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Re-splits each range from ResolveFloor with the same open-range rule, using the spans
    ''' GetTQDByFloorNum returns for "框架柱", then "砼墙", then "梁板" on each floor. Each input range
    ''' restarts the open range at its own start, so no output range crosses two input ranges.
    ''' </summary>
    Private Sub ResolveFloor1(ByVal oldfloors As ArrayList, ByRef floors As ArrayList)
        floors.Clear()
        Dim Range_flrfrom As Integer
        Dim Range_flrto As Integer
        Dim tmp_flrfrom As Integer
        Dim tmp_flrto As Integer
        Range_flrfrom = 0
        Range_flrto = 0

        tmp_flrfrom = -100
        Dim j As Integer
        Dim k As Integer
        j = 0
        k = 0
        For i As Integer = 0 To oldfloors.Count - 1
            Range_flrfrom = PaperClass.Getlayerfrom(oldfloors.Item(i))
            Range_flrto = PaperClass.Getlayerto(oldfloors.Item(i))
            tmp_flrfrom = Range_flrfrom
            '楼层表中最低的自然层
            If Range_flrfrom = -100 Then
                ' A foundation range is walked from the lowest natural floor, while tmp_flrfrom
                ' keeps -100 so the first split writes "基础层".
                Range_flrfrom = PaperClass.GetMinLay
            End If

            ' If the start now lies above the end, only "基础层" is passed on.
            If Range_flrfrom > Range_flrto Then
                floors.Add("基础层")
                Continue For
            End If
            ' The end cannot be floor 0; it becomes -1.
            If Range_flrto = 0 Then Range_flrto = -1

            For iflr = Range_flrfrom To Range_flrto
                If iflr = 0 Then
                    Continue For
                End If

                PaperClass.GetTQDByFloorNum("框架柱", iflr, j, k)
                ' j = 0 means no span was found for this floor, and the whole current range is
                ' taken to cover it.
                If j = 0 Then
                    j = Range_flrfrom
                    k = Range_flrto
                End If

                If j > tmp_flrfrom Or k < tmp_flrfrom Then
                    If tmp_flrfrom = -100 Then
                        If iflr = Range_flrfrom Then
                            floors.Add("基础层")
                        Else
                            floors.Add("基础层" & "~" & (iflr - 1))
                        End If
                    Else
                        If (iflr - 1) > tmp_flrfrom Then
                            floors.Add(tmp_flrfrom & "~" & (iflr - 1))
                        Else
                            floors.Add(CStr(tmp_flrfrom))
                        End If
                    End If

                    tmp_flrfrom = iflr
                    If iflr = Range_flrto Then
                        floors.Add(CStr(tmp_flrfrom))
                    End If

                    Continue For
                Else
                    '砼墙
                    PaperClass.GetTQDByFloorNum("砼墙", iflr, j, k)
                    If j = 0 Then
                        j = Range_flrfrom
                        k = Range_flrto
                    End If

                    If j > tmp_flrfrom Or k < tmp_flrfrom Then
                        If tmp_flrfrom = -100 Then
                            If iflr = Range_flrfrom Then
                                floors.Add("基础层")
                            Else
                                floors.Add("基础层" & "~" & (iflr - 1))
                            End If
                        Else
                            If (iflr - 1) > tmp_flrfrom Then
                                floors.Add(tmp_flrfrom & "~" & (iflr - 1))
                            Else
                                floors.Add(CStr(tmp_flrfrom))
                            End If
                        End If

                        tmp_flrfrom = iflr
                        If iflr = Range_flrto Then
                            floors.Add(CStr(tmp_flrfrom))
                        End If

                        Continue For
                    Else
                        '楼板
                        PaperClass.GetTQDByFloorNum("梁板", iflr, j, k)
                        If j = 0 Then
                            j = Range_flrfrom
                            k = Range_flrto
                        End If

                        If j > tmp_flrfrom Or k < tmp_flrfrom Then
                            If tmp_flrfrom = -100 Then
                                If iflr = Range_flrfrom Then
                                    floors.Add("基础层")
                                Else
                                    floors.Add("基础层" & "~" & (iflr - 1))
                                End If
                            Else
                                If (iflr - 1) > tmp_flrfrom Then
                                    floors.Add(tmp_flrfrom & "~" & (iflr - 1))
                                Else
                                    floors.Add(CStr(tmp_flrfrom))
                                End If
                            End If

                            tmp_flrfrom = iflr
                            If iflr = Range_flrto Then
                                floors.Add(CStr(tmp_flrfrom))
                            End If
                        Else
                            ' All three spans cover the open range, which is written out only on
                            ' the range's last floor.
                            If iflr = Range_flrto Then
                                If tmp_flrfrom = -100 Then
                                    floors.Add("基础层" & "~" & iflr)
                                Else
                                    floors.Add(tmp_flrfrom & "~" & iflr)
                                End If
                                Continue For
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' 全选按钮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAll.Click
        Dim i As Integer
        ' An empty list returns at once; otherwise every item, the manual-calculation one
        ' included, is ticked.
        If TreeviewFloor.Items.Count = 0 Then
            Exit Sub
        End If

        For i = 0 To TreeviewFloor.Items.Count - 1
            TreeviewFloor.SetItemChecked(i, True)
        Next
    End Sub

    ''' <summary>
    ''' 全不选按钮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnNotAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNotAll.Click
        Dim i As Integer

        ' Unticks every item; nothing reaches floorCol until OK is pressed.
        If TreeviewFloor.Items.Count = 0 Then
            Exit Sub
        End If

        For i = 0 To TreeviewFloor.Items.Count - 1
            TreeviewFloor.SetItemChecked(i, False)
        Next

    End Sub
End Class
