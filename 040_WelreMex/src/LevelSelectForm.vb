' Lets the user pick Revit levels from a checkable tree and hands the picks back to the caller. On
' load, the tree is filled with an "all" root node and one child per level in the active document.
' On OK, each checked node is mapped back to its element by ID and appended to the list the caller
' passed in, so the caller reads the result from its own list after the form closes.
Imports Autodesk.Revit.DB
Imports RevitDevHelper.App
Imports SysCommon.Error
Imports DevExpress.XtraTreeList
Imports ComponentFunctionLib
Imports DevExpress.XtraTreeList.Nodes

Public Class LevelSelectForm
    ''' <summary>
    ''' The document is read from RvtData.Doc when the form is constructed, so it must be set before
    ''' the form is created.
    ''' </summary>
    Private doc As Document = RvtData.Doc

    Private _listLevelItems As New List(Of TreeNodeItem)
    ''' <summary>
    ''' This is the caller's own list, filled in place and never replaced, so anything already in it
    ''' stays.
    ''' </summary>
    Private _listLevels As List(Of Element)
    Public Sub New(listLevels As List(Of Element))
        InitializeComponent()
        _listLevels = listLevels
    End Sub

    Private Sub LevelSelectForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '加载标高列表
        _listLevelItems.Add(New TreeNodeItem(-1, -10, "全部", WarningType.无))
        Dim lstLevels = PublicBLL.GetLevelList(doc)
        If lstLevels IsNot Nothing Then
            For Each level In lstLevels
                _listLevelItems.Add(New TreeNodeItem(level.Id.IntegerValue, -1, level.Name, WarningType.无))
            Next
        End If
        treeLevels.DataSource = _listLevelItems
        treeLevels.ExpandAll()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If treeLevels.GetAllCheckedNodes.Count = 0 Then
            MessageBox.Show("请先勾选标高！", "提示")
            Return
        End If
        For Each node As TreeListNode In treeLevels.GetAllCheckedNodes()
            Dim item As TreeNodeItem = treeLevels.GetDataRecordByNode(node)
            ' The root's ID of -1 resolves to no element, so the check below skips it, as it does
            ' any deleted element.
            Dim level = doc.GetElement(New ElementId(item.ID))
            If level IsNot Nothing AndAlso level.IsValidObject Then
                _listLevels.Add(level)
            End If
        Next
        Close()
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
