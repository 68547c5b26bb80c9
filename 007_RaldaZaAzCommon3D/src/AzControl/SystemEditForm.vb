' Shows an editable copy of a system in a property grid, so the original is changed only when the
' user confirms. The constructor rejects Nothing, keeps the given system and hands the object
' returned by its Clone to the grid. OK copies the edited object back into the kept system with
' CopyFrom. Cancel leaves the kept system untouched.
Imports System.Windows.Forms
Imports RaldaZa.AzBase3D.BaseData

Namespace AzControl
''' <summary>用于编辑系统的窗体。</summary>
Public Class SystemEditForm
    ''' <summary>获取源系统。</summary>
    Private ReadOnly souceSystem As AzSystemBase

    ''' <summary>初始化编辑窗体。</summary>
    ''' <param name="editSystem">被编辑的系统。</param>
    ''' <exception cref="Exception">参数editSystem为Nothing(C#为null)。</exception>
    Public Sub New(ByVal editSystem As AzSystemBase)
        '如果系统为空，则发生异常
        If editSystem Is Nothing Then
            Throw New Exception("构造函数参数""editSystem""不能为Nohting(C#为null)！")
        Else
            '此调用是设计器所必需的。
            Me.InitializeComponent()
            ' Kept so the OK handler can write the edits back into this same instance, not into
            ' the clone.
            Me.souceSystem = editSystem
            '创建一个继承实体系统的代理系统，并对其编辑。
            Me.prgSystem.SelectedObject = editSystem.Clone
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        '单击"取消"按钮，选择不保存当前的更改
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' The grid still holds the clone set in the constructor, so the cast succeeds. CopyFrom
        ' pushes its edited values into the source before the dialog closes with OK.
        Me.souceSystem.CopyFrom(CType(Me.prgSystem.SelectedObject, AzSystemBase))
        '单击"确定"按钮，选择保存当前的更改
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
End Namespace
