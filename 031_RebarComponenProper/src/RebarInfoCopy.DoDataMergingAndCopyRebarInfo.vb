' Copies data from another Revit model into the open document in up to two steps chosen by the
' caller. The first step opens the control file named in TextBox_PathRvt and copies five span
' parameters onto the same element ids, limited to the checked beam categories and checked levels.
' The second step sorts the checked elements into beam, wall and slab lists and logs into a
' temporary database at the TextBox_PathCxt path. It then runs a series of Copy* routines and
' copies four annotation parameters from linkedDoc into doc. The form fields ErrorText, doc and
' RevitClass.IsOpenDoc are shared, so an error stored by the first step stops the second step
' before anything is written.
Imports Autodesk.Revit.DB
Imports BaseControlLib.Progress
Imports DevExpress.Data.Extensions
Imports DevExpress.XtraTreeList.Nodes
Imports GraphicsMathLib.M3
Imports RebarComponenProper.RebarKeyDal
Imports RebarEngine
Imports RebarFunc
Imports RevitLib
Imports RevitLib.RevitDBOClass
Imports SqlDB

Partial Public Class RebarInfoCopy
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' doc 中打开实例表导入更新
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="args"></param>
    Sub DoDataMerging(app As Autodesk.Revit.UI.UIApplication, args() As Object)

        ' The span step is decided by args(0) and the rebar step by args(1).
        Dim IsExcelImport As Boolean = CType(args(0), Boolean)
        ' Both flags may be true; the span step then runs first, and any message it stores in
        ' ErrorText makes CopyRebarInfo stop before doing work.
        Dim IsDone = CType(args(1), Boolean)

        If IsExcelImport Then
            CopyGirderSpanSetting()
        End If

        If IsDone Then
            CopyRebarInfo()
        End If
    End Sub

    ''' <summary>
    ''' 梁按跨段长设置
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CopyGirderSpanSetting()
        Dim linkDocument As Document
        ' The flag stays raised for the whole method, and the Finally block lowers it again even
        ' when a step exits early or throws.
        RevitClass.IsOpenDoc = True

        Try
            '验证是否勾选类别节点
            Dim CheckedParentNodes As New List(Of String)
            Dim UnCheckedNodes As New List(Of String)
            Dim DicChildNodes As New Dictionary(Of String, List(Of String))

            ' GetCheckedParentNodes fills all three collections from each top-level category node,
            ' but only CheckedParentNodes is read below.
            For s As Integer = 0 To TLClass.Nodes.Count - 1
                Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = TLClass.Nodes(s)
                GetCheckedParentNodes(node, CheckedParentNodes, UnCheckedNodes, DicChildNodes)
            Next

            ' Nothing has been opened or started yet, so an early exit needs no cleanup beyond the
            ' Finally block.
            If CheckedParentNodes.Count = 0 Then
                MsgBox("请勾选需要进行拷贝的梁轴网 ", vbOKOnly, "Revit")
                Exit Sub
            End If

            '获取到当前文档下所有的符合勾选类型的构件
            Dim checkedClass As New List(Of String)
            ' Only checked codes containing this beam substring are kept, so walls or slabs
            ' checked in the same tree are ignored by this step.
            For Each code As String In CheckedParentNodes
                If code.Contains("平法，梁，一跨一数") Then
                    checkedClass.Add(code)
                End If
            Next

            '符合要求的构件id
            Dim AllElementIds As New List(Of ElementId)
            Dim LevelList As New List(Of Level)

            '获取勾选标高下，符合要求的构件
            For i As Integer = 0 To TreeList_Level.Nodes.Count - 1
                Dim parentNodes As TreeListNode = TreeList_Level.Nodes(i)
                For j As Integer = 0 To parentNodes.Nodes.Count - 1
                    If parentNodes.Nodes(j).CheckState = CheckState.Checked Then
                        Dim levelname As Level = CType(doc.GetElement(CType(parentNodes.Nodes(j).Tag, ElementId)), Level)
                        LevelList.Add(levelname)
                    End If
                Next
            Next

            If LevelList.Count = 0 Then
                MsgBox("请勾选标高", vbOKOnly, "Revit")
                Exit Sub
            End If

            '获取到符合前面要求的构件id，现在获取当前选择标高的构件id

            For Each level1 As Level In LevelList
                ' AddRange does not remove duplicates, so an id matched by two codes or levels is
                ' written twice with the same values.
                For Each wallcode As String In checkedClass
                    '获得当前文档各标高填充的所有的符合勾选的梁类别的构件id
                    AllElementIds.AddRange(RevitLib.GetRevitElementClass.GetElementIdByClassName(doc, wallcode, level1).ToList)
                Next
            Next

            Dim rvtDir As String = Me.TextBox_PathRvt.Text
            ' When CheckBox_LKHB is on alone, the message is shown at once; in any other mode it
            ' is kept in ErrorText for CopyRebarInfo to show.
            If rvtDir Is Nothing OrElse rvtDir = "" Then
                If CheckBox_LKHB.Checked = True And CheckBox_GJHB.Checked = False Then
                    MsgBox("请选择联控文件", vbOKOnly, "Revit")
                Else
                    ErrorText = "请选择联控文件"
                End If
                Exit Sub
            End If
            ' The progress window is used only in the LKHB-only mode, and every later Close call
            ' checks the same condition.
            If CheckBox_LKHB.Checked = True And CheckBox_GJHB.Checked = False Then
                SingleProgress.Start()
            End If

            Try
                ' IsOpenDoc is raised just around OpenDocumentFile and lowered right after it, so
                ' a successful open does not leave the flag set for the copy below.
                RevitClass.IsOpenDoc = True
                linkDocument = app.OpenDocumentFile(rvtDir)
                RevitClass.IsOpenDoc = False
            Catch ex As Exception
                ' If the control file cannot be opened, nothing is written and the error is
                ' reported the same way as a missing control file.
                If CheckBox_LKHB.Checked = True And CheckBox_GJHB.Checked = False Then
                    SingleProgress.Close()
                    MsgBox(ex.Message, vbOKOnly, "Revit")
                Else
                    ErrorText = ex.Message
                End If
                Exit Sub
            End Try
            ' The transaction belongs to doc; linkDocument is only read from.
            Dim trans1 As New Transaction(doc, "复制联控构件信息")
            Try
                ' One transaction covers all elements, so a failure on any element rolls back
                ' every property already set and the error is reported.
                trans1.Start()
                ' Ids collected from doc are looked up by the same number in the control file, and
                ' ids missing there are skipped without a message.
                For Each id1 As ElementId In AllElementIds
                    Dim ele1 As Element = linkDocument.GetElement(id1)
                    If ele1 Is Nothing Then
                        Continue For
                    End If
                    Dim ele11 As Element = doc.GetElement(id1)
                    ' Each of the five parameters is read as a string and written unchanged,
                    ' including blank values.
                    Dim str As String = RevitDBOClass.GetPropertyValue(ele1, "平法，梁，按跨段长设置", linkDocument)
                    RevitDBOClass.SetPropertyValue(ele11, "平法，梁，按跨段长设置", str, doc)
                    str = RevitDBOClass.GetPropertyValue(ele1, "梁跨号", linkDocument)
                    RevitDBOClass.SetPropertyValue(ele11, "梁跨号", str, doc)
                    str = RevitDBOClass.GetPropertyValue(ele1, "起点相连梁跨", linkDocument)
                    RevitDBOClass.SetPropertyValue(ele11, "起点相连梁跨", str, doc)
                    str = RevitDBOClass.GetPropertyValue(ele1, "终点相连梁跨", linkDocument)
                    RevitDBOClass.SetPropertyValue(ele11, "终点相连梁跨", str, doc)
                    str = RevitDBOClass.GetPropertyValue(ele1, "梁拆分段", linkDocument)
                    RevitDBOClass.SetPropertyValue(ele11, "梁拆分段", str, doc)
                Next
                trans1.Commit()
            Catch ex As Exception
                trans1.RollBack()
                If CheckBox_LKHB.Checked = True And CheckBox_GJHB.Checked = False Then
                    SingleProgress.Close()
                    MsgBox(ex.Message, vbOKOnly, "Revit")
                Else
                    ErrorText = ex.Message
                End If
                Exit Sub
            End Try
            ' In the LKHB-only mode the form closes after the elapsed-time message; in combined
            ' mode it stays open so the rebar step can run.
            If CheckBox_LKHB.Checked = True And CheckBox_GJHB.Checked = False Then
                SingleProgress.Close()
                Dim tiems As String = SingleProgress.GetNumTime()
                MsgBox("复制联控构件信息完成！" & tiems, vbOKOnly, "Revit")
                Me.Close()
            End If

        Finally
            RevitClass.IsOpenDoc = False
        End Try
    End Sub

    ''' <summary>
    ''' 复制钢筋信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CopyRebarInfo()

        ' Both shared dictionaries are recreated on every run, so nothing from an earlier copy
        ' carries over.
        Pub_cpt_itemDic = New Dictionary(Of String, String)
        ins_cpt_itemDic = New Dictionary(Of String, String)

        Dim Pub_cpt_itemDic_cxt = New Dictionary(Of String, String)
        Dim ins_cpt_itemDic_cxt = New Dictionary(Of String, String)
        FloorListId = New List(Of String)
        Dim girderList = New List(Of String)
        Dim wallList = New List(Of String)
        Dim stairList = New List(Of String)
        Dim LevelList As New List(Of Level)
        ' The same checked level children feed FloorListId as id strings and LevelList as Level
        ' objects.
        For i As Integer = 0 To TreeList_Level.Nodes.Count - 1
            Dim ParentNodes As TreeListNode = TreeList_Level.Nodes(i)
            For j As Integer = 0 To ParentNodes.Nodes.Count - 1
                If ParentNodes.Nodes(j).CheckState = CheckState.Checked Then
                    FloorListId.Add(CType(ParentNodes.Nodes(j).Tag, ElementId).ToString)
                    Dim checkedLevel As Level = CType(doc.GetElement(CType(ParentNodes.Nodes(j).Tag, ElementId)), Level)
                    LevelList.Add(checkedLevel)
                End If
            Next
        Next

        If LevelList.Count = 0 Then
            ' Only in the GJHB-only mode is a message shown; otherwise the method returns
            ' silently.
            If CheckBox_LKHB.Checked = False And CheckBox_GJHB.Checked = True Then
                MsgBox("请勾选标高", vbOKOnly, "Revit")
            End If
            Exit Sub
        End If

        If TextBox_PathCxt.Text Is Nothing OrElse TextBox_PathCxt.Text.ToString = "" Then
            ' ErrorText is put before the path message, so a stored span-step error is shown
            ' together with it.
            MsgBox(ErrorText & "请选择存储路径", vbOKOnly, "Revit")
            Exit Sub
        End If

        ' Any error kept by the span step stops the copy here, before the progress window starts.
        If ErrorText IsNot Nothing And ErrorText <> "" Then
            MsgBox(ErrorText, vbOKOnly, "Revit")
            Exit Sub
        End If

        MarqueeTimeProgress.Start()
        MarqueeTimeProgress.SetTipInfo("复制需要导出的构件信息")

        ' Level ids are kept as strings so an element's level can be matched with Contains.
        Dim LevelName As New List(Of String) '取构件所在的标高用于统计

        Try
            For Each selLevel In LevelList
                LevelName.Add(selLevel.Id.ToString)
            Next

            Dim boundarys As New List(Of String)
            Dim class_list = GetCheckedClassName()

            Dim ListElementId As New List(Of ElementId)

            ' Each key is the id of an element whose "平法构件分类" value decides the bucket for every
            ' id in its list.
            For Each classPair As KeyValuePair(Of String, List(Of String)) In class_list
                '获取目标构件
                Dim ele As Element = PubModule.m_doc.GetElement(New ElementId(CInt(classPair.Key)))

                Dim KeyProp1 As String = RevitLib.RevitDBOClass.GetProperValue(ele, PubModule.m_doc, "平法构件分类")
                ' Dictionary.Add throws on a repeated key, and the same holds for girder_id below;
                ' the outer Catch then shows the message.
                Pub_cpt_itemDic_cxt.Add(classPair.Key, KeyProp1)
                For Each girder_id As String In classPair.Value
                    Dim elem As Element = PubModule.m_doc.GetElement(New ElementId(CInt(girder_id)))

                    ' Only elements whose level is checked go into the bucket lists, but every
                    ' element is still recorded in ins_cpt_itemDic_cxt and ListElementId.
                    Dim elemLevel As Level = RevitFloorClass.GetElemFloorLevel(PubModule.m_doc, elem, LevelList)
                    '需要导出的梁加入单独统计列表中
                    If LevelName.Contains(elemLevel.Id.ToString) Then
                        If KeyProp1.Contains("平法，梁，一跨一数") Then
                            ' Example: a class value containing "平法，梁，一跨一数" sends its ids to
                            ' girderList, unless the whole value equals "平法，梁，吊筋".
                            If KeyProp1 <> "平法，梁，吊筋" Then
                                girderList.Add(girder_id.ToString)
                            End If
                        End If
                        If KeyProp1.Contains("平法，墙") Then
                            wallList.Add(girder_id.ToString)
                        End If
                        ' Cast-in-place and structural slabs both go into stairList, which is
                        ' later passed to CopyStair.
                        If KeyProp1.Contains("现浇板") OrElse KeyProp1.Contains("结构板") Then
                            stairList.Add(girder_id.ToString)
                        End If
                        ' boundarys gets every element on a checked level, whatever its category,
                        ' and is passed to CopyTygj.
                        boundarys.Add(girder_id.ToString)
                    End If
                    '所有的klx进行属性提取
                    ins_cpt_itemDic_cxt.Add(girder_id, KeyProp1)
                    ListElementId.Add(elem.Id)
                Next
            Next

            '创建特征值Datatable
            Dim dt As New DataTable()
            dt.Columns.Add("属性名称", GetType(System.String))
            dt.Columns.Add("标准值", GetType(System.String))
            dt.Columns.Add("提取值", GetType(System.String))

            ' The temporary database login must come before the Copy* routines that follow.
            temp_db.DbLogin(TextBox_PathCxt.Text, "TEMP_FILE_NAME")

            '1.复制mdb数据库Gj_Def_Gjzs_Table(钢筋定额表)
            CopyDefalueGjzsTable()
            cxtfilelist.Add(TextBox_PathCxt.Text)


            CopyPub_cpt_item(dt, Pub_cpt_itemDic_cxt, ins_cpt_itemDic_cxt)
            '2.复制Ins_cpt_item
            CopyIns_cpt_item()
            '3.复制Ins_cpt_item_rebar_property
            CopyIns_cpt_item_rebar_property()
            ' ListElementId holds all elements from every checked class, including those on
            ' unchecked levels.
            Copylay_cpt_item_rebar_property(ListElementId)

            '7.复制Gj_Ins_Gjzs_cjinfo
            CopyGj_ins_gjzs_cjinfo()

            '8.复制Gj_Ins_Gjzs_gjinfo
            CopyGj_ins_gjzs_gjinfo()

            '9.复制Type_CalcSet、Type_NodeSet
            CopyTypeCalcsetAndNodeSet("0")
            ' Called once with "0" and once with "1".
            CopyTypeCalcsetAndNodeSet("1")

            '10.复制Calc_Set、Node_Set
            CopyCalcsetAndNodeSet("梁", ListElementId)
            ' Called once for "梁" and once for "板" with the same id list.
            CopyCalcsetAndNodeSet("板", ListElementId)

            CopyWallOpening()
            CopyEditedBeam()

            CopyUnderWall(wallList)
            CopyStair(stairList)
            '6.复制Rebar_part_proper中梁所有类型
            CopyGirder_rebar_part_proper(girderList)
            CopyTygj(boundarys)
            CopyOther(Pub_cpt_itemDic_cxt)


            ' Values are read from linkedDoc and written to doc; blank or whitespace source values
            ' are skipped, so the target keeps what it had.
            Dim doctrans As New Autodesk.Revit.DB.Transaction(PubModule.m_doc, "复制图元属性")
            doctrans.Start()
            Try
                For Each class_key As KeyValuePair(Of String, List(Of String)) In class_list
                    For Each girder_id In class_key.Value
                        Dim pld_elementId As New ElementId(CInt(girder_id))
                        Dim pld As Element = linkedDoc.GetElement(pld_elementId)
                        Dim textnote_str As String = RevitLib.RevitDBOClass.GetPropertyValue(pld, "原位标注", linkedDoc)

                        Dim textnote_str1 As String = RevitLib.RevitDBOClass.GetPropertyValue(pld, "平法构件名称", linkedDoc)

                        Dim elesecondearm As String = RevitLib.RevitDBOClass.GetPropertyValue(pld, "旋转角度", linkedDoc)
                        Dim elesecondearm1 As String = RevitLib.RevitDBOClass.GetPropertyValue(pld, "是否拾取", linkedDoc)

                        Dim id As Element = doc.GetElement(pld_elementId)

                        If Not String.IsNullOrWhiteSpace(textnote_str) Then
                            RevitLib.RevitDBOClass.SetPropertyValue(id, "原位标注", textnote_str, doc)
                        End If

                        If Not String.IsNullOrWhiteSpace(textnote_str1) Then
                            RevitLib.RevitDBOClass.SetPropertyValue(id, "平法构件名称", textnote_str1, doc)
                        End If

                        If Not String.IsNullOrWhiteSpace(elesecondearm) Then
                            RevitLib.RevitDBOClass.SetPropertyValue(id, "旋转角度", elesecondearm, doc)
                        End If

                        If Not String.IsNullOrWhiteSpace(elesecondearm1) Then
                            RevitLib.RevitDBOClass.SetPropertyValue(id, "是否拾取", elesecondearm1, doc)
                        End If
                    Next
                Next
                doctrans.Commit()
            Catch ex As Exception
                doctrans.RollBack()
                ' The rethrow reaches the outer Catch, which closes the progress window and shows
                ' the message.
                Throw ex
            End Try

            MarqueeTimeProgress.close()
            Dim train As String = MarqueeTimeProgress.GetNumTime()
            ' Example: 10 recorded elements and 3 table rows give "成功导入7个构件，未导入3个构件", and then a
            ' dialog lists the 3 rows.
            If dt.Rows.Count > 0 Then
                MsgBox("复制信息完成！成功导入" & (ins_cpt_itemDic_cxt.Count - dt.Rows.Count).ToString & "个构件，未导入" & dt.Rows.Count.ToString & "个构件" & train, vbOKOnly, "Revit")
                Dim re As New CopyErrorFrm
                re.GridControl1.DataSource = dt
                re.Button1.Visible = False
                re.ShowDialog()
            Else
                MsgBox("复制信息完成！导入" & (ins_cpt_itemDic_cxt.Count - dt.Rows.Count).ToString & "构件成功" & train, vbOKOnly, "Revit")

            End If
        Catch ex As Exception
            '关闭进度条
            MarqueeTimeProgress.close()
            ' A ProgressException produces no message box; any other exception is shown.
            If Not TypeOf ex Is BaseControlLib.Exceptions.ProgressException Then
                MsgBox(ex.Message, MsgBoxStyle.Information, "Revit")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Walks four tiers of TLClass and reads only checked fourth-tier nodes, whose Tag holds an
    ''' element id key and its list of element ids; a repeated key makes Add throw.
    ''' </summary>
    Private Function GetCheckedClassName() As Dictionary(Of String, List(Of String))
        Dim dic As New Dictionary(Of String, List(Of String))
        For Each level1 As DevExpress.XtraTreeList.Nodes.TreeListNode In TLClass.Nodes
            For Each level2 As DevExpress.XtraTreeList.Nodes.TreeListNode In level1.Nodes
                '标高下有分类
                For Each level3 As DevExpress.XtraTreeList.Nodes.TreeListNode In level2.Nodes
                    '如果节点是选中的 获取分离的数据
                    For Each Node1 As DevExpress.XtraTreeList.Nodes.TreeListNode In level3.Nodes
                        If Node1.Checked Then
                            Dim paras = CType(Node1.Tag, KeyValuePair(Of String, List(Of String)))
                            dic.Add(paras.Key, paras.Value)
                        End If
                    Next
                Next
            Next
        Next
        Return dic
    End Function

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        ' IsShow is cleared before the form closes.
        IsShow = False
        Close()
    End Sub

    Private Sub Expand_Click(sender As Object, e As EventArgs) Handles Expand.Click
        '遍历所有节点
        If TLClass Is Nothing Then Exit Sub
        TLClass.ExpandAll
    End Sub

    '收起 折叠到第一层
    Private Sub Shrink_Click(sender As Object, e As EventArgs) Handles Shrink.Click
        If TLClass Is Nothing Then Exit Sub
        ' Collapses every node below the first tier, so only the top categories stay open.
        TLClass.CollapseToLevel(1)
    End Sub


End Class
