' A dialog that collects settings for a temporary 3D view spanning a range of floor levels in a
' Revit document. Set funName, then call Init with the document before showing the form. Init
' fills the floor checklist from the document's levels and, for "家装", rebuilds the component tree
' from database tables. Checking floors recomputes the vertical bounds and default name, and the
' offset boxes keep millimetre offsets in feet. OK validates the span, folds the offsets into the
' bounds, gathers unchecked tree node texts and closes; the caller then reads the public fields.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports ComponentFunctionLib
Imports SqlDbOperating
Public Class LCSWForm
    Private doc As Document

    Public m_bShowBox As Boolean = True
    Private m_bDefaultName As Boolean = True
    Public m_View3DName As String = "临时视图"
    ''' <summary>
    ''' Top and bottom of the selected floor span, in the units of Level.Elevation (feet). They are
    ''' recomputed on each floor check change, and OK adds the offsets to them.
    ''' </summary>
    Public m_UpZ As Double = 0, m_DownZ As Double = 0
    ''' <summary>
    ''' Offsets in feet, converted from the millimetre values typed into TextBox2 (upper) and
    ''' TextBox3 (lower).
    ''' </summary>
    Public m_UpOffset As Double = 0, m_DownOffset As Double = 0
    ''' <summary>
    ''' Texts of unchecked component nodes. Each successful OK click appends to this list and
    ''' nothing here clears it.
    ''' </summary>
    Public m_HideNodes As New List(Of String)
    Public m_HideItems As New List(Of Element)
    ''' <summary>
    ''' Undefined means no display style is chosen; the radio buttons set the other values.
    ''' </summary>
    Public m_DisplayStyle As DisplayStyle = DisplayStyle.Undefined

    Public funName As String = ""

    ''' <summary>
    ''' When True, FloorList_ItemCheck ignores check changes.
    ''' </summary>
    Private bAuto As Boolean = False

    '楼层列表
    Private m_FloorLevels As List(Of Level)

    ''' <summary>
    ''' Indices into both m_FloorLevels and FloorList, with -1 meaning no selection. The single
    ''' index is set for one checked floor, and Min/Max for several.
    ''' </summary>
    Private m_selectLevelIndex As Integer = -1
    Private m_selectLevelIndexMin As Integer = -1
    Private m_selectLevelIndexMax As Integer = -1

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    ''' <summary>
    ''' funName is tested here, so it must be assigned before Init is called.
    ''' </summary>
    Public Sub Init(ByVal doc As Document)
        Me.doc = doc
        Me.AcceptButton = Me.Btn_OK

        '获取楼层信息
        m_FloorLevels = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(doc)
        ' Items are added in list order, so a checklist index equals the m_FloorLevels index that
        ' FloorList_ItemCheck uses.
        For Each lev In m_FloorLevels
            Me.FloorList.Items.Add(lev.Name, False)
        Next

        '对家装的构件树进行过滤
        If Me.funName = "家装" Then
            ' The designer-built tree is replaced, and node 0 becomes the "全部" root that
            ' Btn_OK_Click walks.
            Me.TreeView1.Nodes.Clear()
            Dim pub_cpt_type As DataSet = Nothing
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara("select id,cpttype from pub_cpt_type order by id", pub_cpt_type, "查询图层信息") = False Then
                Return
            End If

            Dim aryTypes() As String = {"电器", "家具", "窗帘", "智能门锁", "标识", "智能水电表"}
            Me.TreeView1.Nodes.Add("全部")
            ' Looping over aryTypes first keeps categories in array order, not database order.
            ' Types missing from the table get no node, and duplicate cpttype rows each add a
            ' node.
            For i As Integer = 0 To aryTypes.Length - 1
                For Each row As DataRow In pub_cpt_type.Tables(0).Rows
                    Dim typecode As String = row.Item("cpttype")
                    If typecode = aryTypes(i) Then
                        Dim pNode = Me.TreeView1.Nodes.Item(0).Nodes.Add(aryTypes(i))
                        pNode.Checked = True
                        Dim pid As Integer = row.Item("id")
                        AddSubNode(pNode, pid)

                    End If
                Next
            Next
        End If
        '展开节点
        Me.TreeView1.Nodes.Item(0).Expand()
    End Sub
    ''' <summary>
    ''' Adds one checked child for every pub_cpt_class row whose pid matches. pid fills the "?"
    ''' placeholder positionally. On query failure the parent is left without children.
    ''' </summary>
    Private Sub AddSubNode(ByRef PNode As TreeNode, ByRef pid As Integer)
        Dim pub_cpt_class As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara("select typename from pub_cpt_class where pid=?", pub_cpt_class, "查询图层信息出错！") = False Then
            Return
        End If
        For i As Integer = 0 To pub_cpt_class.Tables(0).Rows.Count - 1
            Dim subNode = PNode.Nodes.Add(CStr(pub_cpt_class.Tables(0).Rows(i).Item("typename")))
            subNode.Checked = True
        Next
    End Sub

    ''' <summary>
    ''' ItemCheck fires before CheckedIndices changes, so the method rebuilds the resulting checked
    ''' set from the current indices plus e.NewValue.
    ''' </summary>
    Private Sub FloorList_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles FloorList.ItemCheck
        If bAuto = True Then Return

        '如果是第一个框，需要判断是否选择 量全部楼层
        If e.Index = 0 Then
            If e.NewValue = CheckState.Checked Then
                Me.TextBox3.Text = -3000
            ElseIf e.NewValue = CheckState.Unchecked Then
                Me.TextBox3.Text = 0
            End If
        End If

        Dim aryChecked As New List(Of Integer)
        If FloorList.CheckedIndices.Count = 0 Then
            If e.NewValue = CheckState.Checked Then
                aryChecked.Add(e.Index)
            End If
        Else
            For Each index As Integer In FloorList.CheckedIndices
                aryChecked.Add(index)
            Next
            If e.NewValue = CheckState.Checked Then
                aryChecked.Add(e.Index)
            Else
                aryChecked.Remove(e.Index)
            End If
        End If

        If aryChecked.Count = 0 Then
            '无选中
            Me.m_selectLevelIndex = -1
            Me.m_selectLevelIndexMin = -1
            Me.m_selectLevelIndexMax = -1
            TextBox1.Text = ""
            Return
        ElseIf aryChecked.Count = 1 Then
            '单选状态
            Me.m_selectLevelIndex = aryChecked.Item(0)
            ' The last level has no next entry, so the top is its elevation plus 19.685 ft (about
            ' 6000 mm).
            If Me.m_selectLevelIndex = Me.m_FloorLevels.Count - 1 Then
                m_UpZ = Me.m_FloorLevels(Me.m_selectLevelIndex).Elevation + 19.685
            Else
                m_UpZ = Me.m_FloorLevels(Me.m_selectLevelIndex + 1).Elevation
            End If
            m_DownZ = Me.m_FloorLevels(Me.m_selectLevelIndex).Elevation

            TextBox1.Text = m_FloorLevels.Item(Me.m_selectLevelIndex).Name & "三维视图"
            Me.m_View3DName = TextBox1.Text
        Else
            '多选状态
            '获取上下标
            Dim min As Integer = 900
            Dim max As Integer = 0
            For Each i In aryChecked
                min = System.Math.Min(min, i)
                max = System.Math.Max(max, i)
            Next
            Me.m_selectLevelIndexMin = min
            Me.m_selectLevelIndexMax = max

            ' Example with 5 levels and indices 1 and 3 checked: bottom is level 1's elevation and
            ' top is level 4's. If index 4 is checked, top becomes level 4 + 19.685.
            If max = Me.m_FloorLevels.Count - 1 Then
                m_UpZ = Me.m_FloorLevels(max).Elevation + 19.685
            Else
                m_UpZ = Me.m_FloorLevels(max + 1).Elevation
            End If
            m_DownZ = Me.m_FloorLevels(min).Elevation

            TextBox1.Text = m_FloorLevels.Item(min).Name & "～" & m_FloorLevels.Item(max).Name & "三维视图"
            Me.m_View3DName = TextBox1.Text
        End If

    End Sub


    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        m_bShowBox = Me.CheckBox1.Checked
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        m_bDefaultName = Me.CheckBox2.Checked
        ' While the default name is on, the box is read-only and TextBox1_TextChanged skips
        ' copying. FloorList_ItemCheck writes m_View3DName directly instead.
        TextBox1.ReadOnly = Me.CheckBox2.Checked
    End Sub

    ''' <summary>
    ''' With custom naming, every edit, including text written by FloorList_ItemCheck, becomes the
    ''' view name.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If m_bDefaultName = True Then Return
        m_View3DName = TextBox1.Text
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        m_UpOffset = 0
        Try
            ' CInt rounds decimals, and empty text or a lone "-" throws and yields 0. Example:
            ' "1500" gives 1500 / 304.8 ≈ 4.92 ft.
            m_UpOffset = CInt(TextBox2.Text)
        Catch ex As Exception
            m_UpOffset = 0
        End Try
        '单位转换
        m_UpOffset = m_UpOffset / 304.8
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        m_DownOffset = 0
        Try
            m_DownOffset = CInt(TextBox3.Text)
        Catch ex As Exception
            m_DownOffset = 0
        End Try
        m_DownOffset = m_DownOffset / 304.8
    End Sub


    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        If Me.FloorList.CheckedIndices.Count = 0 Then
            MsgBox("未选择楼层！", , "提示：")
            Exit Sub
        End If

        If Me.m_View3DName = "" Then
            MsgBox("三维视图名称不得为空。", MsgBoxStyle.Information, "提示")
            TextBox1.Focus()
            Exit Sub
        End If


        ' This compares the floor span with the offsets included, before they are applied
        ' below.
        If GeometryMath.double_equals((m_UpZ + m_UpOffset) - (m_DownZ + m_DownOffset), 0) OrElse (m_UpZ + m_UpOffset) < (m_DownZ + m_DownOffset) Then
            MsgBox("偏移值引起的数据异常！", , "提示：")
            Exit Sub
        End If

        ' The sums are stored in the bounds themselves, so the caller reads final values without
        ' reapplying the offsets.
        m_UpZ += m_UpOffset
        m_DownZ += m_DownOffset

        ' Only the root's direct children and their children are scanned. Of the top-level
        ' categories, only an unchecked "钢筋" is recorded itself, while unchecked subnodes are
        ' recorded under every category.
        For Each pNode As TreeNode In TreeView1.Nodes.Item(0).Nodes
            '判断 钢筋 节点
            If pNode.Text = "钢筋" Then
                If pNode.Checked = False Then
                    m_HideNodes.Add(pNode.Text)
                End If
            End If
            For Each subNode As TreeNode In pNode.Nodes
                If subNode.Checked = False Then
                    m_HideNodes.Add(subNode.Text)
                End If
            Next
        Next

        ' Unticking CheckBox3 discards any style the radio buttons set earlier.
        If Me.CheckBox3.Checked = False Then
            m_DisplayStyle = DisplayStyle.Undefined
        End If

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Setting Checked on each child raises AfterCheck for that child, so the change cascades down
    ''' every level.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck
        If e.Node.Nodes.Count = 0 Then
            Exit Sub
        End If


        For Each subNode As TreeNode In e.Node.Nodes
            subNode.Checked = e.Node.Checked
        Next

    End Sub

    ''' <summary>
    ''' SetItemChecked raises ItemCheck for each item, so bounds and name are recomputed per item.
    ''' Index 0 also sets the lower offset to -3000.
    ''' </summary>
    Private Sub Btn_All1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_All1.Click
        For i As Integer = 0 To FloorList.Items.Count - 1
            FloorList.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub Btn_Clear1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Clear1.Click
        For i As Integer = 0 To FloorList.Items.Count - 1
            FloorList.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Enabling selects RadioButton2, which sets ShadingWithEdges. Disabling leaves m_DisplayStyle
    ''' unchanged until OK resets it.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If Me.CheckBox3.Checked = True Then
            RadioButton1.Enabled = True
            RadioButton2.Enabled = True
            RadioButton3.Enabled = True
            RadioButton2.Checked = True
        Else
            RadioButton1.Enabled = False
            RadioButton2.Enabled = False
            RadioButton3.Enabled = False
            RadioButton2.Checked = False
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If Me.RadioButton1.Checked Then
            m_DisplayStyle = DisplayStyle.Wireframe
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If Me.RadioButton2.Checked Then
            m_DisplayStyle = DisplayStyle.ShadingWithEdges
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If Me.RadioButton3.Checked Then
            m_DisplayStyle = DisplayStyle.FlatColors
        End If
    End Sub

    '下部剖面偏移
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        ' Permits numeric characters, backspace (Chr(8)) and minus. Char.IsNumber accepts any
        ' Unicode numeric character, and text CInt cannot parse leaves the offset at 0.
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> Chr(8) AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    '上部剖面偏移
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        ' Same filter as the lower offset box, applied to the upper offset.
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> Chr(8) AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub
End Class
