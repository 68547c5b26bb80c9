' Fills the form's tree views and stage list with load-case data read through the shared g_db
' connection. GjTree_load and SWLGjTree_load rebuild a "通用工况" tree from load types, their IDs and
' an extra sgCptClass node. BindType builds a "阶段类型" tree from the classes found in a nested
' calculation-result collection. BindStageNameToComboBox fills chkComBoxStage with distinct Revit
' stage element names. AddTreenodeBySelectedStage turns the checked stages into stage-type nodes
' and then calls BindStageType, which adds class and case nodes under the existing nodes of
' tvType.Nodes(0), so that root must be built first.
Imports SqlDbOperating.SqlPublicModule
Imports ReportCommonLib.PubJssClass

Partial Public Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 通用工况 加载
    ''' </summary>
    Private Sub GjTree_load(ByRef treelist As TreeView)
        ' Each call rebuilds the tree from scratch. The "通用工况" root is added before any query
        ' runs, so a failed or empty query still leaves a bare root in the view.
        treelist.Nodes.Clear()
        Dim mytree As TreeNode
        mytree = treelist.Nodes.Add("通用工况")


        Dim mydata As DataSet = Nothing
        Dim sqltxt As String = "select a.条件名称 as myvalue,a.荷载类型 as reptype,b.荷载类型全称  as mytext from 特殊工况荷载参数表 a left join func.荷载类型对照表 b on a.荷载类型=b.荷载类型简称 order by reptype,myvalue"
        ' g_db is shared by every method here, so its parameter list is emptied before each query.
        g_db.SqlParameters.Clear()
        '从数据库中取出工程信息
        If g_db.QueryInterfacePara(sqltxt, mydata, "123456") Then
            ' With no case rows there is nothing to group, so the method disposes the set and
            ' returns with only the root in place.
            If mydata.Tables(0).Rows.Count = 0 Then
                mydata.Dispose()
                mydata = Nothing
                Return
            End If
            Dim mydata_1 As DataSet = Nothing

            '查询各专业的标准规范，构建荷载工况树
            sqltxt = "select ID as myvalue ,荷载类型简称 as reptype from func.荷载类型对照表 where 荷载类型简称 is not null  and ID not in (8,10,11,14,15)"
            g_db.SqlParameters.Clear()
            ' The excluded ID list is the only difference from SWLGjTree_load, which also leaves
            ' out ID 1.
            If g_db.QueryInterfacePara(sqltxt, mydata_1, "123456") Then
                If mydata_1.Tables(0).Rows.Count <> 0 Then
                    Dim reptype As New Collection '节点类型

                    Dim mp As New Collection

                    Dim ss As String
                    ' The first row seeds both the current group mp and its key ss, which is why
                    ' the loop below starts at row 1.
                    ss = mydata_1.Tables(0).Rows(0).Item(1)

                    Dim k As Integer

                    Dim c As String = mydata_1.Tables(0).Rows(0).Item(0)
                    mp.Add(c)
                    '将荷载类型下的所有荷载工况做成hash表
                    reptype.Add(mp, ss)
                    ' A row whose type is already a key is added to mp, the group created most
                    ' recently, not looked up by key. The grouping therefore holds only while rows
                    ' of one type arrive together. Example: rows (2,"A"), (3,"A"), (5,"B") give A
                    ' → {"2","3"} and B → {"5"}.
                    For k = 1 To mydata_1.Tables(0).Rows.Count - 1
                        If reptype.Contains(mydata_1.Tables(0).Rows(k).Item(1)) Then
                            mp.Add(CStr(mydata_1.Tables(0).Rows(k).Item(0)))
                        Else
                            ' A new type opens a fresh group that becomes the current mp for the
                            ' following rows.
                            mp = New Collection
                            reptype.Add(mp, mydata_1.Tables(0).Rows(k).Item(1))
                            mp.Add(CStr(mydata_1.Tables(0).Rows(k).Item(0)))
                        End If
                    Next
                    '下载构造树的节点
                    Dim sectionnode As TreeNode

                    ' For each case row whose myvalue matches a group key, a node labelled with
                    ' column 1 is added under the root, and that group's ID strings become its
                    ' children. Rows with no matching key add nothing.
                    For k = 0 To mydata.Tables(0).Rows.Count - 1
                        '荷载类型下，层次其父节点，如果他的父节点与荷载类型的值一样时，则将层次变为父节点的子节点，否则为mytree的每子节点。
                        If reptype.Contains(mydata.Tables(0).Rows(k).Item(0)) Then
                            '创建节点
                            sectionnode = mytree.Nodes.Add(CStr(mydata.Tables(0).Rows(k).Item(1)))

                            For Each mystr As String In CType(reptype.Item(CStr(mydata.Tables(0).Rows(k).Item(0))), Collection)

                                '荷载工况名称值
                                sectionnode.Nodes.Add(mystr)
                            Next

                        End If
                    Next
                    ' Expanding and disposing happen only on this path. When the ID query returns
                    ' no rows, the code skips straight to the class query.
                    mytree.Expand()
                    mydata.Dispose()
                    mydata = Nothing
                    mydata_1.Dispose()
                    mydata_1 = Nothing
                End If
                ' The class query only tests whether any rows exist. Its values are not read; a
                ' nonempty result just adds sgCptClass as one more child of the root.
                Dim classData As DataSet = Nothing
                sqltxt = "Select CPT_ExpressClass From tb_CPTSystemExpressConvert"
                g_db.SqlParameters.Clear()
                '从数据库中取出分类
                If g_db.QueryInterfacePara(sqltxt, classData, "123456") Then

                    ' An empty class table means the sgCptClass node is not added.
                    If classData.Tables(0).Rows.Count = 0 Then
                        classData.Dispose()
                        classData = Nothing
                        Return
                    End If
                    mytree.Nodes.Add(sgCptClass)
                    classData.Dispose()
                    classData = Nothing
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' 绝热管托工况  加载
    ''' </summary>
    Private Sub SWLGjTree_load(ByRef treelist As TreeView)
        ' Same flow as GjTree_load: clear the view, add the root, group IDs by load type, add case
        ' nodes, then add sgCptClass if the class table has rows.
        treelist.Nodes.Clear()
        Dim mytree As TreeNode
        mytree = treelist.Nodes.Add("通用工况")

        Dim mydata As DataSet = Nothing
        Dim sqltxt As String = "select a.条件名称 as myvalue,a.荷载类型 as reptype,b.荷载类型全称  as mytext from 特殊工况荷载参数表 a left join func.荷载类型对照表 b on a.荷载类型=b.荷载类型简称 order by reptype,myvalue"
        g_db.SqlParameters.Clear()
        '从数据库中取出工程信息
        If g_db.QueryInterfacePara(sqltxt, mydata, "123456") Then
            If mydata.Tables(0).Rows.Count = 0 Then
                mydata.Dispose()
                mydata = Nothing
                Return
            End If
            Dim mydata_1 As DataSet = Nothing

            '查询各专业的标准规范，构建荷载工况树
            sqltxt = "select ID as myvalue ,荷载类型简称 as reptype from func.荷载类型对照表 where 荷载类型简称 is not null  and ID not in (1,8,10,11,14,15)"
            g_db.SqlParameters.Clear()
            ' ID 1 is excluded here in addition to the IDs left out by GjTree_load.
            If g_db.QueryInterfacePara(sqltxt, mydata_1, "123456") Then
                If mydata_1.Tables(0).Rows.Count <> 0 Then
                    Dim reptype As New Collection '节点类型

                    Dim mp As New Collection

                    Dim ss As String
                    ss = mydata_1.Tables(0).Rows(0).Item(1)

                    Dim k As Integer

                    Dim c As String = mydata_1.Tables(0).Rows(0).Item(0)
                    mp.Add(c)
                    '将荷载类型下的所有荷载工况做成hash表
                    reptype.Add(mp, ss)
                    ' As above, an ID joins the group created last, so rows of one type must be
                    ' consecutive for the grouping to hold.
                    For k = 1 To mydata_1.Tables(0).Rows.Count - 1
                        If reptype.Contains(mydata_1.Tables(0).Rows(k).Item(1)) Then
                            mp.Add(CStr(mydata_1.Tables(0).Rows(k).Item(0)))
                        Else
                            mp = New Collection
                            reptype.Add(mp, mydata_1.Tables(0).Rows(k).Item(1))
                            mp.Add(CStr(mydata_1.Tables(0).Rows(k).Item(0)))
                        End If
                    Next
                    '下载构造树的节点
                    Dim sectionnode As TreeNode
                    For k = 0 To mydata.Tables(0).Rows.Count - 1
                        '荷载类型下，层次其父节点，如果他的父节点与荷载类型的值一样时，则将层次变为父节点的子节点，否则为mytree的每子节点。
                        If reptype.Contains(mydata.Tables(0).Rows(k).Item(0)) Then
                            '创建节点
                            sectionnode = mytree.Nodes.Add(CStr(mydata.Tables(0).Rows(k).Item(1)))

                            For Each mystr As String In CType(reptype.Item(CStr(mydata.Tables(0).Rows(k).Item(0))), Collection)

                                '荷载工况名称值
                                sectionnode.Nodes.Add(mystr)
                            Next

                        End If
                    Next
                    mytree.Expand()
                    mydata.Dispose()
                    mydata = Nothing
                    mydata_1.Dispose()
                    mydata_1 = Nothing
                End If
                Dim classData As DataSet = Nothing
                sqltxt = "Select CPT_ExpressClass From tb_CPTSystemExpressConvert"
                g_db.SqlParameters.Clear()
                '从数据库中取出分类
                If g_db.QueryInterfacePara(sqltxt, classData, "123456") Then

                    If classData.Tables(0).Rows.Count = 0 Then
                        classData.Dispose()
                        classData = Nothing
                        Return
                    End If
                    ' Reached only when the class table has at least one row.
                    mytree.Nodes.Add(sgCptClass)
                    classData.Dispose()
                    classData = Nothing
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' 根据阶段名称中的荷载工况设置加载阶段类型
    ''' </summary>
    Private Sub BindType(calcResult As Collection, tvType As TreeView)
        ' Null or empty input, or a missing tree view, leaves the view untouched.
        If calcResult Is Nothing OrElse calcResult.Count = 0 OrElse tvType Is Nothing Then
            Exit Sub
        End If
        ' The root is appended without clearing the view first, so a repeated call adds another
        ' "阶段类型" root. A failed or empty query leaves this root with no children.
        Dim rootNode As TreeNode = tvType.Nodes.Add("阶段类型")
        Dim mydata As DataSet = Nothing
        Dim sqltxt As String = "Select ID,条件名称,荷载类型 From 特殊工况荷载参数表"
        g_db.SqlParameters.Clear()
        '从数据库中取出工程信息
        If Not g_db.QueryInterfacePara(sqltxt, mydata, "123456") Then
            Exit Sub
        End If
        If mydata.Tables(0).Rows.Count = 0 Then
            mydata.Dispose()
            mydata = Nothing
            Exit Sub
        End If
        ' The results nest three levels deep: groups, subgroups, then CountRecClass records.
        ' Inside each subgroup, the Exit For stops after the first class not yet seen, so at most
        ' one new class is collected per subgroup. The key is the class itself, which keeps
        ' Collection.Add from failing on duplicates.
        Dim colCptClass As New Microsoft.VisualBasic.Collection
        For Each mygd As Microsoft.VisualBasic.Collection In calcResult
            For Each mySubcl As Microsoft.VisualBasic.Collection In mygd
                For Each myRec As CptLib.CountRecClass In mySubcl
                    If Not colCptClass.Contains(myRec.cptClass) Then
                        colCptClass.Add(myRec.cptClass, myRec.cptClass)

                        Exit For
                    End If
                Next
            Next
        Next
        ' Groups the collected classes by load type. Example: table rows (1,"X","T1") and
        ' (2,"Y","T1") with X and Y both collected give colStage "T1" → {"X","Y"}; a row whose
        ' name was not collected adds nothing.
        Dim colStage As New Microsoft.VisualBasic.Collection
        For i = 0 To mydata.Tables(0).Rows.Count - 1
            For Each mystr As String In colCptClass
                If mystr = mydata.Tables(0).Rows(i).Item(1) Then
                    Dim mycol As Microsoft.VisualBasic.Collection
                    If colStage.Contains(mydata.Tables(0).Rows(i).Item(2)) Then
                        mycol = colStage.Item(mydata.Tables(0).Rows(i).Item(2))
                        If Not mycol.Contains(mystr) Then
                            mycol.Add(mystr, mystr)
                        End If
                    Else
                        mycol = New Microsoft.VisualBasic.Collection
                        mycol.Add(mystr, mystr)
                        colStage.Add(mycol, mydata.Tables(0).Rows(i).Item(2))
                    End If
                End If
            Next
        Next

        If colStage Is Nothing Then
            Exit Sub
        End If
        ' A second pass over the same rows creates at most one child per load type. Rows are
        ' skipped when their name was not collected or their type has no group, and existing
        ' children are matched through their Tag.
        For k = 0 To mydata.Tables(0).Rows.Count - 1
            If Not colCptClass.Contains(mydata.Tables(0).Rows(k).Item(1)) OrElse Not colStage.Contains(mydata.Tables(0).Rows(k).Item(2)) Then
                Continue For
            End If
            Dim oldNode As Boolean = False
            For Each nd As TreeNode In rootNode.Nodes
                If CStr(nd.Tag) = mydata.Tables(0).Rows(k).Item(2) Then
                    oldNode = True
                    Exit For
                End If
            Next

            If oldNode Then
                Continue For
            End If
            ' Text and Tag both hold the load type, and the duplicate check above compares against
            ' Tag.
            Dim childNode As TreeNode = rootNode.Nodes.Add(mydata.Tables(0).Rows(k).Item(2))
            childNode.Tag = mydata.Tables(0).Rows(k).Item(2)
            Dim oldChildNode As Boolean = False
            ' The children are the class names grouped under this type. oldChildNode is not reset
            ' inside the loop, so once it turns True the remaining names of this group are
            ' skipped.
            For Each sName As String In colStage.Item(mydata.Tables(0).Rows(k).Item(2))
                For Each nd As Object In childNode.Nodes
                    If nd.Text = sName Then
                        oldChildNode = True
                        Exit For
                    End If
                Next
                If oldChildNode Then
                    Continue For
                End If
                Dim newChildNode As TreeNode = childNode.Nodes.Add(sName)
                newChildNode.Tag = sName
            Next
        Next
        rootNode.Expand()
        mydata.Dispose()
        mydata = Nothing
    End Sub

    ''' <summary>
    ''' 绑定所有阶段名称
    ''' </summary>
    Private Sub BindStageNameToComboBox(listStage As List(Of Autodesk.Revit.DB.Element))
        ' Null or empty input leaves the combo box as it is.
        If listStage Is Nothing OrElse listStage.Count = 0 Then
            Exit Sub
        End If
        Dim colStageName As New Microsoft.VisualBasic.Collection
        For Each walEle As Autodesk.Revit.DB.Element In listStage
            ' Blank names and names already seen in this list are skipped. The check covers only
            ' this call's list, not items already in the combo box.
            If String.IsNullOrWhiteSpace(walEle.Name) OrElse colStageName.Contains(walEle.Name) Then
                Continue For
            End If
            ' Each stage is added in the checked state, so every stage starts out selected.
            Me.chkComBoxStage.Properties.Items.Add(walEle.Name, True)
            colStageName.Add(walEle.Name, walEle.Name)
        Next
    End Sub

    ''' <summary>
    ''' 根据阶段设置加载阶段类型
    ''' </summary>
    Private Sub AddTreenodeBySelectedStage(isSwl As Boolean, isQDRule As Boolean, chkStageEdit As DevExpress.XtraEditors.CheckedComboBoxEdit, listStage As List(Of Autodesk.Revit.DB.Element), ByRef tvType As TreeView)
        ' Only a missing editor stops the method before the view is cleared. Once it is present,
        ' tvType is emptied and rebuilt around a new "阶段类型" root.
        If chkStageEdit Is Nothing Then
            Exit Sub
        End If
        tvType.Nodes.Clear()
        Dim rootNode As TreeNode = tvType.Nodes.Add("阶段类型")
        Dim colStageName As New Microsoft.VisualBasic.Collection '刷选后的选中阶段名称
        Dim colStageType As New Microsoft.VisualBasic.Collection '刷选后所有阶段设置下的不重复的阶段类型
        ' Only fully checked items count; unchecked and indeterminate items are ignored.
        For Each checkItem As DevExpress.XtraEditors.Controls.CheckedListBoxItem In chkStageEdit.Properties.Items
            If checkItem.CheckState <> CheckState.Checked Then
                Continue For
            End If
            '刷选用户选中的阶段名称
            If Not String.IsNullOrWhiteSpace(checkItem.Value) AndAlso Not colStageName.Contains(checkItem.Value) Then
                colStageName.Add(checkItem.Value, checkItem.Value)
            End If

            '获取该阶段名称下的所有阶段设置下的不重复的阶段类型
            For Each walEle As Autodesk.Revit.DB.Element In listStage
                ' Elements are matched to the checked value by name, ignoring case. Every element
                ' with that name contributes its stage types.
                If String.Compare(walEle.Name, CStr(checkItem.Value), True) <> 0 Then
                    Continue For
                End If
                ' GetStageTypeArray may return nothing or an empty array for an element; such
                ' elements add no types.
                Dim arrayType As String() = GetStageTypeArray(walEle)
                If arrayType Is Nothing OrElse arrayType.Length = 0 Then
                    Continue For
                End If
                For Each st As String In arrayType
                    ' Each type gets one node under the root, with the type as both text and Tag.
                    ' BindStageType later reads that Tag to match rows.
                    If Not colStageType.Contains(st) Then
                        colStageType.Add(st, st)
                        rootNode.Nodes.Add(st).Tag = st
                    End If
                Next
            Next
        Next
        ' The root's Tag holds the set of distinct types collected for the checked stages.
        rootNode.Tag = colStageType
        rootNode.Expand()
        '设置阶段类型节点
        BindStageType(isSwl, isQDRule, colStageName, tvType)
        tvType.ExpandAll()
        tvType.Refresh()
        Exit Sub
    End Sub

    ''' <summary>
    ''' 绑定阶段类型
    ''' </summary>
    Private Sub BindStageType(isSwl As Boolean, isQDRule As Boolean, colSelectedStageName As Microsoft.VisualBasic.Collection, ByRef tvType As TreeView)
        ' With no selected stage names there is nothing to match, so the nodes already built stay
        ' without children.
        If colSelectedStageName Is Nothing OrElse colSelectedStageName.Count = 0 Then
            Exit Sub
        End If
        Dim mydata As DataSet = Nothing
        Dim sqltxt As String = "Select ID,条件名称,荷载类型 From 特殊工况荷载参数表"
        g_db.SqlParameters.Clear()
        '从数据库中取出工况信息
        If Not g_db.QueryInterfacePara(sqltxt, mydata, "123456") Then
            Exit Sub
        End If
        If mydata.Tables(0).Rows.Count = 0 Then
            mydata.Dispose()
            mydata = Nothing
            Exit Sub
        End If
        ' Maps each condition name to its load type. When a name repeats, the first row read wins,
        ' because Dictionary.Add would throw on a second add.
        Dim dicStageType As New Dictionary(Of String, String)
        For Each myRow As DataRow In mydata.Tables(0).Rows
            If dicStageType.ContainsKey(myRow.Item("条件名称")) Then
                Continue For
            End If
            dicStageType.Add(myRow.Item("条件名称"), (myRow.Item("荷载类型")))
        Next

        Dim mydata_1 As DataSet = Nothing
        ' The excluded IDs depend on the flags. Without isSwl they are 8, 10, 11, 14 and 15. With
        ' isSwl and isQDRule they are 1, 8, 14 and 15, so 10 and 11 are kept. With isSwl alone
        ' they are 1, 8, 10, 11, 14 and 15.
        If Not isSwl Then
            sqltxt = "Select ID,荷载类型简称 From func.荷载类型对照表 where 荷载类型简称 is not null  and ID not in (8,10,11,14,15)"
        Else
            If isQDRule Then
                sqltxt = "Select ID,荷载类型简称 From func.荷载类型对照表 where 荷载类型简称 is not null  and ID not in (1,8,14,15)"
            Else
                sqltxt = "Select ID,荷载类型简称 From func.荷载类型对照表 where 荷载类型简称 is not null  and ID not in (1,8,10,11,14,15)"
            End If
        End If
        g_db.SqlParameters.Clear()
        '查询荷载工况列表
        If g_db.QueryInterfacePara(sqltxt, mydata_1, "123456") Then

            '按阶段名称、阶段类型、用户分类名称归集不重复的工况
            Dim dicStageType_ID As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Microsoft.VisualBasic.Collection)))
            ' These three variables hold the current level of a nesting that runs stage name →
            ' stage type → user class name → collection of condition names. They are reused row by
            ' row.
            Dim dic_Value_Of_Dic_Value_Key_Is_ID As Dictionary(Of String, Dictionary(Of String, Microsoft.VisualBasic.Collection)) = Nothing
            Dim dic_Value_Key_Is_ID As Dictionary(Of String, Microsoft.VisualBasic.Collection) = Nothing
            Dim col_Value_Key_Is_ID As Microsoft.VisualBasic.Collection = Nothing

            ' Each row's "父类的ID" is resolved to a Revit element in m_doc, and the element's name
            ' becomes the stage name. Rows with no element or a blank name are skipped.
            For Each rw As DataRow In mydata_1.Tables(0).Rows
                Dim wal As Autodesk.Revit.DB.Element = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(rw.Item("父类的ID"))))
                If wal Is Nothing Then
                    Continue For
                End If
                Dim stageName As String = wal.Name
                If String.IsNullOrWhiteSpace(stageName) Then
                    Continue For
                End If
                Dim userClassName As String = ""
                ' The row's "工况名称" must be a condition name known to dicStageType, which turns it
                ' into a stage type. Otherwise the row is dropped.
                Dim tempPubClassName As String = rw.Item("工况名称")

                If Not dicStageType.ContainsKey(tempPubClassName) Then
                    Continue For
                End If
                Dim stageType As String = dicStageType(tempPubClassName)
                Dim userCls As String = rw.Item("条件名称")
                ' The user class name comes from m_colSectionNameKeyIsClassname keyed by the row's
                ' "条件名称". Rows with no entry, or with a blank one, are skipped.
                If m_colSectionNameKeyIsClassname.Contains(userCls) Then
                    userClassName = m_colSectionNameKeyIsClassname(userCls)
                End If
                If String.IsNullOrWhiteSpace(userClassName) Then
                    Continue For
                End If
                ' Each missing level is created and stored before descending, so a new stage name,
                ' type or class starts empty and is then filled.
                If dicStageType_ID.ContainsKey(stageName) Then
                    dic_Value_Of_Dic_Value_Key_Is_ID = dicStageType_ID(stageName)
                Else
                    dic_Value_Of_Dic_Value_Key_Is_ID = New Dictionary(Of String, Dictionary(Of String, Microsoft.VisualBasic.Collection))
                    dicStageType_ID.Add(stageName, dic_Value_Of_Dic_Value_Key_Is_ID)
                End If
                If dic_Value_Of_Dic_Value_Key_Is_ID.ContainsKey(stageType) Then
                    dic_Value_Key_Is_ID = dic_Value_Of_Dic_Value_Key_Is_ID(stageType)
                Else
                    dic_Value_Key_Is_ID = New Dictionary(Of String, Microsoft.VisualBasic.Collection)
                    dic_Value_Of_Dic_Value_Key_Is_ID.Add(stageType, dic_Value_Key_Is_ID)
                End If
                If dic_Value_Key_Is_ID.ContainsKey(userClassName) Then
                    col_Value_Key_Is_ID = dic_Value_Key_Is_ID(userClassName)
                Else
                    col_Value_Key_Is_ID = New Microsoft.VisualBasic.Collection
                    dic_Value_Key_Is_ID.Add(userClassName, col_Value_Key_Is_ID)
                End If
                ' A condition name appears once per class. Contains guards the keyed Add, which
                ' would otherwise fail on a repeat.
                If col_Value_Key_Is_ID.Contains(userCls) Then
                    Continue For
                End If
                col_Value_Key_Is_ID.Add(userCls, userCls)
            Next

            ' Reads the first root of tvType, which AddTreenodeBySelectedStage built just before
            ' this call. Each child's Tag is the stage type to look up.
            Dim stageTypeNode As TreeNode = tvType.Nodes(0)
            Dim userClassNameNode As TreeNode = Nothing
            Dim stageTypeText As String = ""
            For Each chkNode As TreeNode In stageTypeNode.Nodes
                stageTypeText = chkNode.Tag
                Dim stageName As String = ""
                ' For each stage-type node, only stages the user checked and that have this type
                ' contribute nodes. Several stages can feed the same type node.
                For Each key As String In dicStageType_ID.Keys
                    stageName = key
                    If Not colSelectedStageName.Contains(stageName) Then
                        Continue For
                    End If
                    Dim dicStage As Dictionary(Of String, Dictionary(Of String, Microsoft.VisualBasic.Collection)) = dicStageType_ID(stageName)
                    If Not dicStage.ContainsKey(stageTypeText) Then
                        Continue For
                    End If
                    Dim dicUserClass As Dictionary(Of String, Microsoft.VisualBasic.Collection) = dicStage(stageTypeText)
                    For Each classNameKey As String In dicUserClass.Keys
                        '获取用户分类名称
                        Dim classNameNode As TreeNode = Nothing
                        ' When IsExistNode returns True, the node it returns through classNameNode
                        ' is reused. Otherwise a new class node is added, so classes shared by
                        ' several stages appear once.
                        If IsExistNode(chkNode, classNameKey, classNameNode) Then
                            userClassNameNode = classNameNode
                        Else
                            userClassNameNode = chkNode.Nodes.Add(classNameKey)
                            userClassNameNode.Tag = classNameKey
                        End If

                        ' Case names under a class node are added only when IsExistNode finds no
                        ' match, so repeats across stages are merged.
                        For Each pubClassName As String In dicUserClass(classNameKey)
                            Dim pubClassNode As TreeNode = Nothing
                            If IsExistNode(userClassNameNode, pubClassName, pubClassNode) Then
                                Continue For
                            End If
                            userClassNameNode.Nodes.Add(pubClassName).Tag = pubClassName
                        Next
                    Next
                Next
            Next

            ' Disposal happens only when the case query succeeded; on the failure path mydata is
            ' left as it is.
            mydata.Dispose()
            mydata = Nothing
            mydata_1.Dispose()
            mydata_1 = Nothing
        End If
    End Sub

End Class
