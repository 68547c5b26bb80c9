Imports Autodesk.Revit.DB

''' <summary>
''' 工程设置 (NewFormProj, NewFormProj2, NewGDFormProj) on the document the command has set (PubModule.doc): the page of
''' calculation settings (CalcSetUserCtrl) shows the properties the project keeps in its data set
''' (DataSaveInDataStorage); 确定 writes the page's values back in one transaction, 取消 leaves the data set as it was.
''' </summary>
Public Module ProjectSettingModule
    Public Sub ProjectSetting()
        Using t As New Transaction(PubModule.doc, "工程设置")
            t.Start()
            ' The data set is made the first time it is asked for, so it needs the transaction as well.
            Dim store As New DataSaveInDataStorage(PubModule.doc)
            Dim values As New List(Of PropertyData)
            Using frm As New ProjectSettingFrm
                frm.CalcSetUserCtrl1.doc = PubModule.doc
                frm.CalcSetUserCtrl1.Init(store.GetProperties())
                If frm.ShowDialog() <> DialogResult.OK Then
                    t.RollBack()
                    Return
                End If
                frm.CalcSetUserCtrl1.SavePrj_Property(values)
            End Using
            For Each p As PropertyData In values
                store.SetPropertyValue(p.propertyName, p.propertyValue)
            Next
            t.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' 工程设置 of the GD product: nothing in the tree sets its settings apart, so it shows the same page.
    ''' </summary>
    Public Sub ProjectGdSetting()
        ProjectSetting()
    End Sub
End Module
