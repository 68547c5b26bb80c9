' Builds an editable grid of keyword rules, one row for each classification item under each
' specialty in the 3D configuration, and writes the rows that have a keyword back to that
' configuration on OK. Load reuses a copy of an existing rule where specialty, group and name all
' match, and otherwise adds a blank rule. The specialty order found at load time drives the grid's
' custom sort. Export and import move the whole row list through JSON and PeltaTia.DEncrypt to a
' text file, and import replaces the grid's rows.
Imports System.IO
Imports AZCommInit
Imports RaldaZa.Az3D.Base
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports Newtonsoft.Json
Public Class ClassificationRulesFrm
    ''' <summary>
    ''' Maps specialty name to its OrderId, and is filled once at load. If a name repeats, the first
    ''' entry, which has the lowest OrderId, is kept.
    ''' </summary>
    Private mDicSortCptGroup As New Dictionary(Of String, Integer)
    Private Sub ClassificationRulesFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim lstOld = AZCommInit.CommInit.AzXmlConfig3D.CptTypeMatchKeyList
        Dim lstNew = New List(Of ClassificationKey)

        For Each item In AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList.OrderBy(Function(x) x.OrderId)
            If Not mDicSortCptGroup.ContainsKey(item.Name) Then
                mDicSortCptGroup.Add(item.Name, item.OrderId)
            End If

            For Each cpt In item.ClassificationItemList
                ' A rule is reused only when speciality, name and group name all match. A rule
                ' whose item no longer exists in the specialty list gets no row and is lost on OK.
                Dim findOne = lstOld.FirstOrDefault(Function(x) x.Speciality = item.Name AndAlso x.Name = cpt.Name AndAlso x.GroupName = cpt.GroupName)
                If findOne Is Nothing Then
                    ' A blank rule has an empty keyword, so OK drops it unless the user enters a
                    ' keyword.
                    findOne = New ClassificationKey With {.Speciality = item.Name, .GroupName = cpt.GroupName, .Name = cpt.Name, .OrderId = 0, .KeyWord = String.Empty}
                Else
                    ' A copy, so the grid's edits reach the configuration only through OK.
                    findOne = PeltaTia.CommonClass.DeepCopy(findOne)
                End If
                lstNew.Add(findOne)
            Next
        Next

        gcCpt.DataSource = lstNew
        GridView1.ExpandAllGroups()
    End Sub

    Private Sub GridView1_CustomColumnSort(sender As Object, e As CustomColumnSortEventArgs) Handles GridView1.CustomColumnSort
        ' When either value is Nothing or is not a known specialty, Handled stays False and the
        ' grid uses its default comparison. For example, OrderIds 3 and 1 give Result 1, so the
        ' first value sorts after the second.
        If e.Value1 IsNot Nothing AndAlso e.Value2 IsNot Nothing Then
            If mDicSortCptGroup.ContainsKey(e.Value1.ToString) AndAlso mDicSortCptGroup.ContainsKey(e.Value2.ToString) Then
                e.Result = mDicSortCptGroup(e.Value1.ToString).CompareTo(mDicSortCptGroup(e.Value2.ToString))
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub btnUnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnOK.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim m_Data As List(Of ClassificationKey) = GridView1.DataSource
        ' Rows whose keyword is empty or only whitespace are left out, so saving keeps only rules
        ' that carry a keyword.
        Dim m_dataSelect As List(Of ClassificationKey) = m_Data.Where(Function(m) Not String.IsNullOrWhiteSpace(m.KeyWord)).ToList()

        If MessageBox.Show("是否应用当前设置?", "提示", MessageBoxButtons.OKCancel) = DialogResult.OK Then
            ' The configuration is replaced and saved only after the user confirms. Cancel keeps
            ' the form open and the configuration unchanged.
            AZCommInit.CommInit.AzXmlConfig3D.CptTypeMatchKeyList = m_dataSelect
            AZCommInit.CommInit.SaveXmlClassificationKeyConvert()
            Me.Close()
        End If
    End Sub

    Private Sub btnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        GridView1.ExpandAllGroups()
    End Sub

    Private Sub btnUnExpand_Click(sender As Object, e As EventArgs) Handles btnUnExpand.Click
        GridView1.CollapseAllGroups()
    End Sub

    Private Sub GridView1_DoubleClick(sender As Object, e As EventArgs) Handles GridView1.DoubleClick
        Dim m_Speciality = String.Empty
    End Sub

    Private Sub gcCpt_DoubleClick(sender As Object, e As EventArgs) Handles gcCpt.DoubleClick
        ' GetFocusedRow returns Nothing when no data row is focused, and then nothing happens.
        Dim m_RowCell = CType(GridView1.GetFocusedRow(), ClassificationKey)

        If Not m_RowCell Is Nothing Then
            Dim m_MsgForm As New KeyWordFrm
            m_MsgForm.rtxtKeyWord.Text = m_RowCell.KeyWord
            If m_MsgForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The row object is changed in place, so the edit lives in the grid's list and
                ' reaches the configuration only through OK.
                m_RowCell.KeyWord = m_MsgForm.rtxtKeyWord.Text
            End If
        End If
    End Sub

    Private Sub tsBtnExport_Click(sender As Object, e As EventArgs) Handles tsBtnExport.Click
        Dim m_savaFileDialog As New SaveFileDialog
        m_savaFileDialog.Filter = "文本文档|*.txt"
        m_savaFileDialog.FileName = "构件分类规则"
        m_savaFileDialog.RestoreDirectory = True
        m_savaFileDialog.FilterIndex = 1

        If m_savaFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim m_FileName As String = m_savaFileDialog.FileName.ToString
            ' Export writes every current row, including rows without a keyword, unlike OK, which
            ' filters them.
            Dim m_CptMatchList As List(Of ClassificationKey) = gcCpt.DataSource
            Dim m_SerializeData As String = JsonConvert.SerializeObject(m_CptMatchList)
            Dim m_TMP As String = PeltaTia.DEncrypt.Encrypt(m_SerializeData)
            Dim m_EncryptData As String = m_TMP
            File.WriteAllText(m_FileName, m_EncryptData)
        End If
    End Sub

    Private Sub tsBtnImport_Click(sender As Object, e As EventArgs) Handles tsBtnImport.Click
        Dim m_openFileDialog As New OpenFileDialog
        m_openFileDialog.Filter = "文本文档|*.txt"
        m_openFileDialog.FileName = "构件分类规则"
        m_openFileDialog.RestoreDirectory = True
        m_openFileDialog.FilterIndex = 1

        If m_openFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim m_FileName As String = m_openFileDialog.FileName.ToString
            Dim m_TMP As String = File.ReadAllText(m_FileName)
            Dim m_EncryptData As String = m_TMP
            Dim m_CptMatchList As List(Of ClassificationKey) = Nothing
            ' Any exception from decryption or deserialization leaves the list as Nothing, which
            ' the check below reports to the user.
            Try
                Dim m_DeSerializeData As String = PeltaTia.DEncrypt.Decrypt(m_EncryptData)
                m_CptMatchList = JsonConvert.DeserializeObject(Of List(Of ClassificationKey))(m_DeSerializeData)
            Catch ex As Exception
            End Try
            If m_CptMatchList Is Nothing Then
                MessageBox.Show("导入的文件不是有效的规则文件。", "提示")
                Return
            End If

            ' The imported list replaces the grid's rows as they are, without matching them
            ' against the current specialties, and the configuration changes only if OK follows.
            gcCpt.DataSource = m_CptMatchList
            GridView1.ExpandAllGroups()
        End If
    End Sub
End Class
