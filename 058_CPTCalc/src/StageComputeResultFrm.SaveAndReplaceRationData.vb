' Builds and replaces the material rows of the stage ration TreeList, and keeps the ration tables
' in the database in step with it. Each node holds a 12-cell row: ids in cells 0 and 1, number in
' 2, sequence index in 3, name, spec and unit in 4–6, cell 7, transform value in 8, rounded
' quantity in 9, formula text in 10, and owning material id in 11 (-1 for a top-level row). The
' two BindRationByCLB overloads fill the tree, either from the material dictionaries or from
' stored StageRationData. ReplaceRationData swaps one node: it works out a transform value,
' gathers delete keys with GetNeedDeleteRationData, and rebuilds the node with its children. It
' then picks a table from the selected tab, gets the next id from GetTableMaxID, deletes the old
' rows, writes the new subtree through SaveRationData, and reloads the matching in-memory
' dictionary.
Imports System.Windows.Forms
Imports ReportCommonLib
Imports DevExpress.XtraTreeList
Imports SqlDbOperating
Imports BaseControlLib
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' literal in the hand-built SQL
    ''' below. Nothing is passed back unchanged.
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal text As String) As String
        If text Is Nothing Then Return text
        Return text.Replace("'", "''")
    End Function

	''' <summary>
	''' 保存数据问题
	''' </summary>
	''' <param name="node"></param>
	''' <remarks></remarks>
	Private Sub SaveRationData(ByVal node As TreeListNode,
							   ByVal isZdy As Boolean,
							   ByVal srd As Global.ReportCommonLib.StageRationData,
							   ByVal tableName As String,
							   ByRef count As Integer)
        ' count is ByRef and is shared across the recursion, so rows get consecutive ids in
        ' pre-order. For example, with count 5 and a node with two children, the ids are 5, 6 and
        ' 7, and the caller sees 8 afterwards.
        srd.id = count
        ' Cells are read by position and converted implicitly. Cells 1, 2 and 4–11 fill the second
        ' half of the insert, after the fields copied from srd.
        Dim materialCatalogID As Integer = node(1)
        Dim materialNo As String = node(2)
        Dim materialName As String = node(4)
        Dim materialUnit As String = node(5)
        Dim materialLoss As String = node(6)
        Dim materialTransformUnit As Double = 0
        ' Cells 7 and 9 go into unquoted numeric slots, so a blank or non-numeric value becomes 0
        ' rather than breaking the statement.
        If Not String.IsNullOrWhiteSpace(node(7)) Then
            If IsNumeric(node(7)) = True Then
                materialTransformUnit = node(7)
            End If
        End If
        Dim materialComputeMethod As String = node(8)
        Dim materialTransformValue As Double = 0
        If Not String.IsNullOrWhiteSpace(node(9)) Then
            If IsNumeric(node(9)) = True Then
                materialTransformValue = node(9)
            End If
        End If
        Dim materialComputeValue As String = node(10)
        ' Cell 11 holds -1 for a top-level row, or the id of the material a child row belongs to.
        ' This value becomes part of the delete key used in ReplaceRationData.
        Dim materialParentID As Integer = node(11)   '记录该人材机所属材料ID

        ' The insert gives no column list, so the 17 values must match the table's column order
        ' exactly. Text slots are quoted and escaped, and numeric slots are written as-is.
        Dim strSql As String = String.Format("insert into " & tableName & " values({0},'{1}','{2}',{3},{4},'{5}','{6}',{7},'{8}','{9}','{10}','{11}','{12}',{13},{14},'{15}',{16})",
                     srd.id,
                     EscapeSqlText(srd.classname),
                     EscapeSqlText(srd.itemName),
                     srd.materialID,
                     srd.materialCatalogID,
                     EscapeSqlText(srd.materialNo),
                     EscapeSqlText(srd.materialName),
                     materialCatalogID,
                     EscapeSqlText(materialNo),
                     EscapeSqlText(materialName),
                     EscapeSqlText(materialUnit),
                     EscapeSqlText(materialLoss),
                     EscapeSqlText(materialComputeMethod),
                     materialTransformUnit,
                     materialTransformValue,
                     EscapeSqlText(materialComputeValue),
                     materialParentID)
        ' The statement carries its values inline, so any parameters left on the shared g_db from
        ' an earlier call are cleared first.
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)

        '计算表的id
        count += 1

        ' Children are written after their parent, and each one takes the next id from the shared
        ' count.
        If node.Nodes.Count > 0 Then
            For Each nd As TreeListNode In node.Nodes
                SaveRationData(nd, isZdy, srd, tableName, count)
            Next
        End If
    End Sub
	''' <summary>
	''' 获取表格的最大ID
	''' </summary>
	''' <param name="tableName"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetTableMaxID(ByVal tableName As String) As Integer
        ' Returns 1 when the name is blank, when the query fails, or when the table is empty (max
        ' is null). Otherwise it returns max+1, so a highest id of 41 gives 42.
        If String.IsNullOrWhiteSpace(tableName) = True Then
            Return 1
        End If
        Dim ds As DataSet = Nothing
        Dim sql As String = "select max(id) from " & tableName
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "") = False Then
            Return 1
        End If
        ' The result column is looked up by the name "max(id)", so the provider must label the
        ' unaliased aggregate that way.
        If IsDBNull(ds.Tables(0).Rows(0)("max(id)")) = True Then
            Return 1
        End If
        Return ds.Tables(0).Rows(0)("max(id)") + 1
    End Function
	''' <summary>
	''' 是否存在定额编号
	''' </summary>
	''' <param name="deNo">定额编号</param>
	''' <param name="dgvDEName">定额名称控件 Datagridview</param>
	''' <returns>是否存在</returns>
	''' <remarks></remarks>
	Private Function IsExistDENumber(ByVal deNo As String, ByVal dgvDEName As DataGridView)
        ' Compares cell 1 of each grid row with deNo. No return type is declared, so the Boolean
        ' comes back as Object.
        If dgvDEName.RowCount = 0 Then Return False
        For Each dgvRow As DataGridViewRow In dgvDEName.Rows
            If dgvRow.Cells(1).Value = deNo Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' 根据材料表信息 添加指定数量配比明细
    ''' </summary>
    ''' <param name="clb">材料表信息</param>
    ''' <param name="matTransformUnit">相应的转换单位</param>
    ''' <param name="index">序号</param>
    ''' <param name="calcValue">工程量</param>
    ''' <param name="tempTlRation">添加明细的TreeList控件</param>
    ''' <remarks></remarks>
    Private Sub BindRationByCLB(ByVal clb As CLB, ByVal matTransformUnit As Double, ByRef index As Integer, ByVal calcValue As Double, ByRef tempTlRation As TreeList)
        ' Cell 3 takes index as it arrives, and only child rows increment it. Because index is
        ' ByRef, the caller continues numbering after the last child. For example, index 3 with
        ' two accepted children gives 3, 4 and 5, and index ends at 5.
        Dim FirstData(11) As String
        FirstData(0) = clb.id
        FirstData(1) = clb.id
        FirstData(2) = clb.CLBH
        FirstData(3) = index
        FirstData(4) = clb.CLMC
        FirstData(5) = clb.CLGG
        FirstData(6) = clb.CLDW
        FirstData(7) = 0
        FirstData(8) = matTransformUnit
        ' Quantity is calcValue times the transform value, rounded to m_resultRoundCount digits.
        ' Cell 10 keeps the unrounded formula as text, for example "2.5*1.2".
        FirstData(9) = Math.Round(calcValue * matTransformUnit, m_resultRoundCount)
        FirstData(10) = calcValue & "*" & matTransformUnit
        FirstData(11) = -1 '记录该人材机所属材料ID

        Dim isAddBz As Boolean = True   '是否将自身不为零 子材料为零的情况添加到Ration表
        ' The lookup chain runs from number to CLB id through m_dicCLBKeyIsBh, then from id to a
        ' CLZC collection through m_dicCLZC, then from each CLZC.CLID back to a CLB through
        ' m_dicCLBKeyIsID. m_dicCLZC itself is not null-checked here.
        If Not m_dicCLBKeyIsBh Is Nothing AndAlso m_dicCLBKeyIsBh.Count > 0 AndAlso Not m_dicCLBKeyIsID Is Nothing AndAlso m_dicCLBKeyIsID.Count > 0 Then
            If m_dicCLBKeyIsBh.ContainsKey(clb.CLBH) Then
                Dim clbId As Integer = m_dicCLBKeyIsBh(clb.CLBH).id
                If m_dicCLZC.ContainsKey(clbId) Then
                    Dim colCLZC As Collection = m_dicCLZC(clbId)
                    ' Once a non-empty CLZC collection is found, the root is added and isAddBz is
                    ' cleared before any child is tested. The root therefore appears even if every
                    ' child is filtered out by a blank CLLB or one listed in m_abandonedCLLB.
                    If Not colCLZC Is Nothing AndAlso colCLZC.Count > 0 Then '再找该材料是否存在子材料
                        Dim rootNode As TreeListNode = tempTlRation.Nodes.Add(FirstData)
                        rootNode.Tag = clb
                        isAddBz = False
                        For Each clzc As CLZC In colCLZC
                            If m_dicCLBKeyIsID.ContainsKey(clzc.CLID) Then
                                Dim cb As CLB = m_dicCLBKeyIsID(clzc.CLID)
                                If Not String.IsNullOrWhiteSpace(cb.CLLB) AndAlso Not m_abandonedCLLB.Contains(cb.CLLB) Then
                                    index += 1
                                    Dim secondData(11) As String
                                    secondData(0) = cb.id
                                    secondData(1) = cb.id
                                    secondData(2) = cb.CLBH
                                    secondData(3) = index
                                    secondData(4) = cb.CLMC
                                    secondData(5) = cb.CLGG
                                    secondData(6) = cb.CLDW
                                    secondData(7) = 0
                                    secondData(8) = clzc.transformValue
                                    secondData(9) = Math.Round(calcValue * clzc.transformValue, m_resultRoundCount)
                                    secondData(10) = calcValue & "*" & clzc.transformValue
                                    secondData(11) = clb.id '记录该人材机所属材料ID
                                    Dim btNode As TreeListNode = rootNode.Nodes.Add(secondData)
                                    btNode.Tag = cb
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If

        ' This runs only when no CLZC collection added the root above, so the root row is never
        ' added twice.
        If isAddBz = True Then tempTlRation.Nodes.Add(FirstData).Tag = clb

    End Sub

    ''' <summary>
    ''' An empty or missing collection returns before the clear, which leaves the existing tlRation
    ''' nodes in place.
    ''' </summary>
    Private Sub BindRationByCLB(ByVal colStageRationData As Collection, ByVal calcValue As Double)
        If colStageRationData Is Nothing OrElse colStageRationData.Count = 0 Then Return
		tlRation.Nodes.Clear()
		Dim index As Integer = 0
		'-----得到需添加到tlRation的数据----'
		Dim colNodeData As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
		Dim dicRootIdData As Dictionary(Of Integer, Collection) = New Dictionary(Of Integer, Collection)
		Dim colChildNodeData As Collection = Nothing
		' First pass: rows whose rationNo is missing from m_dicCLBKeyIsBh, or whose CLLB is blank
		' or abandoned, are dropped. The rest are split into roots (parent -1) and children
		' grouped by parent id.
		For Each rsData As Global.ReportCommonLib.StageRationData In colStageRationData
			If m_dicCLBKeyIsBh.ContainsKey(rsData.rationNo) Then
				Dim checkCLLB As String = m_dicCLBKeyIsBh(rsData.rationNo).CLLB
				If Not String.IsNullOrWhiteSpace(checkCLLB) AndAlso Not m_abandonedCLLB.Contains(checkCLLB) Then
					If rsData.rationParentId = -1 Then
						colNodeData.Add(rsData)
					Else
						' This single-line If puts both statements after Else in the Else branch,
						' so a new group is created and registered only when the parent id is
						' first seen.
						If dicRootIdData.ContainsKey(rsData.rationParentId) Then colChildNodeData = dicRootIdData(rsData.rationParentId) Else colChildNodeData = New Microsoft.VisualBasic.Collection : dicRootIdData.Add(rsData.rationParentId, colChildNodeData)
						colChildNodeData.Add(rsData)
					End If
				End If
			End If
		Next

		'---添加数据到tlRation---'
		Dim rootNode As TreeListNode = Nothing
		' Second pass: index numbers rows in display order across all roots and their children,
		' starting at 1. Children whose parent id matches no root's rationID are never shown.
		For Each nodeData As Global.ReportCommonLib.StageRationData In colNodeData
			Dim userTitleData(11) As String
			userTitleData(0) = nodeData.rationID
			userTitleData(1) = nodeData.rationID
			userTitleData(2) = nodeData.rationNo
			index = index + 1
			userTitleData(3) = index
			userTitleData(4) = nodeData.rationName
			userTitleData(5) = nodeData.rationStander
			userTitleData(6) = nodeData.rationUnit
			userTitleData(7) = nodeData.rationLoss
			userTitleData(8) = nodeData.rationTransformValue
			userTitleData(9) = Math.Round(calcValue * nodeData.rationTransformValue, m_resultRoundCount)
			userTitleData(10) = calcValue & "*" & nodeData.rationTransformValue
			userTitleData(11) = -1 '记录该人材机所属材料ID
			rootNode = tlRation.Nodes.Add(userTitleData)
			' The Tag gets a CLB built from the stored row, so later code that reads Tag as CLB
			' works the same way for rows that came from the database.
			Dim rbh As New CLB
			rbh.id = nodeData.rationID
			rbh.CLBH = nodeData.rationNo
			rbh.CLDW = nodeData.rationUnit
			rbh.CLGG = nodeData.rationStander
			rbh.CLMC = nodeData.rationName
			rootNode.Tag = rbh
			If dicRootIdData.Count > 0 AndAlso dicRootIdData.ContainsKey(nodeData.rationID) Then
				colChildNodeData = dicRootIdData(nodeData.rationID)
				If Not colChildNodeData Is Nothing AndAlso colChildNodeData.Count > 0 Then
					For Each childNodeData As Global.ReportCommonLib.StageRationData In colChildNodeData
						index = index + 1
						Dim userTitleData1(11) As String
						userTitleData1(0) = childNodeData.rationID
						userTitleData1(1) = childNodeData.rationID
						userTitleData1(2) = childNodeData.rationNo
						userTitleData1(3) = index
						userTitleData1(4) = childNodeData.rationName
						userTitleData1(5) = childNodeData.rationStander
						userTitleData1(6) = childNodeData.rationUnit
						userTitleData1(7) = childNodeData.rationLoss
						userTitleData1(8) = childNodeData.rationTransformValue
						userTitleData1(9) = Math.Round(calcValue * childNodeData.rationTransformValue, m_resultRoundCount)
						userTitleData1(10) = calcValue & "*" & childNodeData.rationTransformValue
						userTitleData1(11) = nodeData.rationID '记录该人材机所属材料ID
						Dim rbh1 As New CLB
						rbh1.id = childNodeData.rationID
						rbh1.CLBH = childNodeData.rationNo
						rbh1.CLDW = childNodeData.rationUnit
						rbh1.CLGG = childNodeData.rationStander
						rbh1.CLMC = childNodeData.rationName
						Dim childNode As TreeListNode = rootNode.Nodes.Add(userTitleData1)
						childNode.Tag = rbh1
					Next
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' 同一分阶段下更换一种材料的节点
	''' </summary>
	''' <param name="clb">材料表信息</param>
	''' <param name="classname">分部名称</param>
	''' <param name="itemName">节点名称(用于该配合比所在的定额名称)</param>
	''' <param name="calcValue">实体工程量</param>
	''' <param name="tlData"></param>
	''' <remarks></remarks>
	Private Sub ReplaceRationData(ByVal clb As CLB, ByVal classname As String, ByVal itemName As String, ByVal calcValue As Double, ByRef tlData As TreeList)
        ' Needs a selection and non-blank names, and exits silently otherwise. The first selected
        ' node is the one that gets replaced.
        If tlData.Selection Is Nothing OrElse String.IsNullOrWhiteSpace(classname) OrElse String.IsNullOrWhiteSpace(itemName) Then Exit Sub
        '--替换Ration中的数据--'
        Dim selectNode As TreeListNode = tlData.Selection(0)
        Dim materialCatalogID As Integer = selectNode(1)
        Dim materialNo As String = selectNode(2)
        Dim parentID As Integer = selectNode(11)
        Dim newNode As TreeListNode = Nothing
        Dim newNodeTitleData(11) As String
        newNodeTitleData(0) = clb.id
        newNodeTitleData(1) = clb.id
        newNodeTitleData(2) = clb.CLBH
        ' The new row keeps the old node's sequence index (cell 3) and cell 7, and takes every
        ' other descriptive cell from the new clb.
        newNodeTitleData(3) = selectNode(3)
        newNodeTitleData(4) = clb.CLMC
        newNodeTitleData(5) = clb.CLGG
        newNodeTitleData(6) = clb.CLDW
        newNodeTitleData(7) = selectNode(7)
        Dim transformValue As Double = 0
        ' Transform value, first source: the first RationContent in any m_dicRationContent
        ' collection whose matBH equals the old node's number (cell 2).
        If Not m_dicRationContent Is Nothing AndAlso m_dicRationContent.Count > 0 Then
            Dim isContinue As Boolean = False
            For Each rc As Collection In m_dicRationContent.Values
                For Each rationContentData As RationContent In rc
                    If rationContentData.matBH = materialNo Then
                        transformValue = rationContentData.matTransformUnit
                        newNodeTitleData(8) = transformValue
                        newNodeTitleData(9) = Math.Round(calcValue * transformValue, m_resultRoundCount)
                        newNodeTitleData(10) = calcValue & "*" & transformValue
                        newNodeTitleData(11) = selectNode(11)
                        isContinue = True
                        Exit For
                    End If
                Next
                If isContinue = True Then Exit For
            Next
        End If
        ' Second source: a zero from the first search counts as not found. In that case the first
        ' CLZC whose CLID equals the old node's cell 1 is used.
        If transformValue = 0 Then
            Dim isContinue As Boolean = False
            For Each clzcInfo As Collection In m_dicCLZC.Values
                For Each clzc As CLZC In clzcInfo
                    If clzc.CLID = materialCatalogID Then
                        newNodeTitleData(8) = clzc.transformValue
                        newNodeTitleData(9) = Math.Round(calcValue * clzc.transformValue, m_resultRoundCount)
                        newNodeTitleData(10) = calcValue & "*" & clzc.transformValue
                        newNodeTitleData(11) = selectNode(11)
                        isContinue = True
                        Exit For
                    End If
                Next
                If isContinue = True Then Exit For
            Next
        End If
        ' Cell 8 stays Nothing only when neither search matched, and then the old node's own cell
        ' 8 is reused.
        If newNodeTitleData(8) Is Nothing Then
            '-----转换值为空时取树表中的值,处理自定义的情况----'
            transformValue = selectNode(8)
            newNodeTitleData(8) = transformValue
            newNodeTitleData(9) = Math.Round(calcValue * transformValue, m_resultRoundCount)
            newNodeTitleData(10) = calcValue & "*" & transformValue
            newNodeTitleData(11) = selectNode(11)
        End If


        '--得到所有需删除的数据(及其子数据)--'
        Dim colNeedDeleteRationData As New Collection
        ' Delete keys for the old node and all of its descendants are gathered before the node is
        ' removed from the tree.
        GetNeedDeleteRationData(selectNode, colNeedDeleteRationData)

        '----Tlist控件数据-----'
        Dim newNodeIndex As Integer = selectNode(3)
        ' The rebuilt node is appended at the end of the top-level nodes, not put back at the old
        ' position. Its cell 3 still carries the old index.
        tlData.Nodes.Remove(selectNode)
        newNode = tlData.Nodes.Add(newNodeTitleData)
        newNode.Tag = clb
        ' Rebuilds child rows through the same lookup chain as BindRationByCLB, numbering them
        ' from the old index plus 1. Here children are not filtered by CLLB or m_abandonedCLLB.
        If Not m_dicCLBKeyIsBh Is Nothing AndAlso m_dicCLBKeyIsBh.Count > 0 AndAlso Not m_dicCLBKeyIsID Is Nothing AndAlso m_dicCLBKeyIsID.Count > 0 Then
            If m_dicCLBKeyIsBh.ContainsKey(clb.CLBH) Then
                Dim clbId As Integer = m_dicCLBKeyIsBh(clb.CLBH).id
                If m_dicCLZC.ContainsKey(clbId) Then
                    Dim colCLZC As Collection = m_dicCLZC(clbId)
                    If Not colCLZC Is Nothing AndAlso colCLZC.Count > 0 Then '再找该材料是否存在子材料
                        For Each clzc As CLZC In colCLZC
                            If m_dicCLBKeyIsID.ContainsKey(clzc.CLID) Then
                                newNodeIndex += 1
                                Dim cb As CLB = m_dicCLBKeyIsID(clzc.CLID)
                                Dim nodeTitleData(11) As String
                                nodeTitleData(0) = cb.id
                                nodeTitleData(1) = cb.id
                                nodeTitleData(2) = cb.CLBH
                                nodeTitleData(3) = newNodeIndex
                                nodeTitleData(4) = cb.CLMC
                                nodeTitleData(5) = cb.CLGG
                                nodeTitleData(6) = cb.CLDW
                                nodeTitleData(7) = 0
                                nodeTitleData(8) = clzc.transformValue
                                nodeTitleData(9) = Math.Round(calcValue * clzc.transformValue, m_resultRoundCount)
                                nodeTitleData(10) = calcValue & "*" & clzc.transformValue
                                nodeTitleData(11) = clb.id  '记录该人材机所属材料ID
                                Dim btNode As TreeListNode = newNode.Nodes.Add(nodeTitleData)
                                btNode.Tag = cb
                            End If
                        Next
                    End If
                End If
            End If
        End If

        '--删除ration表中的数据--'
        Dim RationID As Integer = 1
        ' Tabs 0, 1 and 4 select the custom tables, and 2, 3 and 5 select Ration. Any other index
        ' leaves isQD False, which also selects Ration.
        Dim isQD As Boolean = False
        Select Case TabQDItem.SelectedIndex
            Case 0, 1, 4
                isQD = True
            Case 2, 3, 5
                isQD = False
        End Select

        Dim tableName As String = ""
        If isQD Then
            If m_isQDRule Then
                tableName = "StageRation_ZDY_QD"
            Else
                tableName = "StageRation_ZDY"
            End If
        Else
            tableName = "Ration"
        End If
        ' The next id is read before the deletes run, so new rows continue past the old maximum.
        RationID = GetTableMaxID(tableName)
        If colNeedDeleteRationData.Count > 0 Then
            For Each obj As Object In colNeedDeleteRationData
                Dim nddData As DeleteData = obj
                ' Each delete matches the class name, the item name, the material id in cell 0 of
                ' the selected dgvDEMatName row, and one (rationId, parentId) pair. A row must be
                ' selected in dgvDEMatName.
                Dim strDel As String = String.Format("delete from " & tableName & " where classname='{0}' and itemname='{1}' and materialID={2} and RationID={3} and ParentID={4}", _
                                  EscapeSqlText(classname), _
                                  EscapeSqlText(itemName), _
                                  dgvDEMatName.SelectedRows(0).Cells(0).Value, _
                                  nddData.rationId, _
                                  nddData.parentId)
                g_db.SqlParameters.Clear()
                g_db.ExecSQLPara(strDel, True, "", CommandType.Text)

            Next
        End If

        '--添加新数据到Ration表中--'
        Dim materialID As Integer = dgvDEMatName.SelectedRows(0).Cells(0).Value
        Dim rowMaterialCatalogID As Integer = dgvDEMatName.SelectedRows(0).Cells(4).Value
        Dim materialNumber As String = dgvDEMatName.SelectedRows(0).Cells(1).Value
        Dim materialName As String = dgvDEMatName.SelectedRows(0).Cells(3).Value
        Dim srd As New Global.ReportCommonLib.StageRationData
        srd.classname = classname
        srd.itemName = itemName
        srd.materialID = materialID
        srd.materialCatalogID = rowMaterialCatalogID
        srd.materialNo = materialNumber
        srd.materialName = materialName
        SaveRationData(newNode, isQD, srd, tableName, RationID)

        '-----同时更新内存数据----'
        '---配比数据，因为只有定额->配合比->主材和辅材的情况，删除的数据只有配合比和对应的主材和辅材，
        '             所以只更新当前分部下的内存数据-----'
        Dim dataClass As New Global.ReportCommonLib.GetDataClass
        ' Reloads only the dictionary that belongs to the table just written, so the in-memory
        ' data matches the new rows.
        If isQD Then
            If m_isQDRule = True Then
                dataClass.GetStageRationData(True, True, m_dicStageRationZDYQD)
            Else
                dataClass.GetStageRationData(True, False, m_dicStageRationZDY)
            End If
        Else
            dataClass.GetStageRationData(False, True, m_dicStageRation)
        End If
    End Sub

    ''' <summary>
    ''' One row key taken from a tree node (cell 1 and cell 11). It is collected by
    ''' GetNeedDeleteRationData and becomes the last two conditions of each delete.
    ''' </summary>
    Private Structure DeleteData
        Public rationId As Integer  '  DelateSql只删除名称为rationId对应主材下的数据 在BottomNode为rationId时保留在tlRation中
        Public parentId As Integer  '  删除的条件要加上parentId ,有可能存在ration.parentId=1的数据属于rationId=ration.rationId的辅材，而不是rationId=1的辅材
    End Structure

    ''' <summary>
    ''' Walks the subtree in pre-order and adds one key per node. For example, a root with two
    ''' children yields (rootId, -1), (child1Id, rootId) and (child2Id, rootId). ByRef lets a
    ''' Nothing collection be created here.
    ''' </summary>
    Private Sub GetNeedDeleteRationData(ByVal node As TreeListNode, ByRef colNeedDeleteRationData As Collection)
        If colNeedDeleteRationData Is Nothing Then colNeedDeleteRationData = New Collection
        Dim nddData As New DeleteData
        nddData.rationId = node(1)
        nddData.parentId = node(11)
        colNeedDeleteRationData.Add(nddData)
        If node.Nodes.Count > 0 Then
            For Each nd As TreeListNode In node.Nodes
                GetNeedDeleteRationData(nd, colNeedDeleteRationData)
            Next
        End If
    End Sub
End Class
