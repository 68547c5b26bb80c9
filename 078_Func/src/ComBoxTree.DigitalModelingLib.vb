' RebarChange.ComBoxTree: a combo box whose drop-down is a tree (categories and
' their families). Written from its callers (013 StreerLampChangeMainForm, 069 BlockChangeMainForm): they fill
' TreeView, read and set Text, and refresh the tree when its Enabled state changes, which it does as the drop-down
' opens (True) and closes (False). Picking a node puts the node's text in the box and closes the drop-down.
Imports System.Windows.Forms

Namespace Global.RebarChange
    Partial Public Class ComBoxTree
        Inherits ComboBox

        Private ReadOnly m_tree As New TreeView()
        Private ReadOnly m_host As ToolStripControlHost
        Private ReadOnly m_dropDown As New ToolStripDropDown()

        Public Sub New()
            m_tree.Enabled = False
            m_tree.BorderStyle = BorderStyle.None
            m_tree.HideSelection = False
            m_host = New ToolStripControlHost(m_tree) With {.AutoSize = False, .Margin = Padding.Empty, .Padding = Padding.Empty}
            m_dropDown.Padding = Padding.Empty
            m_dropDown.Items.Add(m_host)
            AddHandler m_tree.NodeMouseClick, AddressOf TreeNodeClicked
            AddHandler m_dropDown.Closed, Sub(s, e) m_tree.Enabled = False
            Me.DropDownHeight = 1
        End Sub

        ''' <summary>The tree that the drop-down shows.</summary>
        Public ReadOnly Property TreeView As TreeView
            Get
                Return m_tree
            End Get
        End Property

        Protected Overrides Sub OnDropDown(e As EventArgs)
            MyBase.OnDropDown(e)
            ShowTree()
        End Sub

        ''' <summary>Opens the tree under the box (the callers refresh it on the Enabled change first).</summary>
        Public Sub ShowTree()
            m_tree.Enabled = True
            m_host.Size = New System.Drawing.Size(Math.Max(Me.Width, 150), 200)
            m_dropDown.Show(Me, 0, Me.Height)
            Me.BeginInvoke(New MethodInvoker(Sub() Me.DroppedDown = False))
        End Sub

        Private Sub TreeNodeClicked(sender As Object, e As TreeNodeMouseClickEventArgs)
            ChooseNode(e.Node)
        End Sub

        ''' <summary>Selects the node, puts its text in the box and closes the drop-down.</summary>
        Public Sub ChooseNode(node As TreeNode)
            m_tree.SelectedNode = node
            Me.Text = node.Text
            m_dropDown.Close()
        End Sub
    End Class
End Namespace
