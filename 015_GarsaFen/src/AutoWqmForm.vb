' Lets the user choose which levels and which exterior wall face types to place, and passes the
' choice back to the caller through public lists. The caller calls Init before showing the dialog.
' Init fills a level tree and a type grid, and Button1 copies the checked levels into
' m_selectLevels and the checked types into m_types, then closes with DialogResult.OK. Two flags
' make the event handlers skip checkbox changes made by the code itself: m_check for the tree and
' m_bCellValueChangedMsg for the grid. The grid keeps at most one checked type per material value,
' and m_checkNames records those materials.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Public Class AutoWqmForm
    Public doc As Document = Nothing
    Public m_app As Application = Nothing
    Public m_levels As New List(Of Level)

    ''' <summary>
    ''' Filled by Button1 with the levels checked in the tree, for the caller to read after
    ''' DialogResult.OK.
    ''' </summary>
    Public m_selectLevels As New List(Of Level)
    
    Public m_wqms As New List(Of Element)
    ''' <summary>
    ''' Material values (grid column 3) that currently have a checked row; used to keep one checked
    ''' row per material.
    ''' </summary>
    Public m_checkNames As New List(Of String)

    ''' <summary>
    ''' While False, TypeGrid_CellValueChanged returns at once, so code that sets checkbox cells
    ''' does not set off the handler's own unchecking logic.
    ''' </summary>
    Public m_bCellValueChangedMsg As Boolean = False
    ''' <summary>
    ''' Filled by Button1 with the type elements of the checked grid rows.
    ''' </summary>
    Public m_types As New List(Of Element)

    ''' <summary>
    ''' Starts True, so the AfterCheck events raised while LoadLevel checks nodes are ignored.
    ''' TreeView1_AfterCheck also sets it during its own cascades so that they do not recurse.
    ''' </summary>
    Public m_check As Boolean = True

    Public Sub Init(ByVal doc As Document, ByVal app As Application, ByVal levels As List(Of Level))
        Me.doc = doc
        Me.m_app = app
        Me.m_levels = levels

        ' Must run before m_check is cleared, so that loading the levels does not start the tree
        ' cascade logic.
        LoadLevel()
        m_check = False

        '读取本楼外墙面族
        m_wqms = Decorate.GetZsType(doc, Decorate.wqmClassid)

        m_bCellValueChangedMsg = False
        ' Grid columns are 0 checkbox, 1 element id as text, 2 name and 3 material value. The
        ' first type seen for each material is checked and later ones are unchecked. For example,
        ' materials A, B, A give True, True, False and m_checkNames = {A, B}.
        For i As Integer = 0 To m_wqms.Count - 1
            TypeGrid.Rows.Insert(i)
            Dim ele As Element = m_wqms.Item(i)
            TypeGrid.Rows(i).Cells(1).Value = ele.Id.IntegerValue.ToString()
            TypeGrid.Rows(i).Cells(2).Value = ele.Name

            Dim curName As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(ele, "依附墙体材质", doc)
            TypeGrid.Rows(i).Cells(3).Value = curName

            If Not m_checkNames.Contains(curName) Then
                TypeGrid.Rows(i).Cells(0).Value = True
                m_checkNames.Add(curName)
            Else
                TypeGrid.Rows(i).Cells(0).Value = False
            End If
        Next
        m_bCellValueChangedMsg = True
    End Sub

    Private Sub LoadLevel()
        ' The root node stands for all levels. Each child's Name holds the level's ElementId text
        ' so that Button1 can parse it back.
        TreeView1.Nodes(0).Checked = True
        For Each curLevel As Level In Me.m_levels
            Dim curNode As System.Windows.Forms.TreeNode = TreeView1.Nodes(0).Nodes.Add(curLevel.Name)
            curNode.Checked = True
            curNode.Name = curLevel.Id.ToString
        Next

        TreeView1.Nodes(0).Expand()
    End Sub

    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck
        If m_check Then Exit Sub

        m_check = True
        ' Checking the root checks or unchecks every child. Changing a child checks the root only
        ' when all children are checked, so 3 of 4 checked leaves the root unchecked.
        If e.Node.Level = 0 Then '父节点
            If e.Node.Checked Then
                For Each cur As System.Windows.Forms.TreeNode In e.Node.Nodes
                    cur.Checked = True
                Next
            Else
                For Each cur As System.Windows.Forms.TreeNode In e.Node.Nodes
                    cur.Checked = False
                Next
            End If

        Else '子节点
            Dim sum As Integer = 0
            For Each cur As System.Windows.Forms.TreeNode In e.Node.Parent.Nodes
                If cur.Checked Then
                    sum += 1
                End If
            Next

            If sum = e.Node.Parent.Nodes.Count Then
                e.Node.Parent.Checked = True
            Else
                e.Node.Parent.Checked = False
            End If
        End If
        m_check = False
    End Sub

    ''' <summary>
    ''' Only column 0 is handled. Checking a row adds its material and unchecks every other row with
    ''' the same material. Unchecking a row removes its material from m_checkNames.
    ''' </summary>
    Private Sub TypeGrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TypeGrid.CellValueChanged
        If Not m_bCellValueChangedMsg Then Exit Sub

        m_bCellValueChangedMsg = False
        '布置列发生变化
        If e.ColumnIndex = 0 Then
            Dim curChk As String = TypeGrid.Rows(e.RowIndex).Cells(0).Value.ToString()
            Dim curMat As String = TypeGrid.Rows(e.RowIndex).Cells(3).Value.ToString()
            If curChk = "True" Then
                If Not m_checkNames.Contains(curMat) Then
                    m_checkNames.Add(curMat)
                End If

                '其余类型需要取消选择
                For i As Integer = 0 To TypeGrid.Rows.Count - 1
                    If i = e.RowIndex Then Continue For
                    Dim otherMat As String = TypeGrid.Rows(i).Cells(3).Value.ToString()
                    If otherMat = curMat Then
                        TypeGrid.Rows(i).Cells(0).Value = False
                    End If
                Next
            Else
                If m_checkNames.Contains(curMat) Then
                    m_checkNames.Remove(curMat)
                End If
            End If
        End If

        m_bCellValueChangedMsg = True
    End Sub

    ''' <summary>
    ''' Restores the selection made by Init. After m_checkNames is cleared, the first row of each
    ''' material is checked and the rest are unchecked.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        m_bCellValueChangedMsg = False
        m_checkNames.Clear()

        For i As Integer = 0 To TypeGrid.Rows.Count - 1
            Dim curMat As String = TypeGrid.Rows(i).Cells(3).Value.ToString()
            If m_checkNames.Contains(curMat) Then
                TypeGrid.Rows(i).Cells(0).Value = False
            Else
                TypeGrid.Rows(i).Cells(0).Value = True
                m_checkNames.Add(curMat)
            End If
        Next

        m_bCellValueChangedMsg = True
    End Sub

    ''' <summary>
    ''' Unchecks every row and empties m_checkNames.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        m_bCellValueChangedMsg = False
        m_checkNames.Clear()

        For i As Integer = 0 To TypeGrid.Rows.Count - 1
            TypeGrid.Rows(i).Cells(0).Value = False
        Next

        m_bCellValueChangedMsg = True
    End Sub

    ''' <summary>
    ''' Rebuilds both output lists from scratch. If no level or no type is checked, it shows a
    ''' prompt and returns, so the dialog stays open and DialogResult is not set.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        m_selectLevels.Clear()
        m_types.Clear()

        Dim curNode As System.Windows.Forms.TreeNode = Nothing
        For Each curNode In TreeView1.Nodes(0).Nodes
            If curNode.Checked Then
                ' Parses the node Name set in LoadLevel back into an ElementId.
                Dim curLevel As Level = doc.GetElement(New ElementId(CInt(curNode.Name)))
                m_selectLevels.Add(curLevel)
            End If
        Next

        If m_selectLevels.Count = 0 Then
            MsgBox("请先选择楼层！", , "提示")
            Exit Sub
        End If

        For i As Integer = 0 To TypeGrid.Rows.Count - 1
            ' A Boolean cell value turns into "True" through ToString, so this test matches the
            ' checked rows.
            Dim act As String = TypeGrid.Rows(i).Cells(0).Value.ToString()
            If act = "True" Then
                Dim eleId As New ElementId(CInt(TypeGrid.Rows(i).Cells(1).Value.ToString()))
                m_types.Add(doc.GetElement(eleId))
            End If
        Next

        If m_types.Count = 0 Then
            MsgBox("请先选择布置类型！", , "提示")
            Exit Sub
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes with DialogResult.Cancel. The output lists keep whatever an earlier Button1 click
    ''' left in them.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Commits a checkbox edit at once, so CellValueChanged fires on the click rather than when the
    ''' cell loses focus.
    ''' </summary>
    Private Sub TypeGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeGrid.CurrentCellDirtyStateChanged
        If TypeGrid.IsCurrentCellDirty Then
            TypeGrid.CommitEdit(System.Windows.Forms.DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub TypeGrid_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TypeGrid.CellContentClick

    End Sub
End Class
