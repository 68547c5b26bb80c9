' Lets the user pick a source underground diaphragm wall on a floor level and copy its rebar
' settings to other diaphragm walls whose top-minus-bottom height matches it. On load the form
' copies the parent form's level and wall selection. Choosing a level stores that level's
' ElementId in ComboBoxEdit1.Tag and refills the wall list. Choosing a wall stores its id in
' ComboBoxEdit2.Tag and rebuilds a level-grouped tree of candidate walls. The Apply button reads
' those Tags and the checked leaf nodes, then copies database rows keyed by the source wall id to
' each target wall, shifting stored elevation ranges by the difference in wall heights.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports system.Math
Imports RebarFunc.CommandClass
Imports RebarFunc
Imports RebarEngine
Imports RevitLib
Imports RevitLib.RevitDBOClass
Imports ElevationLib.MemoryProperDataClass
Imports SqlDbOperating
''' <summary>
''' 应用到其他地下连续墙的窗体
''' </summary>
''' <remarks></remarks>
Public Class ApplyOtherWallForm
    ''' <summary>
    ''' Revit document used for every level and wall lookup in this form; it must be set before the
    ''' form loads.
    ''' </summary>
    Public doc As Document

    ''' <summary>
    ''' 创建钢筋的父窗体
    ''' </summary>
    ''' <remarks></remarks>
    Public NewUndergroundDiaphragmWallForm As UndergroundDiaphragmWallForm

    ''' <summary>
    ''' True only while Load copies the parent's selection; while it is set, LoadComboBoxEdit and
    ''' LoadComboBoxEdit2 do not auto-select their first item, so the parent's values are what end
    ''' up selected.
    ''' </summary>
    Private CSH As Boolean = False

    Private Sub ApplyOtherWallForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Raised before LoadComboBoxEdit and cleared only after both combo boxes have taken the
        ' parent's text and Tag.
        CSH = True
        LoadComboBoxEdit()
        '设定父窗体的选择项

        ComboBoxEdit1.Text = NewUndergroundDiaphragmWallForm.ComboBoxEdit1.Text
        ' The Tag carries the level ElementId as a string; later handlers convert it back with
        ' CType(..., Integer), so it must stay a numeric id string.
        ComboBoxEdit1.Tag = NewUndergroundDiaphragmWallForm.ComboBoxEdit1.Tag

        ' The parent's TreeView1 must have a selected node here, otherwise SelectedNode is Nothing
        ' and reading its Text fails.
        ComboBoxEdit2.Text = NewUndergroundDiaphragmWallForm.TreeView1.SelectedNode.Text
        ComboBoxEdit2.Tag = NewUndergroundDiaphragmWallForm.TreeView1.SelectedNode.Tag
        CSH = False
    End Sub
    ''' <summary>
    ''' 加载层高线
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadComboBoxEdit()
        Dim listFloor As New List(Of FloorDefinition)
        listFloor = GetRevitFloor(doc)
        Dim listLevel As List(Of Element) = RebarPublicClass.GetAllLevels(PubModule.m_doc)
        ' Pairs each floor with the next one, so n floors give n-1 entries and zero or one floor
        ' gives none. For example, floor number 1 at -10 with the next floor at -5 gives
        ' "构造筋:标高1(-10.000/-5.000)".
        For i As Integer = 0 To listFloor.Count - 2
            Dim FloorDef As FloorDefinition = listFloor(i)
            Dim FloorDef2 As FloorDefinition = listFloor(i + 1)
            Dim sTemp As String = "构造筋:标高" & FloorDef.Number & "(" & FormatNumber(FloorDef.mElevation, 3, TriState.True) & "/" & FormatNumber(FloorDef2.mElevation, 3, TriState.True) & ")"
            ComboBoxEdit1.Properties.Items.Add(sTemp)
        Next
        ' During Load nothing is auto-selected, because the parent's level text is applied right
        ' after this returns.
        If CSH = True Then

        Else
            If ComboBoxEdit1.Properties.Items.Count > 0 Then
                ComboBoxEdit1.SelectedIndex = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' 层高线变化
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboBoxEdit1_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBoxEdit1.SelectedValueChanged
        ' The floor list is rebuilt here because the combo box stores only label text, and the
        ' selected label has to be matched back to its FloorDefinition.
        Dim listFloor As New List(Of FloorDefinition)
        listFloor = GetRevitFloor(doc)
        Dim listLevel As List(Of Element) = RebarPublicClass.GetAllLevels(PubModule.m_doc)
        For i As Integer = 0 To listFloor.Count - 2
            Dim FloorDef As FloorDefinition = listFloor(i)
            Dim FloorDef2 As FloorDefinition = listFloor(i + 1)
            Dim sTemp As String = "构造筋:标高" & FloorDef.Number & "(" & FormatNumber(FloorDef.mElevation, 3, TriState.True) & "/" & FormatNumber(FloorDef2.mElevation, 3, TriState.True) & ")"
            ' The match is by exact text, so this label format must stay identical to the ones
            ' built in LoadComboBoxEdit and LoadTreeList.
            If sTemp = ComboBoxEdit1.Text Then
                '得到所有该标高下的墙图元
                ComboBoxEdit1.Tag = FloorDef.mElementId.ToString
                ' An empty list means "list every diaphragm wall on the selected level" (see
                ' LoadComboBoxEdit2).
                LoadComboBoxEdit2(New List(Of Element))
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' 加载墙选择
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadComboBoxEdit2(ListWall As List(Of Element))
        ' The Tag is cleared together with the items so that Apply reports "目标墙选择不正确" until a wall
        ' is chosen again.
        ComboBoxEdit2.Properties.Items.Clear()
        ComboBoxEdit2.Tag = Nothing
        Dim Level1 As Level = doc.GetElement(New ElementId(CType(ComboBoxEdit1.Tag, Integer)))
        ' Exits with the list left empty when the stored level id resolves to no element.
        If Level1 Is Nothing Then Exit Sub
        ' An empty list triggers a fresh query of all walls on the level; a non-empty list comes
        ' from the search button and is shown as given.
        If ListWall.Count = 0 Then
            ListWall = GetRevitElementClass.GetElementByClassName(doc, "地下连续墙", Level1) '获取该楼层上的墙
        End If
        For Each elem3 In ListWall
            ' The item text is "Name:Id)". ComboBoxEdit2_SelectedValueChanged and LoadTreeList
            ' build the same string, so any change here must be made there too.
            ComboBoxEdit2.Properties.Items.Add(elem3.Name & ":" & elem3.Id.ToString & ")")
        Next
        ' Outside Load the first wall is auto-selected, which fires
        ' ComboBoxEdit2_SelectedValueChanged and builds the tree.
        If CSH = True Then

        Else
            If ComboBoxEdit2.Properties.Items.Count > 0 Then
                ComboBoxEdit2.SelectedIndex = 0
            Else
                ComboBoxEdit2.Tag = Nothing
            End If
        End If

    End Sub


    ''' <summary>
    ''' 墙变化
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboBoxEdit2_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBoxEdit2.SelectedValueChanged
        ' Re-queries every wall on the level, not only the filtered search list, and finds the id
        ' by matching the displayed text.
        Dim Level1 As Level = doc.GetElement(New ElementId(CType(ComboBoxEdit1.Tag, Integer)))

        Dim ListWall = GetRevitElementClass.GetElementByClassName(doc, "地下连续墙", Level1) '获取该楼层上的墙
        For Each elem3 In ListWall
            If ComboBoxEdit2.Text = elem3.Name & ":" & elem3.Id.ToString & ")" Then
                ' Stores the source wall id as a string; LoadTreeList and Apply convert it back to
                ' an ElementId.
                ComboBoxEdit2.Tag = elem3.Id.ToString
                LoadTreeList() '生成树
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' 生成树
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadTreeList()
        ' Clears the old tree first, so picking another source wall does not add duplicate nodes.
        TreeList1.ClearNodes()

        Dim listFloor As New List(Of FloorDefinition)
        listFloor = GetRevitFloor(doc)
        Dim listLevel As List(Of Element) = RebarPublicClass.GetAllLevels(PubModule.m_doc)
        ' The tree has exactly three levels: this root, one node per floor pair, and one leaf per
        ' candidate wall. Button_Apply_Click walks exactly that depth.
        Dim RootNode As DevExpress.XtraTreeList.Nodes.TreeListNode = TreeList1.AppendNode(New Object() {"同楼层上地下连续墙"}, -1) '在集合的顶点添加根节点


        Dim Height1 As Integer = 0
        Dim Height0 As Integer = 0
        Dim CurrentWall = doc.GetElement(New ElementId(CType(ComboBoxEdit2.Tag, Integer)))
        ' The shared colComponentProper collection is replaced with an empty one before this
        ' height read, as it is before the other reads here.
        colComponentProper = New Microsoft.VisualBasic.Collection
        GetWallAbsoluteUDHeight(doc, CurrentWall, Height0, Height1) '地下连续墙
        ' This difference is the key for finding candidates. For example, a source wall giving
        ' 5000 and 1000 has key 4000, and a wall giving 6000 and 2000 also has key 4000 and is
        ' listed, even though it sits at a different elevation.
        Dim WallTopHeight As Integer = Height0 - Height1

        For i As Integer = 0 To listFloor.Count - 2
            Dim FloorDef As FloorDefinition = listFloor(i)
            Dim FloorDef2 As FloorDefinition = listFloor(i + 1)
            Dim sTemp As String = "构造筋:标高" & FloorDef.Number & "(" & FormatNumber(FloorDef.mElevation, 3, TriState.True) & "/" & FormatNumber(FloorDef2.mElevation, 3, TriState.True) & ")"
            ' A floor node is added even if none of its walls qualify, so some floor nodes can
            ' have no children.
            Dim TreeNode1 As DevExpress.XtraTreeList.Nodes.TreeListNode = RootNode.Nodes.Add(New Object() {sTemp}) '第二层
            '得到所有该标高下的地下连续墙图元
            Dim Level1 As Level = doc.GetElement(FloorDef.mElementId)
            Dim ListWall = GetRevitElementClass.GetElementByClassName(doc, "地下连续墙", Level1) '获取该楼层上的墙
            For Each elem3 In ListWall
                ' The source wall itself is never offered as a target.
                If elem3.Id.ToString = CStr(ComboBoxEdit2.Tag) Then Continue For
                '判断两个墙的顶标高是否相等
                Dim Height11 As Integer = 0
                Dim Height2 As Integer = 0
                colComponentProper = New Microsoft.VisualBasic.Collection()
                GetWallAbsoluteUDHeight(doc, elem3, Height11, Height2) '地下连续墙
                Dim WallTopHeight1 As Integer = Height11 - Height2
                ' Walls with a different top-minus-bottom difference are left out of the tree
                ' entirely.
                If WallTopHeight <> WallTopHeight1 Then Continue For
                Dim sTemp1 As String = elem3.Name & ":" & elem3.Id.ToString & ")"
                Dim TreeNode3 As DevExpress.XtraTreeList.Nodes.TreeListNode = TreeNode1.Nodes.Add(New Object() {sTemp1})
                ' The leaf Tag holds the wall id string that Apply converts back to an ElementId.
                TreeNode3.Tag = elem3.Id.ToString
            Next

        Next
        TreeList1.ExpandAll()
    End Sub
    ''' <summary>
    ''' 树状图选择
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        '设置选中节点的子节点的选中状态
        BaseControlLib.ControlHelper.TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        '设置父节点的选中状态
        BaseControlLib.ControlHelper.TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    ''' <summary>
    ''' 应用到其他墙
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_Apply_Click(sender As Object, e As EventArgs) Handles Button_Apply.Click
        ' A Nothing Tag means no source wall is selected, for example after a reset on a level
        ' that has no walls.
        If ComboBoxEdit2.Tag Is Nothing Then
            MsgBox("目标墙选择不正确！")
            Exit Sub
        End If
        Dim ListTargetElement As New List(Of Element)
        ' Only third-level nodes (wall leaves) are read. Checking a root or floor node counts only
        ' through the child propagation done in TreeList1_AfterCheckNode.
        For Each Tree1 As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.Nodes
            For Each Tree2 As DevExpress.XtraTreeList.Nodes.TreeListNode In Tree1.Nodes
                For Each Tree3 As DevExpress.XtraTreeList.Nodes.TreeListNode In Tree2.Nodes
                    If Tree3.Checked = True Then
                        Dim Ielem As Element = doc.GetElement(New ElementId(CType(Tree3.Tag, Integer)))
                        If Ielem IsNot Nothing Then
                            ListTargetElement.Add(Ielem)
                        End If
                    End If
                Next
            Next
        Next
        ' Nothing is written unless at least one existing target wall is checked.
        If ListTargetElement.Count = 0 Then
            MsgBox("请在右侧树状列表选择应用墙！")
            Exit Sub
        End If
        Dim CurrentWall = doc.GetElement(New ElementId(CType(ComboBoxEdit2.Tag, Integer)))
        ' The copy is refused when the source wall has its height-change flag set.
        If UndergroundDiaphragmWallForm.IsChangeWallHeigh(doc, CurrentWall) Then
            MsgBox("源墙设置的与层高相关，不可应用")
            Exit Sub
        End If

        Dim sSQL = ""
        Dim DataSet1 As New DataSet
        '一如果有修改了墙高则更新目标墙是否调整了层高线

        For Each elem1 In ListTargetElement
            ' For targets whose height-change flag is set, the flag is reset to 0 in Base_Wall and
            ' the wall's current offsets, read from the model, are written back to TopOffsetFloor1
            ' and BottomOffsetFloor1.
            If UndergroundDiaphragmWallForm.IsChangeWallHeigh(doc, elem1) Then
                sSQL = "update Base_Wall Set IsChangeWallHeigh=" & "0" & " Where ElementId = " & elem1.Id.ToString
                SqlPublicModule.g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)
                Dim dTopOffset As Double = 0
                Dim dBottomOffset As Double = 0
                colComponentProper = New Microsoft.VisualBasic.Collection()
                GetWallAbsoluteUDHeight(doc, elem1, dTopOffset, dBottomOffset)

                sSQL = "Update Base_Wall Set TopOffsetFloor1=@TopOffsetFloor1,BottomOffsetFloor1=@BottomOffsetFloor1" &
                    " Where ElementId = @ElementId"

                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(elem1.Id.ToString, Nothing, Nothing, Nothing)
                SqlPublicModule.g_db.SqlParameters.Add(dBottomOffset, Nothing, Nothing, Nothing)
                SqlPublicModule.g_db.SqlParameters.Add(dTopOffset, Nothing, Nothing, Nothing)
                SqlPublicModule.g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)
            End If
        Next

        Dim GaoChengChaz As Integer = 0
        Dim GaoChengChaz2 As Integer = 0
        colComponentProper = New Microsoft.VisualBasic.Collection
        ' GaoChengChaz2, the second value returned for the source wall, is the baseline that each
        ' target's value is subtracted from when elevation ranges are shifted below.
        GetWallAbsoluteUDHeight(doc, CurrentWall, GaoChengChaz, GaoChengChaz2) '地下连续墙

        If CheckBox_JBSZ.Checked = True Then
            ' Longitudinal bar properties (type 1) of the source wall are fetched once and then
            ' applied to every target.
            Dim nDataIndex As Integer = SqlRebarData.GetRevitidByInsId(CurrentWall.Id.IntegerValue)


            Dim nPropertyType As Integer = 1 ''纵筋

            Dim propArray = SqlRebarData.GetDbPropertyArray(nDataIndex, CurrentWall.Id.IntegerValue, nPropertyType, Nothing, Nothing, False)
            Dim coll1 = propArray.ToCollection

            For Each elem1 In ListTargetElement '应用到新的墙中
                Dim Mq As Integer = coll1.Count
                ' Microsoft.VisualBasic.Collection is 1-based, so the loop runs from 1 to Count;
                ' each item is a string array where index 1 is the value name and index 2 is the
                ' property name.
                For i As Integer = 1 To Mq
                    Dim saArr() As String = coll1.Item(i)

                    Dim PropertyName As String = saArr(2)

                    Dim PropNanme As String = ""
                    Dim SelectDataTable As String = "地下连续墙"
                    Dim SelectDataTableField As String = ""
                    Dim PropertyValueName As String = saArr(1)
                    ' Only the four left/right top/bottom elevation labels map to a Base_Wall
                    ' offset field; any other value name leaves the field empty.
                    Select Case saArr(1)
                        Case "左上标高"
                            SelectDataTableField = "TopOffsetFloor1"
                        Case "左下标高"
                            SelectDataTableField = "BottomOffsetFloor1"
                        Case "右上标高"
                            SelectDataTableField = "TopOffsetFloor2"
                        Case "右下标高"
                            SelectDataTableField = "BottomOffsetFloor2"
                    End Select

                    Dim rowID As Integer = DBOperationClass.GetTableNextID("cpt_item_rebar_propertyValue")

                    sSQL = "Insert Into cpt_item_rebar_propertyValue(id,propName,PropVale1,PropInsTable,PropInsFieldName) values('" &
                                   rowID & "','" & PropertyName & "','" & PropNanme & "','" & SelectDataTable & "','" & SelectDataTableField & "')"
                    ' Writes the property value name and property name for the target wall id;
                    ' this call is what copies each property row.
                    SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(elem1.Id.IntegerValue, PropertyValueName, PropertyName)

                Next
            Next

        End If


        ' Horizontal distribution bar rows in CODING_ITEM are copied from the source wall to each
        ' target. If the source has no rows, the targets are left untouched.
        If CheckBox_SPFBJ.Checked = True Then '水平分布筋
            sSQL = "select * FROM CODING_ITEM WHERE WALL_ID ='" & CurrentWall.Id.ToString & "'"
            DataSet1 = New DataSet

            SqlPublicModule.g_db.QueryInterfacePara(sSQL, DataSet1, "")


            If Not DataSet1 Is Nothing AndAlso DataSet1.Tables.Count <> 0 Then
                If DataSet1.Tables(0).Rows.Count = 0 Then
                Else '如果有修改了墙高则更新目标墙是否调整了层高线

                    For Each elem1 In ListTargetElement '应用到新的墙中
                        Dim GaoChengChaza As Integer = 0
                        Dim GaoChengChaz2a As Integer = 0
                        GetWallAbsoluteUDHeight(doc, elem1, GaoChengChaza, GaoChengChaz2a) '地下连续墙
                        ' Existing target rows are deleted before inserting, so applying twice
                        ' replaces the rows instead of duplicating them.
                        sSQL = "DELETE FROM CODING_ITEM WHERE WALL_ID ='" & elem1.Id.ToString & "'"
                        SqlPublicModule.g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)
                        For Each DataR In DataSet1.Tables(0).Rows
                            ' The shift is the source height minus the target height, so a target
                            ' with the same value keeps its ranges unchanged.
                            Dim GaoChengChazD As Double = GaoChengChaz2 - GaoChengChaz2a
                            Dim GaoChengStr As String = CStr(DataR("GaoCheng"))
                            Dim GaoCheng2 As String = ""
                            ' GaoCheng must have the form "a~b" for the split below to give two
                            ' parts. For example, with source -12000 and target -11500 the shift
                            ' is -500, and "-3.500~-1.200" becomes "-3.000~-0.700" (×1000, minus
                            ' the shift, ÷1000, three decimals).
                            If GaoChengChazD <> 0 AndAlso GaoChengStr <> "" Then  '肯定是需要调整的
                                Dim AA() As String = GaoChengStr.Split("~")
                                Dim A11 = CDbl(AA(0)) * 1000
                                Dim A22 = CDbl(AA(1)) * 1000
                                Dim A11a = FormatNumber((A11 - GaoChengChazD) / 1000, 3, True) '转换单位mm
                                Dim A22a = FormatNumber((A22 - GaoChengChazD) / 1000, 3, True) '转换单位mm
                                GaoCheng2 = A11a & "~" & A22a
                            Else
                                ' A zero shift or an empty range string is copied as it is.
                                GaoCheng2 = GaoChengStr
                            End If


                            ' The values are added in order after Clear, and ExecSQLPara receives
                            ' them together with this statement.
                            sSQL = "insert into CODING_ITEM (WALL_ID,GaoCheng,HoudHou,filePath,BuJinHuoFuJing,duiHao) VALUES(@WALL_ID,@GaoCheng,@HoudHou,@filePath,@BuJinHuoFuJing,@duiHao)"
                            SqlPublicModule.g_db.SqlParameters.Clear()
                            SqlPublicModule.g_db.SqlParameters.Add(elem1.Id.ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(DataR("HoudHou").ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(GaoCheng2, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(DataR("filePath").ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(DataR("BuJinHuoFuJing").ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(DataR("duiHao").ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)
                        Next
                    Next

                End If
            End If
        End If

        ' Vertical distribution bars follow the same delete-then-insert and range-shift scheme,
        ' using CODING_ItemC and its C-suffixed columns.
        If CheckBox_CZFBJ.Checked = True Then '垂直分布筋
            sSQL = "select * FROM CODING_ItemC WHERE WALL_ID ='" & CurrentWall.Id.ToString & "'"
            DataSet1 = New DataSet
            SqlPublicModule.g_db.QueryInterfacePara(sSQL, DataSet1, "")
            If Not DataSet1 Is Nothing AndAlso DataSet1.Tables.Count <> 0 Then
                If DataSet1.Tables(0).Rows.Count = 0 Then
                Else '如果有修改了墙高则更新目标墙是否调整了层高线
                    For Each elem1 In ListTargetElement '应用到新的墙中
                        Dim GaoChengChaza As Integer = 0
                        Dim GaoChengChaz2a As Integer = 0
                        GetWallAbsoluteUDHeight(doc, elem1, GaoChengChaza, GaoChengChaz2a) '地下连续墙

                        sSQL = "DELETE FROM CODING_ItemC WHERE WALL_ID ='" & elem1.Id.ToString & "'"
                        SqlPublicModule.g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)
                        For Each DataR In DataSet1.Tables(0).Rows
                            Dim GaoChengChazD As Double = GaoChengChaz2 - GaoChengChaz2a
                            Dim GaoChengStr As String = CStr(DataR("GaoChengC"))
                            Dim GaoCheng2 As String = ""
                            ' Same range shift as for horizontal bars, applied to the GaoChengC
                            ' column.
                            If GaoChengChazD <> 0 AndAlso GaoChengStr <> "" Then
                                Dim AA() As String = GaoChengStr.Split("~")
                                Dim A11 = CDbl(AA(0)) * 1000
                                Dim A22 = CDbl(AA(1)) * 1000
                                Dim A11a = FormatNumber((A11 - GaoChengChazD) / 1000, 3, True) '转换单位mm
                                Dim A22a = FormatNumber((A22 - GaoChengChazD) / 1000, 3, True) '转换单位mm
                                GaoCheng2 = A11a & "~" & A22a
                            Else
                                GaoCheng2 = GaoChengStr
                            End If


                            sSQL = "insert into CODING_ItemC (WALL_ID,GaoChengC,HoudHouC,filePathc,BuJinHuoFuJingC,duiHaoc) VALUES(@WALL_ID,@GaoChengC,@HoudHouC,@filePathc,@BuJinHuoFuJingC,@duiHaoc)"
                            SqlPublicModule.g_db.SqlParameters.Clear()
                            SqlPublicModule.g_db.SqlParameters.Add(elem1.Id.ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(DataR("HoudHouC").ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(GaoCheng2, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(DataR("filePathc").ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(DataR("BuJinHuoFuJingC").ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(DataR("duiHaoC").ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)
                        Next
                    Next
                End If
            End If
        End If

        ' Tie bars follow the same scheme with CODING_ItemLJ, which has no duiHao column and uses
        ' BuJinHuoFuJingGJ.
        If CheckBox_LJ.Checked = True Then '拉筋
            sSQL = "select * FROM CODING_ItemLJ WHERE WALL_ID ='" & CurrentWall.Id.ToString & "'"
            DataSet1 = New DataSet
            SqlPublicModule.g_db.QueryInterfacePara(sSQL, DataSet1, "")
            If Not DataSet1 Is Nothing AndAlso DataSet1.Tables.Count <> 0 Then
                If DataSet1.Tables(0).Rows.Count = 0 Then
                Else '如果有修改了墙高则更新目标墙是否调整了层高线
                    For Each elem1 In ListTargetElement   '应用到新的墙中
                        Dim GaoChengChaza As Integer = 0
                        Dim GaoChengChaz2a As Integer = 0
                        GetWallAbsoluteUDHeight(doc, elem1, GaoChengChaza, GaoChengChaz2a) '地下连续墙
                        sSQL = "DELETE FROM CODING_ItemLJ WHERE WALL_ID ='" & elem1.Id.ToString & "'"
                        SqlPublicModule.g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)
                        For Each DataR In DataSet1.Tables(0).Rows
                            Dim GaoChengChazD As Double = GaoChengChaz2 - GaoChengChaz2a
                            Dim GaoChengStr As String = CStr(DataR("GaoCheng"))
                            Dim GaoCheng2 As String = ""
                            ' Same "a~b" range shift as above, applied to the tie-bar GaoCheng
                            ' column.
                            If GaoChengChazD <> 0 AndAlso GaoChengStr <> "" Then  '肯定是需要调整的
                                Dim AA() As String = GaoChengStr.Split("~")
                                Dim A11 = CDbl(AA(0)) * 1000
                                Dim A22 = CDbl(AA(1)) * 1000
                                Dim A11a = FormatNumber((A11 - GaoChengChazD) / 1000, 3, True) '转换单位mm
                                Dim A22a = FormatNumber((A22 - GaoChengChazD) / 1000, 3, True) '转换单位mm
                                GaoCheng2 = A11a & "~" & A22a
                            Else
                                GaoCheng2 = GaoChengStr
                            End If


                            sSQL = "insert into CODING_ItemLJ (WALL_ID,GaoCheng,HoudHou,filePath,BuJinHuoFuJingGJ) VALUES(@WALL_ID,@GaoCheng,@HoudHou,@filePath,@BuJinHuoFuJingGJ)"
                            SqlPublicModule.g_db.SqlParameters.Clear()
                            SqlPublicModule.g_db.SqlParameters.Add(elem1.Id.ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(DataR("HoudHou").ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(GaoCheng2, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(DataR("filePath").ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.SqlParameters.Add(DataR("BuJinHuoFuJingGJ").ToString, Nothing, Nothing, Nothing)
                            SqlPublicModule.g_db.ExecSQLPara(sSQL, True, "", CommandType.Text)
                        Next
                    Next
                End If
            End If
        End If

        If CheckBox_HJJ.Checked Then '环梁筋
        End If

        If CheckBox_QTGJ.Checked Then '其他构件
        End If

        ' Reached after every selected category has been processed, including categories where the
        ' source had no rows.
        MsgBox("应用完毕！")
    End Sub

    Private Sub Button_Close_Click(sender As Object, e As EventArgs) Handles Button_Close.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 进入搜索框
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBox_Search_Enter(sender As Object, e As EventArgs) Handles TextBox_Search.Enter
        ' The gray placeholder text is cleared on entry so the user types into an empty box.
        If TextBox_Search.Text = "名称/ID搜索" Then
            TextBox_Search.Text = ""
            TextBox_Search.ForeColor = System.Drawing.Color.Black
        End If
    End Sub
    ''' <summary>
    ''' 离开搜索框
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBox_Search_Leave(sender As Object, e As EventArgs) Handles TextBox_Search.Leave
        ' An empty box on leaving gets the gray placeholder back, which Button_Search_Click treats
        ' as "no search".
        If TextBox_Search.Text = "" Then
            TextBox_Search.Text = "名称/ID搜索"
            TextBox_Search.ForeColor = System.Drawing.Color.Gray
        End If

    End Sub
    ''' <summary>
    ''' 搜索
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_Search_Click(sender As Object, e As EventArgs) Handles Button_Search.Click
        Dim str = TextBox_Search.Text
        ' The placeholder text means no search term was entered.
        If str = "名称/ID搜索" Then Exit Sub
        Dim Level1 As Level = doc.GetElement(New ElementId(CType(ComboBoxEdit1.Tag, Integer)))
        If Level1 Is Nothing Then Exit Sub
        ' The search covers only walls on the currently selected level.
        Dim ListWall = GetRevitElementClass.GetElementByClassName(doc, "地下连续墙", Level1).ToList '获取该楼层上的墙
        Dim ListWall2 As New List(Of Element)
        For Each elem1 In ListWall
            ' A wall matches when its name contains the text (case-sensitive) or when the text
            ' equals its id exactly.
            If elem1.Name.Contains(str) OrElse str = elem1.Id.ToString Then
                ListWall2.Add(elem1)
            End If

        Next
        ' When nothing matches, the current wall list is left unchanged.
        If ListWall2.Count = 0 Then
            MsgBox("无符合条件的墙！")
            Exit Sub
        End If
        ' The non-empty match list is shown directly, without a new level query.
        LoadComboBoxEdit2(ListWall2)
    End Sub
    ''' <summary>
    ''' 还原
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_Reduction_Click(sender As Object, e As EventArgs) Handles Button_Reduction.Click
        ' Restores the placeholder, then the empty list makes LoadComboBoxEdit2 reload every wall
        ' on the level.
        TextBox_Search.Text = "名称/ID搜索"
        TextBox_Search.ForeColor = System.Drawing.Color.Gray
        LoadComboBoxEdit2(New List(Of Element))
    End Sub
End Class
