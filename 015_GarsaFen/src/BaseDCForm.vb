' Shows a Revit selection dialog and passes what the user picks to an external-event handler. Init
' must run first: it creates the AutoDC handler and its ExternalEvent, collects document elements
' (plus every DirectShape), and lists their names as checked children under the "DJCT" tree node.
' The width and offset combo boxes are filtered while typing and checked again when focus leaves.
' BtnPick copies in-range values into the shared fields, gathers the checked names into
' m_selectNodeNames, and then raises the event. Closing the form calls RestoreData on the handler
' held by PubModule.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports ComponentFunctionLib
Imports FuncIxreVik


Public Class BaseDCForm
    Dim m_doc As Document
    Public m_selectNodeNames As List(Of String)
    Public m_Type As FloorType
    ''' <summary>
    ''' Shared fields live at class level, so the last accepted width and offset carry over to the
    ''' next form instance and become the defaults shown by Init.
    ''' </summary>
    Public Shared m_Width As Integer = 100
    Public Shared m_OutL As Integer = 100
    Public m_bPickObject As Boolean = False
    Dim m_DJCTlist, m_JCLlist, m_FBJClist, m_TXJClist As List(Of Element)
    ''' <summary>
    ''' Guard flag: AfterCheck does nothing while it is False, which stops Init's own Checked
    ''' assignments and the handler's cascading assignments from re-entering it.
    ''' </summary>
    Dim bStart As Boolean = False
    Public m_Handler As AutoDC
    Public m_ExEvent As ExternalEvent
    ''' <summary>
    ''' One snapshot for both combo boxes, taken on Enter and put back on an invalid Leave; only the
    ''' focused box uses it at any moment.
    ''' </summary>
    Public OldValue As String = ""
    Public Sub New()
        m_selectNodeNames = New List(Of String)()
        m_DJCTlist = New List(Of Element)
        m_JCLlist = New List(Of Element)
        m_FBJClist = New List(Of Element)
        m_TXJClist = New List(Of Element)
        ' 此调用是设计器所必需的。
        InitializeComponent()

    End Sub
    Public Sub Init(doc As Document, app As Autodesk.Revit.ApplicationServices.Application)
        m_Handler = New AutoDC()
        ' Revit API calls are made by the handler when the raised ExternalEvent runs in Revit's
        ' API context, not directly from this form.
        m_ExEvent = ExternalEvent.Create(m_Handler)
        ' The back-reference gives the handler access to this form's public fields.
        m_Handler.DcForm = Me
        m_doc = doc
        Dim Dic = GetElementClass.GetAllElementDic()
        Dim CollectList As New List(Of Element)
        For Each item In Dic
            Dim AddList = item.Value
            For Each elem In AddList
                ' Elements in these three fixed category ids are left out; the other entries from
                ' every dictionary value are kept.
                If elem.Category.Id.IntegerValue = -2000023 Then
                    Continue For
                End If
                If elem.Category.Id.IntegerValue = -2000014 Then
                    Continue For
                End If
                If elem.Category.Id.IntegerValue = -2000997 Then
                    Continue For
                End If
                CollectList.Add(elem)
            Next
        Next
        ' DirectShapes are appended after the filter, so they are listed whatever their category.
        Dim collect = New FilteredElementCollector(doc).OfClass(GetType(DirectShape))
        CollectList.AddRange(collect.ToElements())
        m_DJCTlist = CollectList
        '独基承台
        Dim node5 = TreeView1.Nodes("DJCT")
        Dim subnode5 As TreeNode = Nothing
        If m_DJCTlist.Count <> 0 Then
            For Each m In m_DJCTlist
                ' Nodes are added by name only, so two elements with the same name give two
                ' identical entries, and both reach m_selectNodeNames if checked.
                subnode5 = node5.Nodes.Add(m.Name)
                subnode5.Checked = True
            Next
        End If
        ComboBox2.Items.Add("100")
        ComboBox2.Items.Add("150")
        ComboBox2.Items.Add("200")
        ' The Integer is converted to text, so a first run shows "100".
        ComboBox2.Text = m_Width
        ComboBox4.Items.Add("100")
        ComboBox4.Items.Add("150")
        ComboBox4.Items.Add("200")
        ComboBox4.Text = m_OutL
        ' Set last so the tree checks made above run no cascade logic.
        bStart = True
    End Sub
    Private Sub TreeView1_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCheck
        '不能用BeforeCheck，Checked值反了
        If bStart = False Then
            Exit Sub
        End If
        If e.Node.Level = 0 Then
            If e.Node.Checked = True Then '勾选处理
                For Each node As TreeNode In e.Node.Nodes

                    ' Turning the guard off before each child stops the child's own AfterCheck
                    ' from recounting the parent in the middle of the loop.
                    bStart = False
                    node.Checked = True
                Next
                bStart = True
            Else '撤销勾选处理
                For Each node As TreeNode In e.Node.Nodes
                    bStart = False
                    node.Checked = False
                Next
                bStart = True
            End If
        Else
            '判断父节点
            bStart = False
            ' Child changed: the parent is recounted, e.g. 3 children with 2 checked leaves the
            ' parent unchecked, and with 3 checked the parent is checked.
            Dim pnode As TreeNode = e.Node.Parent
            '遍历根节点下的所有子节点，统计选中子节点的个数
            Dim count As Integer = 0
            For Each Node As TreeNode In pnode.Nodes
                If Node.Checked = True Then
                    count += 1
                End If
            Next
            '如果count为0，说明没有一个子节点被选中，将父节点置未选中
            '如果count大于0但小于pnode.Nodes.Count,说明子节点有的选中，有的未选中，将根节点置未选中
            '如果count等于pnode.Nodes.Count,说明全部子节点被选中，将根节点置选中
            If count = 0 Then
                pnode.Checked = False
            ElseIf count = pnode.Nodes.Count Then
                pnode.Checked = True
            Else
                pnode.Checked = False
            End If
            bStart = True
        End If
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged

    End Sub

    Private Sub ComboBox2_Leave(sender As Object, e As EventArgs) Handles ComboBox2.Leave
        ' OrElse short-circuits, so the numeric zero test runs only on numeric text; "", "abc" or
        ' "0" brings back the value captured on Enter.
        If ComboBox2.Text = "" OrElse Not IsNumeric(ComboBox2.Text) OrElse ComboBox2.Text = 0 Then
            MsgBox("请输入正整数！", , "提示")
            ComboBox2.Text = OldValue
        End If
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox4.SelectedIndexChanged

    End Sub

    Private Sub ComboBox4_Leave(sender As Object, e As EventArgs) Handles ComboBox4.Leave
        ' Zero is accepted here, unlike the width box; only empty or non-numeric text is rejected.
        If ComboBox4.Text = "" OrElse (Not IsNumeric(ComboBox4.Text)) Then
            MsgBox("请输入数字！", , "提示")
            ComboBox4.Text = OldValue
        End If
    End Sub

    Private Sub BtnPick_Click(sender As Object, e As EventArgs) Handles BtnPick.Click
        ' Text outside 1 to under 20000 is ignored silently and m_Width keeps its earlier value,
        ' e.g. "25000" leaves 100; text with a fraction is rounded when stored in the Integer.
        If IsNumeric(ComboBox2.Text) AndAlso CDbl(ComboBox2.Text) >= 1 AndAlso CDbl(ComboBox2.Text) < 20000 Then
            m_Width = ComboBox2.Text
        End If
        If IsNumeric(ComboBox4.Text) AndAlso CDbl(ComboBox4.Text) >= -400 AndAlso CDbl(ComboBox4.Text) < 20000 Then
            m_OutL = ComboBox4.Text
        End If

        ' The names are gathered before Raise because Raise only queues the handler, which runs
        ' later and reads the form's state at that time.
        m_bPickObject = True
        GetSelectNode()
        m_ExEvent.Raise()
    End Sub

    Public Sub GetSelectNode()
        ' Rebuilt from empty on every call, so names from an earlier pick do not build up.
        m_selectNodeNames.Clear()

        '独基承台
        Dim node5 = TreeView1.Nodes("DJCT")
        ' GetNodeCount(False) counts direct children only.
        If node5.GetNodeCount(False) <> 0 Then

            For Each m In node5.Nodes
                Dim node As TreeNode = m
                If node.Checked = False Then
                    Continue For
                End If
                m_selectNodeNames.Add(node.Text)
            Next
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        For Each n As TreeNode In TreeView1.Nodes

            n.Checked = True
            For Each m As TreeNode In n.Nodes
                m.Checked = True
            Next

        Next
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        For Each n As TreeNode In TreeView1.Nodes
            n.Checked = False
            For Each m As TreeNode In n.Nodes
                m.Checked = False
            Next
        Next
    End Sub
    ''' <summary>
    ''' Allows digits and backspace; on an empty box a leading '0' is dropped, e.g. typing 0 then 5
    ''' gives "5".
    ''' </summary>
    Private Sub ComboBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox2.KeyPress
        Dim sValue As String = String.Empty
        If sender IsNot Nothing Then sValue = CType(sender, System.Windows.Forms.ComboBox).Text
        ' 判断用户输入的是否为数字和退格符 （为什么要写个退格符?可以试试不加的效果）。
        If e.KeyChar <> Chr(Keys.Back) AndAlso Not IsNumeric(e.KeyChar) Then
            ' 输入的不是数字，不处理。
            e.Handled = True
        Else
            ' 用户输入的是数字或者退格符。
            If sValue.Length = 0 Then
                ' 当输入第一个字符时，这里是输入0时，不处理（因为0不能作为第一个字符）
                If e.KeyChar = "0" Then e.Handled = True
            End If
        End If
    End Sub

    Private Sub ComboBox2_Enter(sender As Object, e As EventArgs) Handles ComboBox2.Enter
        OldValue = ComboBox2.Text
    End Sub

    ''' <summary>
    ''' Allows digits, '.', and backspace; a '.' typed into an empty box is dropped.
    ''' </summary>
    Private Sub ComboBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox4.KeyPress
        Dim sValue As String = String.Empty
        If sender IsNot Nothing Then sValue = CType(sender, System.Windows.Forms.ComboBox).Text
        ' 判断用户输入的是否为数字、小数点和退格符。
        If e.KeyChar <> Chr(Keys.Back) AndAlso Not IsNumeric(e.KeyChar) AndAlso e.KeyChar <> "." Then
            ' 输入的不是数字，不处理。
            e.Handled = True
        Else
            ' 用户输入的是数字、小数点或者退格符。
            If sValue.Length = 0 Then
                ' 当输入第一个字符时，输入小数点不处理（因为小数点不能作为第一个字符）
                If e.KeyChar = "." Then e.Handled = True

            End If
        End If
    End Sub

    Private Sub ComboBox4_Enter(sender As Object, e As EventArgs) Handles ComboBox4.Enter
        OldValue = ComboBox4.Text
    End Sub

    Private Sub ComboBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> Chr(8) AndAlso e.KeyChar <> Chr(Keys.C) Then e.Handled = True
    End Sub

    Private Sub BaseDCForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Goes through PubModule's handler, not this form's m_Handler field.
        PubModule.m_Handler.RestoreData()
    End Sub
End Class
