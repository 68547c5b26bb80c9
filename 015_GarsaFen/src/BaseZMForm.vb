' Dialog that drives the AutoZM external event handler. Init creates the handler and its event,
' and fills the tree's "DJCT" node with one checked entry per element name, skipping columns,
' floors and site elements and adding every DirectShape. It also offers width presets. The pick
' button stores the width and pick mode, collects the checked names and raises the event so Revit
' runs the handler. Closing the form restores module data and disposes the event.
Imports Autodesk.Revit.DB
Imports System.Windows.Forms

Public Class BaseZMForm
    Private doc As Document
    ''' <summary>
    ''' Shared, so a width chosen here persists across form instances and becomes the default shown
    ''' by Init.
    ''' </summary>
    Public Shared m_Width As Integer = 100            '砖模的宽度
    Public m_selectNodeNames As New List(Of String)
    Public m_Type As WallType                        ' 墙类型
    ''' <summary>
    ''' Set by the button handlers just before the event is raised.
    ''' </summary>
    Public m_bPickObject As Boolean = False         '是否选择图纸 选择为true
    Private m_DJCTlist As New List(Of Element)   '独基承台
    Private m_JCLlist As New List(Of Element)   '基础梁
    Private m_FBJClist As New List(Of Element)   '筏板基础
    Private m_JSJlist As New List(Of Element)   '集水井
    Private m_TXJClist As New List(Of Element)  '条形基础
    Private m_ZDClist As New List(Of Element)   '柱墩
    ''' <summary>
    ''' Stays False until Init finishes populating, and is cleared while code changes check states,
    ''' so AfterCheck ignores those changes.
    ''' </summary>
    Private bStart As Boolean = False
    Public m_Handler As AutoZM
    Public m_ExEvent As Autodesk.Revit.UI.ExternalEvent
    ''' <summary>
    ''' Captured on Enter and put back when InputControl rejects the text.
    ''' </summary>
    Private OldValue As String = ""

    ''' <summary>
    ''' Must run before any button is pressed, since the external event used by the buttons is
    ''' created here.
    ''' </summary>
    Public Sub Init(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application)
        m_Handler = New AutoZM()
        m_ExEvent = Autodesk.Revit.UI.ExternalEvent.Create(m_Handler)
        ' Back-reference so the handler can read this form's fields when it executes.
        m_Handler.ZmForm = Me

        Me.doc = doc
        Dim dicElement As IDictionary(Of Integer, IList(Of Element)) = ComponentFunctionLib.GetElementClass.GetAllElementDic()
        Dim elementList As New List(Of Element)
        For Each keyValue As KeyValuePair(Of Integer, IList(Of Element)) In dicElement
            Dim listElement As IList(Of Element) = keyValue.Value
            For Each elem As Element In listElement
                If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Columns OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Floors OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Site Then Continue For
                elementList.Add(elem)

            Next
        Next
        Dim dc As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(DirectShape))
        elementList.AddRange(dc.ToElements)
        Me.m_DJCTlist = elementList
        ' The designer tree must already contain a node keyed "DJCT"; repeated element names
        ' produce repeated child nodes.
        Dim nodeTotal As TreeNode = TreeView1.Nodes("DJCT")
        Dim treeNode1 As TreeNode = Nothing
        If m_DJCTlist.Count <> 0 Then
            For Each Element1 As Element In m_DJCTlist


                treeNode1 = nodeTotal.Nodes.Add(Element1.Name)
                treeNode1.Checked = True
            Next
        End If


        ComboBox1.Items.Add("100")
        ComboBox1.Items.Add("150")
        ComboBox1.Items.Add("200")
        ' The Integer is converted to text implicitly, so 100 shows as "100".
        ComboBox1.Text = m_Width
        bStart = True
    End Sub

    Private Sub TreeView1_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCheck
        If bStart = False Then Return
        ' Checking or unchecking the parent sets every child to the same state.
        If e.Node.Level = 0 Then
            If e.Node.Checked = True Then
                For Each tn As TreeNode In e.Node.Nodes
                    bStart = False
                    tn.Checked = True
                Next
                bStart = True
            Else
                For Each tn As TreeNode In e.Node.Nodes
                    bStart = False
                    tn.Checked = False
                Next
                bStart = True
            End If

        Else
            ' A child change makes the parent checked only when all children are checked; for
            ' example, 3 of 4 checked leaves the parent unchecked.
            bStart = False
            Dim pNode As TreeNode = e.Node.Parent
            Dim flag As Integer = 0
            For Each tn As TreeNode In pNode.Nodes
                If tn.Checked = True Then
                    flag += 1
                End If

            Next
            If flag = 0 Then
                pNode.Checked = False
            ElseIf flag = pNode.Nodes.Count Then
                pNode.Checked = True
            Else
                pNode.Checked = False
            End If
            bStart = True

        End If

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        '输入数值检查
        InputControl()
    End Sub

    Private Sub ComboBox1_Leave(sender As Object, e As EventArgs) Handles ComboBox1.Leave
        '输入检查
        InputControl()
    End Sub

    Private Sub InputControl()
        ' OrElse short-circuits, so the Integer conversion only runs on numeric text within range;
        ' "0" is rejected and the previous text restored.
        If IsNumeric(ComboBox1.Text) = False OrElse ComboBox1.Text = "" OrElse Math.Abs(CDbl(ComboBox1.Text)) > Integer.MaxValue OrElse CType(ComboBox1.Text, Integer) = 0 Then
            MsgBox("请输入正整数！", MsgBoxStyle.Information, "提示")
            ComboBox1.Text = OldValue
            Return
        End If
    End Sub

    Private Sub BtnAuto_Click(sender As Object, e As EventArgs)

        ' Throws if the text is not an integer, which InputControl's checks on Leave and selection
        ' are meant to prevent.
        m_Width = CType(ComboBox1.Text, Integer)
        m_bPickObject = False
        GetSelectNode()

        ' Raise only queues the request; Revit later calls AutoZM.Execute, so every field it reads
        ' must be set first.
        m_ExEvent.Raise()
    End Sub
    Private Sub BtnPick_Click(sender As Object, e As EventArgs) Handles BtnPick.Click
        m_Width = CType(ComboBox1.Text, Integer)
        m_bPickObject = True
        GetSelectNode()

        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' Rebuilds the list from scratch, leaving it empty when the node has no children.
    ''' </summary>
    Public Sub GetSelectNode()
        m_selectNodeNames.Clear()
        Dim n1 As TreeNode

        n1 = TreeView1.Nodes("DJCT")

        Dim count As Integer = n1.GetNodeCount(False)

        If count = 0 Then

            Return

        End If

        For Each n As TreeNode In n1.Nodes

            If n.Checked = False Then Continue For

            m_selectNodeNames.Add(n.Text)

        Next
    End Sub

    Private Sub ComboBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox1.KeyPress

        Dim strText As String = String.Empty

        If Not sender Is Nothing Then
            strText = CType(sender, ComboBox).Text
        End If
        ' strText is the text before this key, so the check below only blocks "0" as the first
        ' character: "10" can be typed but "0" cannot.
        If e.KeyChar <> ControlChars.Back AndAlso Not IsNumeric(e.KeyChar) Then '为避免退格键和数字之外的其它符号输入,可用~e.Handled=true能也可用~Char.IsNumber(e.KeyChar)
            e.Handled = True
        Else
            If strText.Length = 0 Then
                If e.KeyChar = "0" Then '不可在第一个字符输入0
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    Private Sub ComboBox1_Enter(sender As Object, e As EventArgs) Handles ComboBox1.Enter
        OldValue = ComboBox1.Text
    End Sub

    ''' <summary>
    ''' Disposing the event prevents it from being raised after the form is gone.
    ''' </summary>
    Private Sub BaseZMForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        FuncIxreVik.PubModule.m_Handler.RestoreData()
        If m_ExEvent IsNot Nothing Then m_ExEvent.Dispose()
    End Sub
End Class
