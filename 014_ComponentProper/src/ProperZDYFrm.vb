Imports Autodesk.Revit.DB

''' <summary>
''' 自定义属性: the project's own set of properties (DataSaveInDataStorage) of the document the commands have set
''' (PubModule.doc). The grid lists them with their values; 确定 writes the values typed there, in one transaction;
''' 取消 writes none.
''' </summary>
Public Class ProperZDYFrm
    ''' <summary>Set by the 家装 command (JzPropertyClass); nothing in the tree tells what that variant shows otherwise.</summary>
    Public IsJz As Boolean = False
    ''' <summary>The values typed, by property name.</summary>
    Private ReadOnly m_Changed As New Dictionary(Of String, String)

    Private Sub ProperZDYFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        grdProperty.Rows.Clear()
        ' The data set is made the first time it is asked for: only reading it here, that is undone.
        Using t As New Transaction(PubModule.doc, "自定义属性")
            t.Start()
            For Each p As PropertyData In New DataSaveInDataStorage(PubModule.doc).GetProperties()
                grdProperty.Rows.Add(p.propertyName, p.propertyValue)
            Next
            t.RollBack()
        End Using
    End Sub

    Private Sub grdProperty_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles grdProperty.CellValueChanged
        If e.RowIndex < 0 OrElse e.ColumnIndex <> colValue.Index Then Return
        Dim row As DataGridViewRow = grdProperty.Rows(e.RowIndex)
        m_Changed(CStr(row.Cells(colName.Index).Value)) = If(row.Cells(colValue.Index).Value, "").ToString()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        grdProperty.EndEdit()
        Using t As New Transaction(PubModule.doc, "自定义属性")
            t.Start()
            Dim store As New DataSaveInDataStorage(PubModule.doc)
            For Each p In m_Changed
                store.SetPropertyValue(p.Key, p.Value)
            Next
            t.Commit()
        End Using
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
