' Shows up to five filter slots, each a character, a comparison and a value, for the current type
' and spec, filled from the settings already saved, and writes the user's choices back when OK is
' pressed. On load, BindFilterData fills the character lists, builds the intermediate table
' m_dtSource through ZdyhzView and restores the saved filters into free slots. Picking a character
' rebinds that slot's value list from m_dtSource, and opening a character list drops names already
' used in the other slots. OK runs ModifyFilterValue, which pushes every character's filter state
' through UserDefineReportSettingFrm. The public fields must be set before the form is shown,
' because Load reads them.
Imports ReportCommonLib
Imports ReportCommonLib.CustomReportShare
Public Class FilterFrm
    Public m_specName As String                     '规格
    Public m_curTypename As String                  '类型
    Public m_dicCharacter As Dictionary(Of String, ArrayList) '特征字典
    Public m_dicCountItem As Dictionary(Of String, ArrayList) '计列项目字典
    ''' <summary>
    ''' Assigned only in BindFilterData; while it is Nothing, BindFilterValue leaves the value lists
    ''' unbound.
    ''' </summary>
    Private m_dtSource As DataTable                   '中间表
    ''' <summary>
    ''' Passed unchanged to GetZdyhzDatatable when the intermediate table is built.
    ''' </summary>
    Public m_isQDRule As Boolean
    Public m_zdyData As DataTable
    Private m_dicSelectedCharacter As New Dictionary(Of String, String) '之前已选的特征
    ''' <summary>
    ''' Full list of character names with "无" first; SetCharacterList filters this copy each time a
    ''' slot's list opens.
    ''' </summary>
    Private m_listCharacter As List(Of String)
    Private Sub FilterFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BindFilterData()
    End Sub
    ''' <summary>
    ''' 绑定过滤数据
    ''' </summary>
    Private Sub BindFilterData()
        ' If the type name is blank or has no entry in the dictionary, every combo stays empty and
        ' m_dtSource stays Nothing, so no value list can ever bind.
        If Not String.IsNullOrWhiteSpace(m_curTypename) AndAlso m_dicCharacter IsNot Nothing AndAlso m_dicCharacter.Count <> 0 Then
            If Not m_dicCharacter.ContainsKey(m_curTypename) Then Return
            '显示特征数据
            Dim arraylistCharacter = CustomReportShare.GetDicCharacterAndCountItemByList(m_dicCharacter, m_curTypename, CalculationMode.kd, True, m_specName)
            ' Sorting with CharacterOrder fixes both the list order and the order in which saved
            ' filters claim slots below.
            arraylistCharacter.Sort(New CharacterOrder)
            Dim listCharacter = New List(Of String)
            ' "无" is the empty-slot marker: the restore loop, the clear button and
            ' SetCharacterList all compare against this exact text.
            listCharacter.Add("无")
            Dim xuhao As Integer = 1
            For Each characterClass As ReportCharacter In arraylistCharacter
                ' Keeps characters of the current spec, or any character whose state is nonzero.
                If characterClass.specName = m_specName OrElse characterClass.state <> 0 Then
                    listCharacter.Add(characterClass.characterName)
                Else
                    Continue For
                End If
            Next

            ' Each combo gets its own copy because combos bound to one list instance in the same
            ' binding context share a position, so picking in one slot would move all five.
            cbFilterCharacter1.DataSource = ToList(listCharacter)
            cbFilterCharacter2.DataSource = ToList(listCharacter)
            cbFilterCharacter3.DataSource = ToList(listCharacter)
            cbFilterCharacter4.DataSource = ToList(listCharacter)
            cbFilterCharacter5.DataSource = ToList(listCharacter)
            m_listCharacter = listCharacter
            Dim arraylistCountItem = CustomReportShare.GetDicCharacterAndCountItemByList(m_dicCountItem, m_curTypename, CalculationMode.kd, False, m_specName)
            '获取中间表
            Dim trantool = New ZdyhzView
            ' Count items are merged into the character collection by name, skipping names already
            ' present, so the table gets one column per distinct name; if the character collection
            ' is Nothing, no merge is done.
            Dim characterCollection = trantool.TransformCharacterArraylistToCollection(arraylistCharacter)
            Dim countItemCollection = trantool.TransformCountItemArraylistToCollection(arraylistCountItem)
            If Not characterCollection Is Nothing Then
                For Each countItem As String In countItemCollection
                    If Not characterCollection.Contains(countItem) Then
                        characterCollection.Add(countItem, countItem)
                    End If
                Next
            End If

            Dim dtSource = trantool.GetZdyhzDatatable(m_dicCharacter, characterCollection, countItemCollection,
                                                      m_curTypename, m_isQDRule, CalculationMode.kd,
                                                      m_zdyData, m_specName, "")
            ' Stored before the restore loop, because setting SelectedItem below fires
            ' SelectedIndexChanged, which reads m_dtSource through BindFilterValue.
            m_dtSource = dtSource
            '根据过滤数据，初始化数据
            For Each characterClass As ReportCharacter In arraylistCharacter
                ' Characters of another spec are skipped only when their isFilter is 0.
                If characterClass.specName <> m_specName AndAlso characterClass.isFilter = 0 Then
                    Continue For
                End If
                If cbFilterCharacter1.SelectedItem = "无" AndAlso Not String.IsNullOrEmpty(characterClass.filterValue) Then
                    cbFilterCharacter1.SelectedItem = characterClass.characterName
                    cbFilterSymbol1.SelectedItem = TransformSymbolToDescribe(characterClass.filterSymbol)
                    cbFilterValue1.DataSource = GetCharacterValues(characterClass.characterName, dtSource)
                    ' Text is set after DataSource so the saved value shows even when it is not
                    ' among the bound items.
                    cbFilterValue1.Text = characterClass.filterValue
                ElseIf cbFilterCharacter2.SelectedItem = "无" AndAlso Not String.IsNullOrEmpty(characterClass.filterValue) Then
                    cbFilterCharacter2.SelectedItem = characterClass.characterName
                    cbFilterSymbol2.SelectedItem = TransformSymbolToDescribe(characterClass.filterSymbol)
                    cbFilterValue2.DataSource = GetCharacterValues(characterClass.characterName, dtSource)
                    cbFilterValue2.Text = characterClass.filterValue
                ElseIf cbFilterCharacter3.SelectedItem = "无" AndAlso Not String.IsNullOrEmpty(characterClass.filterValue) Then
                    cbFilterCharacter3.SelectedItem = characterClass.characterName
                    cbFilterSymbol3.SelectedItem = TransformSymbolToDescribe(characterClass.filterSymbol)
                    cbFilterValue3.DataSource = GetCharacterValues(characterClass.characterName, dtSource)
                    cbFilterValue3.Text = characterClass.filterValue
                ElseIf cbFilterCharacter4.SelectedItem = "无" AndAlso Not String.IsNullOrEmpty(characterClass.filterValue) Then
                    cbFilterCharacter4.SelectedItem = characterClass.characterName
                    cbFilterSymbol4.SelectedItem = TransformSymbolToDescribe(characterClass.filterSymbol)
                    cbFilterValue4.DataSource = GetCharacterValues(characterClass.characterName, dtSource)
                    cbFilterValue4.Text = characterClass.filterValue
                ElseIf cbFilterCharacter5.SelectedItem = "无" AndAlso Not String.IsNullOrEmpty(characterClass.filterValue) Then
                    cbFilterCharacter5.SelectedItem = characterClass.characterName
                    cbFilterSymbol5.SelectedItem = TransformSymbolToDescribe(characterClass.filterSymbol)
                    cbFilterValue5.DataSource = GetCharacterValues(characterClass.characterName, dtSource)
                    cbFilterValue5.Text = characterClass.filterValue
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' list转listStr
    ''' </summary>
    Private Function ToList(ByVal list As List(Of String)) As List(Of String)
        ' Shallow copy: a new list holding the same strings.
        Dim str As New List(Of String)
        For Each m As String In list
            str.Add(m)
        Next
        Return str
    End Function
    ''' <summary>
    ''' 将描述转换为符号
    ''' </summary>
    ''' <param name="filterSymbol">过滤的符号描述</param>
    Private Function TransformDescribeToSymbol(ByVal filterSymbol As String) As String
        ' Inverse of TransformSymbolToDescribe; the two tables must stay in step because restore
        ' turns symbols into descriptions and OK turns them back. Unknown or blank input gives "".
        If String.IsNullOrWhiteSpace(filterSymbol) Then Return ""
        Dim symbol As String = ""
        Select Case filterSymbol
            Case "小于"
                symbol = "<"
            Case "小于等于"
                symbol = "<="
            Case "等于"
                symbol = "="
            Case "不等于"
                symbol = "<>"
            Case "大于等于"
                symbol = ">="
            Case "大于"
                symbol = ">"
        End Select
        Return symbol
    End Function
    ''' <summary>
    ''' 将符号转换为描述
    ''' </summary>
    ''' <param name="filterDescribe">过滤符号</param>
    Private Function TransformSymbolToDescribe(ByVal filterDescribe As String) As String
        ' Blank or unrecognised symbols give "", which matches no item in the symbol combo.
        If String.IsNullOrWhiteSpace(filterDescribe) Then Return ""
        Dim namestr As String = ""
        Select Case filterDescribe
            Case "<"
                namestr = "小于"
            Case "<="
                namestr = "小于等于"
            Case "="
                namestr = "等于"
            Case "<>"
                namestr = "不等于"
            Case ">="
                namestr = "大于等于"
            Case ">"
                namestr = "大于"
        End Select
        Return namestr
    End Function
    ''' <summary>
    ''' 获取特征所有的值,并在配置中赋值的给值
    ''' </summary>
    Private Function GetCharacterValues(ByVal characterName As String, ByVal dtSource As DataTable) As ArrayList
        Dim retList As New ArrayList
        ' Returns an empty list when the name is blank, the dictionary or table is missing or
        ' empty, or the table has no column with that name.
        If String.IsNullOrWhiteSpace(characterName) OrElse m_dicCharacter Is Nothing Then Return retList
        If dtSource Is Nothing OrElse dtSource.Rows.Count = 0 Then Return retList
        If Not dtSource.Columns.Contains(characterName) Then Return retList
        '获取当前表中已配置的所有值
        For Each dtRow As DataRow In dtSource.Rows
            If Not IsDBNull(dtRow(characterName)) Then
                If Not retList.Contains(dtRow(characterName)) Then
                    retList.Add(dtRow(characterName))
                Else
                    Continue For
                End If
            Else
                Continue For
            End If
        Next
        '获取配置中手动在过滤里手动添加的(为了解决手动添加的过滤数据无法选择问题)
        If Not String.IsNullOrWhiteSpace(m_curTypename) AndAlso m_dicCharacter.ContainsKey(m_curTypename) Then
            Dim listcharacterClass As ArrayList = m_dicCharacter(m_curTypename)
            For Each reportcharacterclass As ReportCharacter In listcharacterClass
                If reportcharacterclass.specName = m_specName AndAlso
                   reportcharacterclass.characterName = characterName Then
                    If Not String.IsNullOrEmpty(reportcharacterclass.filterValue) AndAlso Not retList.Contains(reportcharacterclass.filterValue) Then
                        retList.Add(reportcharacterclass.filterValue)
                    Else
                        Continue For
                    End If
                Else
                    Continue For
                End If
            Next
        End If
        ' Sorted with FilterOrderCompare, so the list order does not follow the order of the table
        ' rows.
        retList.Sort(New FilterOrderCompare)
        Return retList
    End Function
    ''' <summary>
    ''' 取消
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Same guard as load; if it fails, the form stays open and DialogResult is not set.
        If Not String.IsNullOrWhiteSpace(m_curTypename) AndAlso m_dicCharacter IsNot Nothing AndAlso m_dicCharacter.Count <> 0 Then
            If Not m_dicCharacter.ContainsKey(m_curTypename) Then Return
            ModifyFilterValue()
            ' Yes tells the caller that the settings were written.
            Me.DialogResult = System.Windows.Forms.DialogResult.Yes
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' 修改选择变动的过滤值
    ''' </summary>
    Private Sub ModifyFilterValue()
        ' A fresh list is fetched rather than the one used at load, so every character of this
        ' type and spec is written back.
        Dim arraylistCharacter = CustomReportShare.GetDicCharacterAndCountItemByList(m_dicCharacter, m_curTypename, CalculationMode.kd, True, m_specName)
        ' The instance is used only to call its ModifyFilterValue for each character below.
        Dim userDefineReportSettingFrm = New UserDefineReportSettingFrm
        ' A character is compared with slots 1 to 5 in that order, and the first match wins.
        ' Example: slot 2 showing "X" with "大于" and value "10" sets X to isFilter 1, ">" and "10".
        ' A character found in no slot is cleared.
        For Each characterClass As ReportCharacter In arraylistCharacter
            If characterClass.characterName = cbFilterCharacter1.Text Then
                characterClass.isFilter = 1
                ' An empty SelectedItem reaches TransformDescribeToSymbol as Nothing and yields
                ' "".
                characterClass.filterSymbol = TransformDescribeToSymbol(cbFilterSymbol1.SelectedItem)
                If cbFilterValue1.Text IsNot Nothing Then
                    characterClass.filterValue = cbFilterValue1.Text
                Else
                    characterClass.filterValue = ""
                End If

            ElseIf characterClass.characterName = cbFilterCharacter2.Text Then
                characterClass.isFilter = 1
                characterClass.filterSymbol = TransformDescribeToSymbol(cbFilterSymbol2.SelectedItem)
                If cbFilterValue2.Text IsNot Nothing Then
                    characterClass.filterValue = cbFilterValue2.Text
                Else
                    characterClass.filterValue = ""
                End If
            ElseIf characterClass.characterName = cbFilterCharacter3.Text Then
                characterClass.isFilter = 1
                characterClass.filterSymbol = TransformDescribeToSymbol(cbFilterSymbol3.SelectedItem)
                If cbFilterValue3.Text IsNot Nothing Then
                    characterClass.filterValue = cbFilterValue3.Text
                Else
                    characterClass.filterValue = ""
                End If
            ElseIf characterClass.characterName = cbFilterCharacter4.Text Then
                characterClass.isFilter = 1
                characterClass.filterSymbol = TransformDescribeToSymbol(cbFilterSymbol4.SelectedItem)
                If cbFilterValue4.Text IsNot Nothing Then
                    characterClass.filterValue = cbFilterValue4.Text
                Else
                    characterClass.filterValue = ""
                End If
            ElseIf characterClass.characterName = cbFilterCharacter5.Text Then
                characterClass.isFilter = 1
                characterClass.filterSymbol = TransformDescribeToSymbol(cbFilterSymbol5.SelectedItem)
                If cbFilterValue5.Text IsNot Nothing Then
                    characterClass.filterValue = cbFilterValue5.Text
                Else
                    characterClass.filterValue = ""
                End If
            Else
                ' Clearing characters that are in no slot is what removes a filter the user set
                ' back to "无" or cleared.
                characterClass.isFilter = 0
                characterClass.filterSymbol = ""
                characterClass.filterValue = ""
            End If
        Next
        '修改数据
        For Each characterClass As ReportCharacter In arraylistCharacter
            ' Every character is written, cleared ones included, so stored filters match the five
            ' slots exactly.
            userDefineReportSettingFrm.ModifyFilterValue(m_specName, m_curTypename, characterClass.characterName,
                                                         characterClass.isFilter, characterClass.filterSymbol,
                                                         characterClass.filterValue)
        Next
    End Sub
    ''' <summary>
    ''' 第1个分组类型变动
    ''' </summary>
    Private Sub cbFilterCharacter1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbFilterCharacter1.SelectedIndexChanged
        ' Fires during load too, whenever DataSource or SelectedItem changes the selection; on
        ' first open m_dtSource is still Nothing at that point, so nothing is bound until the
        ' restore loop.
        BindFilterValue(cbFilterCharacter1.SelectedItem, cbFilterValue1)
    End Sub
    ''' <summary>
    ''' 第2个分组类型变动
    ''' </summary>
    Private Sub cbFilterCharacter2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbFilterCharacter2.SelectedIndexChanged
        BindFilterValue(cbFilterCharacter2.SelectedItem, cbFilterValue2)
    End Sub
    ''' <summary>
    ''' 第3个分组类型变动
    ''' </summary>
    Private Sub cbFilterCharacter3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbFilterCharacter3.SelectedIndexChanged
        BindFilterValue(cbFilterCharacter3.SelectedItem, cbFilterValue3)
    End Sub
    ''' <summary>
    ''' 第4个分组类型变动
    ''' </summary>
    Private Sub cbFilterCharacter4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbFilterCharacter4.SelectedIndexChanged
        BindFilterValue(cbFilterCharacter4.SelectedItem, cbFilterValue4)
    End Sub
    ''' <summary>
    ''' 第5个分组类型变动
    ''' </summary>
    Private Sub cbFilterCharacter5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbFilterCharacter5.SelectedIndexChanged
        BindFilterValue(cbFilterCharacter5.SelectedItem, cbFilterValue5)
    End Sub
    ''' <summary>
    ''' 绑定过滤值
    ''' </summary>
    ''' <param name="characterName">特征名</param>
    ''' <param name="cbBox">cbBox</param>
    Private Sub BindFilterValue(ByVal characterName As String, ByRef cbBox As ComboBox)
        ' ByRef is not needed to replace the DataSource; the ComboBox is changed through the
        ' reference either way.
        If m_dtSource IsNot Nothing Then
            cbBox.DataSource = GetCharacterValues(characterName, m_dtSource)
        End If
    End Sub
    ''' <summary>
    ''' 设置特征list
    ''' </summary>
    Private Sub SetCharacterList(ByRef cbFilterCharacter As ComboBox)
        ' Rebuilds one slot's list from m_listCharacter, keeping "无" and leaving out names shown
        ' in the other four slots, so one character cannot fill two slots.
        Dim listCharacter = New List(Of String)
        For Each characterName As String In m_listCharacter
            If characterName = "无" Then
                listCharacter.Add(characterName)
                Continue For
            End If
            ' The slot is found by comparing control Name, so the five combos must keep distinct
            ' names.
            If cbFilterCharacter.Name = cbFilterCharacter1.Name AndAlso
               (cbFilterCharacter2.Text = characterName OrElse
                cbFilterCharacter3.Text = characterName OrElse
                cbFilterCharacter4.Text = characterName OrElse
                cbFilterCharacter5.Text = characterName) Then
                Continue For
            ElseIf cbFilterCharacter.Name = cbFilterCharacter2.Name AndAlso
               (cbFilterCharacter1.Text = characterName OrElse
                cbFilterCharacter3.Text = characterName OrElse
                cbFilterCharacter4.Text = characterName OrElse
                cbFilterCharacter5.Text = characterName) Then
                Continue For
            ElseIf cbFilterCharacter.Name = cbFilterCharacter3.Name AndAlso
               (cbFilterCharacter1.Text = characterName OrElse
                cbFilterCharacter2.Text = characterName OrElse
                cbFilterCharacter4.Text = characterName OrElse
                cbFilterCharacter5.Text = characterName) Then
                Continue For
            ElseIf cbFilterCharacter.Name = cbFilterCharacter4.Name AndAlso
               (cbFilterCharacter1.Text = characterName OrElse
                cbFilterCharacter2.Text = characterName OrElse
                cbFilterCharacter3.Text = characterName OrElse
                cbFilterCharacter5.Text = characterName) Then
                Continue For
            ElseIf cbFilterCharacter.Name = cbFilterCharacter5.Name AndAlso
               (cbFilterCharacter1.Text = characterName OrElse
                cbFilterCharacter2.Text = characterName OrElse
                cbFilterCharacter3.Text = characterName OrElse
                cbFilterCharacter4.Text = characterName) Then
                Continue For
            End If
            listCharacter.Add(characterName)
        Next
        ' A new list is bound on every drop-down, so the choices reflect the other slots at the
        ' moment it opens.
        cbFilterCharacter.DataSource = listCharacter
    End Sub

    Private Sub cbFilterCharacter1_DropDown(sender As Object, e As EventArgs) Handles cbFilterCharacter1.DropDown
        ' Runs before the list opens, so it always excludes the characters currently in slots 2 to
        ' 5.
        SetCharacterList(cbFilterCharacter1)
    End Sub

    Private Sub cbFilterCharacter2_DropDown(sender As Object, e As EventArgs) Handles cbFilterCharacter2.DropDown
        SetCharacterList(cbFilterCharacter2)
    End Sub

    Private Sub cbFilterCharacter3_DropDown(sender As Object, e As EventArgs) Handles cbFilterCharacter3.DropDown
        SetCharacterList(cbFilterCharacter3)
    End Sub

    Private Sub cbFilterCharacter4_DropDown(sender As Object, e As EventArgs) Handles cbFilterCharacter4.DropDown
        SetCharacterList(cbFilterCharacter4)
    End Sub

    Private Sub cbFilterCharacter5_DropDown(sender As Object, e As EventArgs) Handles cbFilterCharacter5.DropDown
        SetCharacterList(cbFilterCharacter5)
    End Sub

    ''' <summary>
    ''' Only resets the controls; nothing is saved until OK runs ModifyFilterValue.
    ''' </summary>
    Private Sub btnClearFilter_Click(sender As Object, e As EventArgs) Handles btnClearFilter.Click
        ' Selecting "无" fires SelectedIndexChanged, which rebinds each value list for that name.
        cbFilterCharacter1.SelectedItem = "无"
        cbFilterCharacter2.SelectedItem = "无"
        cbFilterCharacter3.SelectedItem = "无"
        cbFilterCharacter4.SelectedItem = "无"
        cbFilterCharacter5.SelectedItem = "无"

        ' An index of -1 leaves no symbol selected, which TransformDescribeToSymbol turns into "".
        cbFilterSymbol1.SelectedIndex = -1
        cbFilterSymbol2.SelectedIndex = -1
        cbFilterSymbol3.SelectedIndex = -1
        cbFilterSymbol4.SelectedIndex = -1
        cbFilterSymbol5.SelectedIndex = -1

        ' Values are cleared after the characters, because the rebinding triggered above can
        ' change the value text.
        cbFilterValue1.Text = ""
        cbFilterValue2.Text = ""
        cbFilterValue3.Text = ""
        cbFilterValue4.Text = ""
        cbFilterValue5.Text = ""
    End Sub
End Class
