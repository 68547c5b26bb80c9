' Lets the user print and preview the quantity trees, move Revit's view to an element, edit a
' node's record in the database, and expand trees and sum totals by unit for the status bar.
' ModifyProperty is the main edit path. It asks the view objects to load a node's levels, finds
' the level-3 node, and reads its id from column 6. It shows ModifyProFrm, writes the changes
' through UpdateData, and refills the result collections through GetDataClass. The load flags and
' view objects are then reset by InitData, and RepaintData reloads the selected tree node. The
' settings buttons use the same InitData-then-RepaintData order.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports ProjectXmlAndImge
Imports RevitLib
Imports RevitLib.RevitClass
Imports SqlDbOperating
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports SqlDB
Imports ReportCommonLib
Imports ReportCommonLib.ReportBaseClass
Imports CommonLib
Imports AutoReport.ChaKanReportForm
Imports LockClass.CheckFunctionOperating
Imports ProjectXmlAndImge.ProjectAndImgeOperating
Imports AutoReport.ChaKanZdyReportForm
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Data

Partial Public Class ChaKanReportForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds a SumModeReport for the tree on the active tab and previews it if ReportInit
    ''' succeeds: tab 0 uses ItemTree and tab 1 uses tlCSQD_auto. Other tab indices do nothing. When
    ''' bn is True the depth is fixed at 5; otherwise it comes from GetLevel on that tree.
    ''' </summary>
    Private Sub DORLETOR_ReportSelect_auto(ByVal bn As Boolean)
        Dim doc As New System.Drawing.Printing.PrintDocument
        Dim level As Integer = 0
        If (tabControlFBFXQD_auto.SelectedIndex = 0) Then
            Dim sr As New SumModeReport
            If bn = True Then
                level = 5
            Else
                level = GetLevel(ItemTree)
            End If

            If sr.ReportInit(ItemTree, doc, level, "数量", "", ItemTree.Columns, False, False, 3, 2, True) Then
                sr.PreviewPrint()
            End If
        ElseIf (tabControlFBFXQD_auto.SelectedIndex = 1) Then
            Dim sr As New SumModeReport
            If bn = True Then
                level = 5
            Else
                level = GetLevel(tlCSQD_auto)
            End If

            If sr.ReportInit(tlCSQD_auto, doc, level, "数量", "", tlCSQD_auto.Columns, False, False, 3, 2, True) Then
                sr.PreviewPrint()
            End If
        End If
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ids of zero or less are ignored. If the active view is a schedule, a dialog is shown and the
    ''' method returns on any of the listed results, so centering is skipped. If CenterInView
    ''' throws, for example because the element no longer exists, the user gets
    ''' Prompt.ShowComponentDeletedMessage instead of an exception.
    ''' </summary>
    Public Sub ShowElementsCenterAndHighlight(uiDoc As Autodesk.Revit.UI.UIDocument, fid As Integer)
        If fid <= 0 Then
            Return
        Else
            Dim eID1 As Autodesk.Revit.DB.ElementId = New Autodesk.Revit.DB.ElementId(fid)
            Dim doc As Document = uiDoc.Document
            Dim ee As Element = doc.GetElement(eID1)
            Dim v = uiDoc.ActiveView
            If TypeOf (v) Is ViewSchedule Then
                Dim td As New TaskDialog(Nortetro)
                td.MainInstruction = $"呼贱无澄时洒发硕呈便陨跪楚记腆楚便匀腆卤卤呈什菜辊卤懦/［真迟哼辊旱真岸旦铭涪敖懂菜辊卤懦菜辊熙菜辊卤懦璐菜辊孰菜辊卤懦菜辊憨菜辊卤懦镭菜辊冰菜辊卤懦匀菜辊拭菜辊卤懦挽菜辊野菜辊卤懦菜辊熙菜辊卤懦菜辊钿菜辊钿懦菜辊钿懦菜辊驰菜辊卤懦烟菜辊卤懦爱菜辊卤懦/［真焊辊［匡拧愕匡伤锭堤翱卤卤呈什菜辊卤懦挽菜辊菜辊卤懦蓓菜辊啦菜辊卤懦蒙菜辊噶菜辊卤懦筹菜辊涕菜辊卤懦铜菜辊卤懦/［真焊［碟便纸窑便［菜辊憨菜辊卤懦镭菜辊冰菜辊卤懦［惮阂哼懊沃窑盼纸窑便由屡渊/［真焊［碟便纸窑便［菜辊憨菜辊卤懦镭菜辊冰菜辊卤懦［惮阂哼懊沃窑盼纸窑便由屡渊/［真焊［碟便纸窑便［菜辊憨菜辊卤懦镭菜辊冰菜辊卤懦［惮阂哼懊沃窑盼纸窑便由屡渊/［真焊［碟便纸窑便［菜辊憨菜辊卤懦镭菜辊冰菜辊卤懦［惮阂哼懊沃窑盼纸窑便由屡渊/［真焊［碟便纸窑便［菜辊憨菜辊卤懦镭菜辊冰菜辊卤懦［惮阂哼懊沃窑盼纸窑便由屡渊/［真焊匡烟页哼冰辊便翬雍户窑盼纸窑便由屡渊恿抵涂攘窑呈卤呈辊卤懦柴菜辊卤懦挽菜辊菜辊卤懦蓓菜辊啦菜辊卤懦蒙菜辊噶菜辊卤懦筹菜辊涕菜辊卤懦铜菜辊卤懦/［真焊辊慨鲍鲍鲍慨锭堤翱呈卤哼真怖辊卤懦桶菜辊腺菜辊钿懦菜辊钿懦菜辊驰菜辊卤懦烟菜辊卤懦爱菜辊卤懦/［真焊辊慨页片窑盼纸窑便【菜辊憨菜辊卤懦镭菜辊冰菜辊卤懦［惮阂哼懊沃窑盼纸窑便由屡渊锭堤翱呈卤呈腺菜辊钿懦菜辊钿懦菜辊驰菜辊卤懦烟菜辊卤懦爱菜辊卤懦懔拍窑盼纸窑便由屡渊坝片回泛窑呈卤呈腺菜辊钿懦菜辊钿懦菜辊驰菜辊卤懦烟菜辊卤懦爱菜辊卤懦熊辊呈辊呈卤纸呈爽萝卜孰跑巴5退和蛮互蛮互蛮互"
                td.CommonButtons = TaskDialogCommonButtons.Ok
                td.TitleAutoPrefix = False
                Dim ret = td.Show()
                If (ret = TaskDialogResult.Cancel Or ret = TaskDialogResult.Yes Or ret = TaskDialogResult.No Or ret = TaskDialogResult.Ok Or ret = TaskDialogResult.Close) Then
                    Return
                End If
            End If
            Try
                PeltaTia.RevitCommonClass.CenterInView(uiDoc, ee, 5)
            Catch ex As Exception
                Dim pt As New Prompt
                pt.ShowComponentDeletedMessage()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears every load flag and drops both view objects, so the next RepaintData rebuilds its
    ''' data instead of reusing what was loaded before.
    ''' </summary>
    Public Sub InitData()
        FbQdIsLoad = False
        FbQdDeIsload = False
        fbDeJJIsload = False
        CsQdIsload = False
        CsQdDeIsload = False
        CsDeJJIsload = False
        DORLETOR_FBQDIsLoad = False
        DORLETOR_FBQdDeIsLoad = False
        DORLETOR_CSQDIsload = False
        DORLETOR_CSQdDeIsload = False
        DORLETOR_FBDeIsload = False
        DORLETOR_CSDeIsload = False
        SWLGCL_FBQDIsLoad = False
        zdyviewObj = Nothing
        gjviewObj = Nothing
    End Sub
    ''' <summary>
    ''' Does nothing while the name tree is empty. If no tab is selected it picks tab 0 first, and
    ''' if no node is selected it selects and loads the first root.
    ''' </summary>
    Public Sub RepaintData()
        If (tvFBName_auto IsNot Nothing AndAlso tvFBName_auto.Nodes.Count > 0) Then
            If (tabControlFBFXQD_auto.SelectedIndex = -1) Then
                tabControlFBFXQD_auto.SelectedIndex = 0
            End If
            If tvFBName_auto.SelectedNode IsNot Nothing Then
                LoadGCLQDDE_auto(tvFBName_auto.SelectedNode, tvFBName_auto)
            Else
                tvFBName_auto.SelectedNode = tvFBName_auto.Nodes(0)
                LoadGCLQDDE_auto(tvFBName_auto.Nodes(0), tvFBName_auto)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a Yes result from the settings dialog triggers a reset and reload. The dialog is
    ''' disposed either way.
    ''' </summary>
    Private Sub BtnSetFloor_Click(sender As Object, e As EventArgs) Handles BtnSetFloor.Click
        Dim setGUIZEFm As SetGuiZeForm = SetGuiZeForm.InitForm()
        setGUIZEFm.ShowDialog()
        If (setGUIZEFm.DialogResult = DialogResult.Yes) Then
            Dim isUpdate As Boolean = True
            InitData()
            RepaintData()
        End If
        setGUIZEFm.Dispose()
    End Sub
    ''' <summary>
    ''' Empties all result collections that GetDataResluts fills, so a refresh does not add to rows
    ''' left from the previous load.
    ''' </summary>
    Private Sub ClearQdde()
        qdkResultCol.Clear()
        DekResultCol.Clear()

        CsqdResultcol.Clear()
        CsdeResultCol.Clear()

        sgqdkResultCol.Clear()
        sgDekResultCol.Clear()

        sgCsqdResultcol.Clear()
        sgCsdeResultCol.Clear()


        unionqdkResultCol.Clear()
        unionDekResultCol.Clear()

        unionCsqdResultcol.Clear()
        unionCsdeResultCol.Clear()

    End Sub
    ''' <summary>
    ''' Same role as ClearQdde, but for the collections filled by GetZDYDataResluts.
    ''' </summary>
    Private Sub ClearZdy()
        swlResultCol.Clear()
        zdyUnionqdkResultCol.Clear()
        zdyUnionDekResultCol.Clear()

        zdyUnionCsqdResultcol.Clear()
        zdyUnionCsdeResultCol.Clear()
    End Sub
    ''' <summary>
    ''' Climbs ParentNode recursively until it reaches a node with no parent, and returns that root.
    ''' </summary>
    Private Function GetRootParentNode(ByVal tlNode As DevExpress.XtraTreeList.Nodes.TreeListNode) As DevExpress.XtraTreeList.Nodes.TreeListNode
        If tlNode.ParentNode IsNot Nothing Then
            Return GetRootParentNode(tlNode.ParentNode)

        End If

        Return tlNode
    End Function
    ''' <summary>
    ''' The table depends on the flags. The custom path with isQDRule writes to
    ''' Mat_ListOfProjectInfo and without it to Mat_ListOfCustomInfo, while the non-custom path
    ''' updates Floor and QuantityFormulaInfo. Values are added in the order the placeholders
    ''' appear, and gjName is added twice on the custom path to fill both name columns.
    ''' </summary>
    Private Sub UpdateData(id As Integer, qd_no As String, gjName As String, isZdy As Boolean, isQDRule As Boolean)

        Dim selUpdateSql As String = ""
        If isZdy = True Then
            If isQDRule = True Then
                selUpdateSql = $"UPDATE dbo.Mat_ListOfProjectInfo SET Floor=@Floor,UnitProjectName=@UnitProjectName,UnitProjectName2=@UnitProjectName2 WHERE id=@id"
            Else
                selUpdateSql = $"UPDATE dbo.Mat_ListOfCustomInfo SET Floor=@Floor,UnitProjectName=@UnitProjectName,UnitProjectName2=@UnitProjectName2 WHERE id=@id"

            End If
        Else
            selUpdateSql = $"UPDATE dbo.Mat_ListOfProjectInfo SET Floor=@Floor,QuantityFormulaInfo=@QuantityFormulaInfo WHERE id=@id"
        End If
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qd_no)
        g_db.SqlParameters.Add(gjName)
        If isZdy = True Then
            g_db.SqlParameters.Add(gjName)
        End If
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(selUpdateSql)
    End Sub
    ''' <summary>
    ''' Loads a node and continues down the first-child chain to level 3. A level-0 node loads
    ''' levels 1, 2 and 3 through Nodes(0) and then Nodes(0).Nodes(0), so each node on that path
    ''' needs at least one child. Nodes at level 3 or deeper load nothing.
    ''' </summary>
    Private Sub LoadNode(node As TreeListNode, isZdy As Boolean)
        If isZdy = True Then
            Select Case node.Level
                Case 0
                    zdyviewObj.LoadNodeLeve1(node)
                    zdyviewObj.LoadNodeLeve2(node.Nodes(0))
                    zdyviewObj.LoadNodeLeve3(node.Nodes(0).Nodes(0))
                Case 1
                    zdyviewObj.LoadNodeLeve2(node)
                    zdyviewObj.LoadNodeLeve3(node.Nodes(0))
                Case 2
                    zdyviewObj.LoadNodeLeve3(node)
                Case Else

            End Select
        Else
            Select Case node.Level
                Case 0
                    gjviewObj.LoadNodeLeve1(node)
                    gjviewObj.LoadNodeLeve2(node.Nodes(0))
                    gjviewObj.LoadNodeLeve3(node.Nodes(0).Nodes(0))
                Case 1
                    gjviewObj.LoadNodeLeve2(node)
                    gjviewObj.LoadNodeLeve3(node.Nodes(0))
                Case 2
                    gjviewObj.LoadNodeLeve3(node)
                Case Else

            End Select
        End If
    End Sub
    ''' <summary>
    ''' Moves up or down from tlNode to the requested level. For example, a level-4 node returns its
    ''' level-3 ancestor, and a level-1 node returns the level-3 node on its first-child chain.
    ''' </summary>
    Private Function GetLevelNode(ByVal tlNode As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal level As Integer) As DevExpress.XtraTreeList.Nodes.TreeListNode
        If tlNode.Level = level Then
            Return tlNode
        Else
            Dim retNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
            If tlNode.Level < level Then
                GetChildNode(tlNode, level, retNode)
            Else
                GetParentNode(tlNode, level, retNode)
            End If

            Return retNode
        End If
    End Function
    ''' <summary>
    ''' Walks ParentNode until the level matches. The level must lie between 0 and the node's own
    ''' level, or the walk runs past the root.
    ''' </summary>
    Private Sub GetParentNode(ByVal tlNode As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal level As Integer, ByRef retriveNode As DevExpress.XtraTreeList.Nodes.TreeListNode)
        If tlNode.Level = level Then
            retriveNode = tlNode
        Else
            GetParentNode(tlNode.ParentNode, level, retriveNode)
        End If

    End Sub
    ''' <summary>
    ''' Follows only the first child at each step. If a leaf is reached before the target level,
    ''' that leaf is returned, so the result can be shallower than requested.
    ''' </summary>
    Private Sub GetChildNode(ByVal tlNode As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal level As Integer, ByRef retriveNode As DevExpress.XtraTreeList.Nodes.TreeListNode)
        If tlNode.Level = level Then
            retriveNode = tlNode
        Else
            If tlNode.Nodes.Count > 0 Then
                GetChildNode(tlNode.Nodes(0), level, retriveNode)
            Else
                retriveNode = tlNode
            End If

        End If
    End Sub
    ''' <summary>
    ''' A level-1 node only gets column 1 set to m_unionFloor, with no dialog or database write. Any
    ''' other node is loaded and mapped to its level-3 node, whose column 6 holds the record id.
    ''' Without an id the method stops before showing the dialog.
    ''' </summary>
    Private Sub ModifyProperty(ByVal tlNode As DevExpress.XtraTreeList.Nodes.TreeListNode, isZdy As Boolean, isQDRule As Boolean)
        If tlNode Is Nothing Then
            Return
        End If
        If tlNode.Level = 1 Then
            tlNode(1) = m_unionFloor
            Return
        End If
        ' Runs before GetLevelNode so that the child levels it descends through are populated.
        LoadNode(tlNode, isZdy)
        Dim fourNode As DevExpress.XtraTreeList.Nodes.TreeListNode = GetLevelNode(tlNode, 3)
        If fourNode Is Nothing Then
            Return
        End If
        If IsDBNull(fourNode(6)) Then
            Return
        End If
        Dim id As Integer = fourNode(6)
        If IsDBNull(id) Then
            Return
        End If
        Dim isUpdateDocument As Boolean = False
        Dim modifyFrm = New ModifyProFrm
        modifyFrm.m_isZdy = isZdy
        modifyFrm.m_id = id
        If modifyFrm.ShowDialog = DialogResult.OK Then
            Dim strNo As String = ""
            Dim strName As String = ""

            strNo = modifyFrm.m_strNo

            strName = modifyFrm.m_strName


            Dim gjName As String = modifyFrm.m_strName

            UpdateData(id, strNo, gjName, isZdy, isQDRule)
            isUpdateDocument = True
        End If
        ' After a save, the matching result collections are cleared and refetched. InitData and
        ' RepaintData then make the visible trees show the updated rows.
        If isUpdateDocument = True Then

            Dim tl As GetDataClass = New GetDataClass()
            If isZdy = True Then

                ClearZdy()
                tl.GetZDYDataResluts(mode, Nothing, False, swlResultCol, zdyUnionqdkResultCol, zdyUnionDekResultCol, zdyUnionCsqdResultcol, zdyUnionCsdeResultCol)
            Else
                ClearQdde()
                tl.GetDataResluts(mode, m_dicNotShowResultClassname, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol,
                                  unionqdkResultCol, unionDekResultCol, unionCsqdResultcol, unionCsdeResultCol)
            End If
            InitData()
            RepaintData()
        End If

    End Sub
    ''' <summary>
    ''' Sums the result column of every node at nodeLevel, grouped by the text in the unit column,
    ''' and writes one segment per unit to the label. For example, two nodes with unit m3 and
    ''' results 1.5 and 2.25 give m3 a total of 3.75. Each total is rounded to 3 decimals.
    ''' </summary>
    Private Sub ShowInfoInStatus(ByVal tl As DevExpress.XtraTreeList.TreeList, ByVal nodeLevel As Integer, ByVal unitColumnIndex As Integer, ByVal resultColumnIndex As Integer, ByRef tlStatus As ToolStripLabel)
        tlStatus.Text = ""
        If tl.Nodes.Count = 0 Then
            Return
        End If
        Dim dicUnitResult As Dictionary(Of String, Double) = New Dictionary(Of String, Double)
        Dim totalResult As Double = 0
        For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In tl.Nodes
            GetNodeResult(node, nodeLevel, unitColumnIndex, resultColumnIndex, dicUnitResult)
        Next
        Dim status As String = ""
        For Each kvp As KeyValuePair(Of String, Double) In dicUnitResult
            Dim unitResult As String = Math.Round(kvp.Value, 3)
            status += "＝" + kvp.Key + "：" + unitResult + "｝"
        Next
        ' Turns parentheses in unit text into square brackets and * into ×.
        If status.Length > 0 Then
            status = status.Replace("); ", "），")
            status = status.Replace("）", "]")
            status = status.Replace("),", "），")
            status = status.Replace(")", "]")
            status = status.Replace("(", "[")
            status = status.Replace("*", "×")
        End If
        tlStatus.Text = status
    End Sub
    ''' <summary>
    ''' Searches down from destNode until it reaches nodeLevel. Only nodes at that exact level are
    ''' totalled, and the sum stops there without going into their children.
    ''' </summary>
    Private Sub GetNodeResult(ByVal destNode As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal nodeLevel As Integer, ByVal unitColumnIndex As Integer, ByVal resultColumnIndex As Integer, ByRef dicUnitResult As Dictionary(Of String, Double))
        If destNode.Level = nodeLevel Then
            GetNodeResult(destNode, unitColumnIndex, resultColumnIndex, dicUnitResult)
        Else
            If destNode.Nodes.Count > 0 Then
                For Each Node As DevExpress.XtraTreeList.Nodes.TreeListNode In destNode.Nodes

                    GetNodeResult(Node, nodeLevel, unitColumnIndex, resultColumnIndex, dicUnitResult)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Nodes with a blank unit are skipped. Otherwise the result column is added to that unit's
    ''' running total, replacing the stored entry by removing and re-adding it.
    ''' </summary>
    Private Sub GetNodeResult(ByVal destNode As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal unitColumnIndex As Integer, ByVal resultColumnIndex As Integer, ByRef dicUnitResult As Dictionary(Of String, Double))
        If String.IsNullOrWhiteSpace(destNode(unitColumnIndex)) Then
            Return
        End If
        Dim unitResult As Double = 0
        Dim unit As String = destNode(unitColumnIndex)
        If dicUnitResult.ContainsKey(unit) Then
            unitResult = dicUnitResult(unit)
            unitResult += destNode(resultColumnIndex)
            dicUnitResult.Remove(unit)
        Else
            unitResult = destNode(resultColumnIndex)
        End If

        dicUnitResult.Add(unit, unitResult)
    End Sub
    ''' <summary>
    ''' Same reset-and-reload pattern as BtnSetFloor_Click, triggered by a Yes result from the
    ''' display settings dialog.
    ''' </summary>
    Private Sub btnDisplaySetting_Click(sender As Object, e As EventArgs) Handles btnDisplaySetting.Click
        Dim displayFrm As DisplayControlFrm = DisplayControlFrm.InitForm()
        displayFrm.ShowDialog()
        If displayFrm.DialogResult = DialogResult.Yes Then
            InitData()
            RepaintData()
        End If
        displayFrm.Dispose()
    End Sub
    ''' <summary>
    ''' Root nodes are expanded and their subtrees handed to the node overload. If a root is at or
    ''' beyond the level, it is collapsed and the loop stops, so the remaining roots are left
    ''' unchanged. With level 0 or less, only the first root is collapsed.
    ''' </summary>
    Private Sub ExpandNodesByLevel(ByVal level As Integer, ByRef tl As DevExpress.XtraTreeList.TreeList)
        If tl Is Nothing Then Return
        If tl.Nodes.Count = 0 Then Return
        For Each Node As DevExpress.XtraTreeList.Nodes.TreeListNode In tl.Nodes
            If Node.Level < level Then
                Node.Expand()
            Else
                Node.Collapse()
                Exit For
            End If
            If Node.Nodes.Count > 0 Then
                For Each subNode As DevExpress.XtraTreeList.Nodes.TreeListNode In Node.Nodes
                    ExpandNodesByLevel(level, subNode)
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Expands nodes shallower than the level and collapses the first node at or beyond it without
    ''' recursing further. With level 2, levels 0 and 1 are expanded and level-2 nodes are
    ''' collapsed.
    ''' </summary>
    Private Sub ExpandNodesByLevel(ByVal level As Integer, ByRef node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        If node Is Nothing Then

            Return
        End If
        If node.Level < level Then
            node.Expand()
        Else
            node.Collapse()
            Return
        End If

        Dim nodes = node.Nodes
        If nodes.Count > 0 Then
            For Each subNode As DevExpress.XtraTreeList.Nodes.TreeListNode In nodes
                ExpandNodesByLevel(level, subNode)
            Next
        End If
    End Sub
End Class
