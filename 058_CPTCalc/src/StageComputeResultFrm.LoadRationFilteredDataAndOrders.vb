' Rebuilds the ration summary trees on the stage result form whenever the ration filter or
' rounding option changes, and supplies three IComparer sorters used elsewhere to order data.
' LoadRationFilteredData reads the selected stage node and the checked filter radio button, then
' passes a scratch TreeList first to LoadStageData and then to LoadRationHZWithCondition, which
' writes into the visible summary tree. The sorters order Revit elements by their type's "CSLC"
' value, tree nodes by the text in column 2, and stage ration data by a fixed material category
' rank.
Imports Autodesk.Revit.DB
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports RevitLib

Partial Public Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WinForms raises CheckedChanged on both the button being cleared and the one being set, so
    ''' switching into or out of this button can run the reload twice.
    ''' </summary>
    Private Sub rbtnQDDERaionSPT_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnQDDERaionSPT.CheckedChanged
        LoadRationFilteredData()
    End Sub

    Private Sub rbtnQDDERaionBCP_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnQDDERaionBCP.CheckedChanged
        LoadRationFilteredData()
    End Sub

    Private Sub LoadRationFilteredData()
        ' Nothing can be loaded until a stage node is selected, so the handlers do nothing before
        ' then.
        If (tvStageTypeName Is Nothing OrElse tvStageTypeName.SelectedNode Is Nothing) Then
            Return
        End If

        ' A throwaway eight-column TreeList carries rows from LoadStageData to
        ' LoadRationHZWithCondition; the columns must exist before either call uses it.
        Dim treeListNode As New TreeList
        treeListNode.Columns.Add()
        treeListNode.Columns.Add()
        treeListNode.Columns.Add()
        treeListNode.Columns.Add()
        treeListNode.Columns.Add()
        treeListNode.Columns.Add()
        treeListNode.Columns.Add()
        treeListNode.Columns.Add()
        ' Tab 4 fills tlSwlRationHZ and tab 5 fills tlQDDERationHZ; on any other tab the scratch
        ' list is built and dropped.
        If (TabQDItem.SelectedIndex = 4) Then
            ' If no radio button is checked, the rule text passed on stays empty.
            Dim rationRuleText As String = ""
            If (rbtnSwlRaionAll.Checked) Then
                rationRuleText = rbtnSwlRaionAll.Text
            ElseIf (rbtnSwlRaionMaterial.Checked) Then
                rationRuleText = rbtnSwlRaionMaterial.Text
            ElseIf (rbtnSwlRaionSPT.Checked) Then
                rationRuleText = rbtnSwlRaionSPT.Text
            ElseIf (rbtnSwlRaionBCP.Checked) Then
                rationRuleText = rbtnSwlRaionBCP.Text
            End If
            LoadStageData(tvStageTypeName.SelectedNode, True, treeListNode)
            ' m_isQDRule picks which ration dictionary feeds the tab 4 summary; tab 5 always uses
            ' m_dicStageRation.
            If m_isQDRule Then
                LoadRationHZWithCondition(m_dicStageRationZDYQD, rationRuleText, s_isShowSwlSPT, s_isShowSwlBCP, treeListNode, Me.tlSwlRationHZ)
            Else
                LoadRationHZWithCondition(m_dicStageRationZDY, rationRuleText, s_isShowSwlSPT, s_isShowSwlBCP, treeListNode, Me.tlSwlRationHZ)
            End If
        ElseIf (TabQDItem.SelectedIndex = 5) Then
            Dim rationRuleText As String = ""
            If (rbtnQDDERaionAll.Checked) Then
                rationRuleText = rbtnQDDERaionAll.Text
            ElseIf (rbtnQDDERaionMaterial.Checked) Then
                rationRuleText = rbtnQDDERaionMaterial.Text
            ElseIf (rbtnQDDERaionSPT.Checked) Then
                rationRuleText = rbtnQDDERaionSPT.Text
            ElseIf (rbtnQDDERaionBCP.Checked) Then
                rationRuleText = rbtnQDDERaionBCP.Text
            End If
            LoadStageData(tvStageTypeName.SelectedNode, False, treeListNode)
            LoadRationHZWithCondition(m_dicStageRation, rationRuleText, s_isShowQddeSPT, s_isShowQddeBCP, treeListNode, Me.tlQDDERationHZ)

        End If
    End Sub

    Private Sub SetPageVisible()
        ' Only tabs 0 and 2 show the split container's second panel.
        Select Case TabQDItem.SelectedIndex
            Case 0, 2
                Me.SplitContainer_RationHZ.Panel2Collapsed = False
            Case Else
                Me.SplitContainer_RationHZ.Panel2Collapsed = True
        End Select
    End Sub

    Private Sub cbBoxResultRound_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbBoxResultRound.SelectedIndexChanged
        ' The rounding setting is read first so that InitData and RepaintData use it; the click
        ' handler then runs with Nothing arguments to refresh the material view, so it must not
        ' depend on sender or e.
        GetRationReultRound()
        InitData()
        RepaintData()
        dgvDEMatName_Click(Nothing, Nothing)
    End Sub

End Class

''' <summary>
''' 物料分层厚度排序帮助类
''' </summary>
Public Class StageOrder : Implements IComparer
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Elements whose type has a blank CSLC value sort after all numbered layers. CInt throws if
    ''' CSLC holds non-numeric text.
    ''' </summary>
    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer
        Dim elementA As Element = DirectCast(x, Element)
        Dim elementB As Element = DirectCast(y, Element)

        ' Each element's type is fetched from m_doc, and its "CSLC" value is read and compared as
        ' an integer, so "9" sorts before "10".
        Dim a_stage As String = RevitDBOClass.GetProperValue(m_doc.GetElement(elementA.GetTypeId()), m_doc, "CSLC")
        Dim b_stage As String = RevitDBOClass.GetProperValue(m_doc.GetElement(elementB.GetTypeId()), m_doc, "CSLC")
        If (Not String.IsNullOrWhiteSpace(a_stage) AndAlso Not String.IsNullOrWhiteSpace(b_stage)) Then
            If (CInt(a_stage) = CInt(b_stage)) Then
                result = 0
            ElseIf (CInt(a_stage) > CInt(b_stage)) Then
                result = 1
            Else
                result = -1
            End If
        ElseIf (Not String.IsNullOrWhiteSpace(a_stage)) Then
            result = -1
        ElseIf (Not String.IsNullOrWhiteSpace(b_stage)) Then
            result = 1
        End If

        ' When both values are blank, result keeps its default of 0 and the elements count as
        ' equal.
        Return result
    End Function
End Class

''' <summary>
''' 材料比例排序帮助类
''' </summary>
Public Class RationOrder : Implements IComparer
    Public Sub New()

    End Sub

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer
        Dim nodeA As TreeListNode = DirectCast(x, TreeListNode)
        Dim nodeB As TreeListNode = DirectCast(y, TreeListNode)

        ' Column 2 is compared as text, not as a number, so "10" sorts before "9". A Nothing cell
        ' compares equal to an empty string.
        Dim a_stage As String = CStr(nodeA.GetValue(2))
        Dim b_stage As String = CStr(nodeB.GetValue(2))
        If (a_stage = b_stage) Then
            result = 0
        ElseIf (a_stage > b_stage) Then
            result = 1
        Else
            result = -1
        End If

        Return result
    End Function
End Class

Public Class MaterialCategoryOrder : Implements IComparer

    Private m_dicCLBKeyIsID As Dictionary(Of Integer, CLB)
    ''' <summary>
    ''' 材料类别帮助类
    ''' </summary>
    Public Sub New(dicCLBKeyIsID As Dictionary(Of Integer, CLB))
        m_dicCLBKeyIsID = dicCLBKeyIsID
    End Sub

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer
        Dim itemA As Collection = DirectCast(x, Collection)
        Dim itemB As Collection = DirectCast(y, Collection)

        ' VB Collection indexes start at 1, so this takes the first item of each entry, which must
        ' be a StageRationData.
        Dim a_stageData As ReportCommonLib.StageRationData = DirectCast(itemA(1), ReportCommonLib.StageRationData)
        Dim b_stageData As ReportCommonLib.StageRationData = DirectCast(itemB(1), ReportCommonLib.StageRationData)
        Dim categryIndexA As Integer = 0
        Dim categryIndexB As Integer = 0
        ' A ration ID that is not in the dictionary keeps rank 0 and ties with "土".
        If (m_dicCLBKeyIsID.ContainsKey(a_stageData.rationID)) Then
            Dim clb As CLB = m_dicCLBKeyIsID(a_stageData.rationID)
            categryIndexA = GetMaterialCategroyIndex(clb.CLLB)
        End If
        If (m_dicCLBKeyIsID.ContainsKey(b_stageData.rationID)) Then
            Dim clb As CLB = m_dicCLBKeyIsID(b_stageData.rationID)
            categryIndexB = GetMaterialCategroyIndex(clb.CLLB)
        End If
        If (categryIndexA = categryIndexB) Then
            result = 0
        ElseIf (categryIndexA > categryIndexB) Then
            result = 1
        Else
            result = -1
        End If

        Return result
    End Function

    ''' <summary>
    ''' This maps a category name to its sort rank; for example, "岩" gives 2 and sorts after "砂" at
    ''' 1. Any name that is not listed falls through to 0, the same rank as "土".
    ''' </summary>
    Private Function GetMaterialCategroyIndex(matCategory As String) As Integer
        Dim result As Integer
        Select Case (matCategory)
            Case ("土")
                result = 0
            Case ("砂")
                result = 1
            Case ("岩")
                result = 2
            Case ("素混凝土")
                result = 3
            Case ("钢筋混凝土")
                result = 4
            Case ("盐渍土")
                result = 5
            Case ("路面")
                result = 6
            Case ("软土0")
                result = 7
        End Select

        Return result
    End Function
End Class
