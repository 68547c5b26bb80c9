Imports Autodesk.Revit.DB

''' <summary>
''' 构件构造属性: the properties the program keeps on the model's components (RevitDBOClass, in extensible storage).
''' The list holds every element of a category that carries them (not the project's data set), by its 构件类型; the
''' grid shows the chosen one's properties. The values typed there are written to their components on 确定, in one
''' transaction; 取消 writes none.
''' </summary>
Public Class properForm1
    Public doc As Document
    ''' <summary>Set by the 家装 command (JzNewProperty); nothing in the tree tells what that variant shows otherwise.</summary>
    Public IsJz As Boolean = False
    Private m_Components As New List(Of Element)
    ''' <summary>The values typed, by component and property name.</summary>
    Private ReadOnly m_Changed As New Dictionary(Of ElementId, Dictionary(Of String, String))

    Private Sub properForm1_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim all As New List(Of Element)(New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements())
        all.AddRange(New FilteredElementCollector(doc).WhereElementIsElementType().ToElements())
        m_Components = (From ele In all Where ele.Category IsNot Nothing AndAlso RevitDBOClass.GetProperties(ele).Count > 0
                        Order By RevitDBOClass.GetPropertyValue(ele, "构件类型", doc), ele.Name, ele.Id.IntegerValue).ToList()
        lstComponent.Items.Clear()
        For Each ele As Element In m_Components
            lstComponent.Items.Add((RevitDBOClass.GetPropertyValue(ele, "构件类型", doc) & " " & ele.Name).Trim() & " [" & ele.Id.IntegerValue & "]")
        Next
        If lstComponent.Items.Count > 0 Then lstComponent.SelectedIndex = 0
    End Sub

    Private Sub lstComponent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstComponent.SelectedIndexChanged
        grdProperty.Rows.Clear()
        If lstComponent.SelectedIndex < 0 Then Return
        Dim ele As Element = m_Components(lstComponent.SelectedIndex)
        Dim changed As Dictionary(Of String, String) = Nothing
        m_Changed.TryGetValue(ele.Id, changed)
        For Each p As PropertyData In RevitDBOClass.GetProperties(ele)
            Dim value As String = p.propertyValue
            If changed IsNot Nothing AndAlso changed.ContainsKey(p.propertyName) Then value = changed(p.propertyName)
            grdProperty.Rows.Add(p.propertyName, value)
        Next
    End Sub

    Private Sub grdProperty_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles grdProperty.CellValueChanged
        If e.RowIndex < 0 OrElse e.ColumnIndex <> colValue.Index OrElse lstComponent.SelectedIndex < 0 Then Return
        Dim id As ElementId = m_Components(lstComponent.SelectedIndex).Id
        If Not m_Changed.ContainsKey(id) Then m_Changed.Add(id, New Dictionary(Of String, String))
        Dim row As DataGridViewRow = grdProperty.Rows(e.RowIndex)
        m_Changed(id)(CStr(row.Cells(colName.Index).Value)) = If(row.Cells(colValue.Index).Value, "").ToString()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        grdProperty.EndEdit()
        Using t As New Transaction(doc, "构件构造属性")
            t.Start()
            For Each kv In m_Changed
                For Each p In kv.Value
                    RevitDBOClass.SetPropertyValue(doc.GetElement(kv.Key), p.Key, p.Value, doc)
                Next
            Next
            t.Commit()
        End Using
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
