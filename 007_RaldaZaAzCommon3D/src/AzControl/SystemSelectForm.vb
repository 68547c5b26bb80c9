' A dialog that takes a system manager, lets the user pick nodes in a selection control and
' exposes the picked systems after OK. The OK handler drops every node whose IsBaseType is True.
' It closes with OK only when at least one node remains. Otherwise it shows a message and the
' dialog stays open. SelectedSystems starts as an empty collection and is replaced only on a
' successful OK, so it never returns Nothing after construction.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports RaldaZa.AzBase3D.BaseData

Namespace AzControl
''' <summary>用于选择系统的对话框。</summary>
Friend Partial Class SystemSelectForm
    ''' <summary>获取选中的系统列表。</summary>
    ''' <returns>返回所选择系统的只读集合。</returns>
    Public ReadOnly Property SelectedSystems() As ReadOnlyCollection(Of AzSystemBase)
        Get
            Return _selectedSystems
        End Get
    End Property
    ''' <summary>
    ''' Backing field for SelectedSystems, assigned only in the constructor and in the OK handler.
    ''' </summary>
    Private _selectedSystems As ReadOnlyCollection(Of AzSystemBase)

    ''' <summary>初始化对话框。</summary>
    ''' <param name="systemManager">系统管理器。</param>
    ''' <exception cref="Exception">参数systemManager为Nohting(C#为null)。</exception>
    Public Sub New(ByVal systemManager As AzSystemManager)
        If systemManager Is Nothing Then
            Throw New Exception("构造函数参数""systemManager""不能为Nothing(C#为null)！")
        Else
            '此调用是设计器所必需的。
            Me.InitializeComponent()
            '添加任何初始化代码。
            Me.slcSystemSelect.SystemManager = systemManager
            ' Callers that read SelectedSystems after Cancel get zero items instead of Nothing.
            Me._selectedSystems = New ReadOnlyCollection(Of AzSystemBase)(New AzSystemBase() {})
        End If
    End Sub

    ''' <summary>单击"确定"按钮，选择所选择的系统。</summary>
    ''' <param name="sender">事件触发者。</param>
    ''' <param name="e">系统事件数据。</param>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        '获取所选择的系统列表
        Dim systems As AzSystemBase() = Me.slcSystemSelect.GetSelectedSystems
        '如果返回的系统列表为空，则指示用户
        If systems.Length = 0 Then
            ' No DialogResult is set on this path, so the dialog stays open for another try.
            MessageBox.Show(Me, "请在上面的系统列表中至少选择一个系统节点！", "提示",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            '获取所选择的非系统节点的列表
            Dim selected As New List(Of AzSystemBase)()
            ' For example, if three nodes come back and two have IsBaseType True, only the
            ' remaining node is kept.
            For Each sys As AzSystemBase In systems
                '如果选择的列表中包含任意一个非系统节点，则将它添加到所选集合中
                If Not sys.IsBaseType Then
                    selected.Add(sys)
                End If
            Next sys
            '如果所选择的集合里面一个系统都没有，则指示用户重新选择
            If selected.Count = 0 Then
                ' Reached when every returned node has IsBaseType True. The dialog stays open and
                ' SelectedSystems keeps its earlier value.
                MessageBox.Show(Me, "所选择的节点都为非系统节点，请重新选择！", "提示",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                '确定了所选择的系统列表
                Me._selectedSystems = New ReadOnlyCollection(Of AzSystemBase)(selected.ToArray())
                '否则返回OK
                Me.DialogResult = DialogResult.OK
            End If
        End If
    End Sub

    ''' <summary>单击"取消"按钮，选择不保存当前的更改。</summary>
    ''' <param name="sender">事件触发者。</param>
    ''' <param name="e">系统事件数据。</param>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        '单击"取消"按钮，选择不保存当前的更改
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
End Namespace
