' Lets the user pick up to five sort fields for one report type, each with an ascending or
' descending direction and a total flag, and writes the choice back on OK. The caller sets
' m_curTypename, m_dicCharacter and m_specName before the form loads. Every step then fetches the
' field list again from CustomReportShare.GetDicCharacterAndCountItemByList with those values.
' Load fills five identical rows, each a combo box, a radio pair and a check box, and picking a
' field in a row reloads that row's direction and total flag. OK swaps totalIndex values so the
' chosen fields take the values held by the fields with orderIndex 1 to 5, sets their flags,
' resets the rest and passes every field to UserDefineReportSettingFrm.ModifyOrderValue.
Imports ReportCommonLib

Public Class OrderFrm
    ''' <summary>
    ''' Key into m_dicCharacter for the report type being edited. When it is blank or missing from
    ''' the dictionary, load, row selection and OK all return without doing anything.
    ''' </summary>
    Public m_curTypename As String
    ''' <summary>
    ''' Field lists keyed by type name. Nothing or an empty dictionary makes every handler return at
    ''' once, just as a blank type name does.
    ''' </summary>
    Public m_dicCharacter As Dictionary(Of String, ArrayList)
    ''' <summary>
    ''' Passed unchanged to every list fetch and to each write in ModifyOrderValue.
    ''' </summary>
    Friend m_specName As String

    ''' <summary>
    ''' The rows are filled only here; nothing else in the form fills them again.
    ''' </summary>
    Private Sub OrderFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        BindOrderData()

    End Sub

    ''' <summary>
    ''' Every row lists the same names with the placeholder first, and rows 1 to 5 are preset from
    ''' the first five selectable fields after sorting with CharacterOrder. Fields past the fifth
    ''' are listed but not preselected.
    ''' </summary>
    Private Sub BindOrderData()
        ' Same guard as in BindCharacterOrder and btnOK_Click. When it fails, the combo boxes stay
        ' empty and do not even get the placeholder.
        If String.IsNullOrWhiteSpace(m_curTypename) OrElse m_dicCharacter Is Nothing OrElse m_dicCharacter.Count = 0 Then
            Exit Sub
        End If

        If Not m_dicCharacter.ContainsKey(m_curTypename) Then
            Exit Sub
        End If

        ' The list is fetched fresh here rather than kept in a field, and the other methods fetch
        ' it again each time they run.
        Dim arrCharacter As ArrayList = CustomReportShare.GetDicCharacterAndCountItemByList(m_dicCharacter, m_curTypename, CalculationMode.UnReportCalculation, True, m_specName)
        arrCharacter.Sort(New CharacterOrder)

        ' The placeholder goes in at index 0 of each box, ahead of every field name, so
        ' SelectedIndex 0 below means that row has no field chosen.
        cbOrderCharacter1.Items.Add("无")
        cbOrderCharacter2.Items.Add("无")
        cbOrderCharacter3.Items.Add("无")
        cbOrderCharacter4.Items.Add("无")
        cbOrderCharacter5.Items.Add("无")

        Dim arrCharacterCustom As New ArrayList
        ' Fields with state 0 are not added to any box and so can never be picked.
        ' arrCharacterCustom keeps the selectable fields in the order they were added.
        For Each characterItem As ReportCharacter In arrCharacter
            If characterItem.state = 0 Then
                Continue For
            End If

            cbOrderCharacter1.Items.Add(characterItem.characterName)
            cbOrderCharacter2.Items.Add(characterItem.characterName)
            cbOrderCharacter3.Items.Add(characterItem.characterName)
            cbOrderCharacter4.Items.Add(characterItem.characterName)
            cbOrderCharacter5.Items.Add(characterItem.characterName)
            arrCharacterCustom.Add(characterItem)
        Next

        ' Setting index 0 raises SelectedIndexChanged, whose call to BindCharacterOrder looks up
        ' the placeholder text. Unless a field carries that exact name, the lookup finds nothing
        ' and the row's buttons keep their designer state.
        cbOrderCharacter1.SelectedIndex = 0
        cbOrderCharacter2.SelectedIndex = 0
        cbOrderCharacter3.SelectedIndex = 0
        cbOrderCharacter4.SelectedIndex = 0
        cbOrderCharacter5.SelectedIndex = 0
        ' With no selectable field, every row stays on the placeholder and the presets below are
        ' skipped.
        If arrCharacterCustom.Count = 0 Then
            Exit Sub
        End If
        ' Sorted again with CharacterOrder before the presets; the first five entries after this
        ' sort go to rows 1 to 5.
        arrCharacterCustom.Sort(New CharacterOrder)

        ' Index 0 fills row 1, index 1 fills row 2 and so on; indexes above 4 match no branch.
        ' Assigning SelectedItem raises SelectedIndexChanged, which also sets the row's controls
        ' through BindCharacterOrder before the branch sets them from curCharacter.
        For index As Integer = 0 To arrCharacterCustom.Count - 1
            Dim curCharacter As ReportCharacter = arrCharacterCustom(index)
            If index = 0 Then
                cbOrderCharacter1.SelectedItem = curCharacter.characterName
                ' Only ascending = 1 checks the ascending button; 0 or any other value checks
                ' descending. In the same way, isTotal counts as set only when it equals 1.
                If curCharacter.ascending = 1 Then
                    rbtnAsc1.Checked = True
                    rbtnDesc1.Checked = False
                Else
                    rbtnAsc1.Checked = False
                    rbtnDesc1.Checked = True
                End If
                chkIsTotal1.Checked = IIf(curCharacter.isTotal = 1, True, False)
            ElseIf index = 1 Then
                cbOrderCharacter2.SelectedItem = curCharacter.characterName
                If curCharacter.ascending = 1 Then
                    rbtnAsc2.Checked = True
                    rbtnDesc2.Checked = False
                Else
                    rbtnAsc2.Checked = False
                    rbtnDesc2.Checked = True
                End If
                chkIsTotal2.Checked = IIf(curCharacter.isTotal = 1, True, False)
            ElseIf index = 2 Then
                cbOrderCharacter3.SelectedItem = curCharacter.characterName
                If curCharacter.ascending = 1 Then
                    rbtnAsc3.Checked = True
                    rbtnDesc3.Checked = False
                Else
                    rbtnAsc3.Checked = False
                    rbtnDesc3.Checked = True
                End If
                chkIsTotal3.Checked = IIf(curCharacter.isTotal = 1, True, False)
            ElseIf index = 3 Then
                cbOrderCharacter4.SelectedItem = curCharacter.characterName
                If curCharacter.ascending = 1 Then
                    rbtnAsc4.Checked = True
                    rbtnDesc4.Checked = False
                Else
                    rbtnAsc4.Checked = False
                    rbtnDesc4.Checked = True
                End If
                chkIsTotal4.Checked = IIf(curCharacter.isTotal = 1, True, False)
            ElseIf index = 4 Then
                cbOrderCharacter5.SelectedItem = curCharacter.characterName
                If curCharacter.ascending = 1 Then
                    rbtnAsc5.Checked = True
                    rbtnDesc5.Checked = False
                Else
                    rbtnAsc5.Checked = False
                    rbtnDesc5.Checked = True
                End If
                chkIsTotal5.Checked = IIf(curCharacter.isTotal = 1, True, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each row's handler passes its own selected name and its own three controls, so picking a
    ''' field in a row shows that field's stored direction and total flag in that row alone.
    ''' </summary>
    Private Sub cbOrderCharacter1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOrderCharacter1.SelectedIndexChanged
        Dim characterName As String = cbOrderCharacter1.SelectedItem
        BindCharacterOrder(characterName, rbtnAsc1, rbtnDesc1, chkIsTotal1)
    End Sub

    Private Sub cbOrderCharacter2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOrderCharacter2.SelectedIndexChanged
        Dim characterName As String = cbOrderCharacter2.SelectedItem
        BindCharacterOrder(characterName, rbtnAsc2, rbtnDesc2, chkIsTotal2)
    End Sub

    Private Sub cbOrderCharacter3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOrderCharacter3.SelectedIndexChanged
        Dim characterName As String = cbOrderCharacter3.SelectedItem
        BindCharacterOrder(characterName, rbtnAsc3, rbtnDesc3, chkIsTotal3)
    End Sub

    Private Sub cbOrderCharacter4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOrderCharacter4.SelectedIndexChanged
        Dim characterName As String = cbOrderCharacter4.SelectedItem
        BindCharacterOrder(characterName, rbtnAsc4, rbtnDesc4, chkIsTotal4)
    End Sub

    Private Sub cbOrderCharacter5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOrderCharacter5.SelectedIndexChanged
        Dim characterName As String = cbOrderCharacter5.SelectedItem
        BindCharacterOrder(characterName, rbtnAsc5, rbtnDesc5, chkIsTotal5)
    End Sub

    ''' <summary>
    ''' Scans a freshly fetched list for the first field whose name equals characterName and copies
    ''' its direction and total flag to the given controls. The scan covers the whole list, fields
    ''' with state 0 included. When nothing matches, as with the placeholder, the controls are left
    ''' unchanged.
    ''' </summary>
    Private Sub BindCharacterOrder(ByVal characterName As String, ByRef rbtnAsc As RadioButton, ByRef rbtnDesc As RadioButton, ByRef chkUnion As CheckBox)
        If String.IsNullOrWhiteSpace(m_curTypename) OrElse m_dicCharacter Is Nothing OrElse m_dicCharacter.Count = 0 Then
            Exit Sub
        End If


        If Not m_dicCharacter.ContainsKey(m_curTypename) Then
            Exit Sub
        End If

        Dim arrCharacter As ArrayList = CustomReportShare.GetDicCharacterAndCountItemByList(m_dicCharacter, m_curTypename, CalculationMode.UnReportCalculation, True, m_specName)
        For Each characterItem As ReportCharacter In arrCharacter
            If characterItem.characterName = characterName Then
                rbtnAsc.Checked = IIf(characterItem.ascending = 1, True, False)
                ' Descending is derived from ascending, so the pair never ends up both checked or
                ' both clear.
                rbtnDesc.Checked = Not rbtnAsc.Checked
                chkUnion.Checked = IIf(characterItem.isTotal = 1, True, False)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Closes without calling ModifyOrderValue, so no field values are written.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' If the guard fails, the click does nothing and the form stays open.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If String.IsNullOrWhiteSpace(m_curTypename) OrElse m_dicCharacter Is Nothing OrElse m_dicCharacter.Count = 0 Then
            Exit Sub
        End If

        If Not m_dicCharacter.ContainsKey(m_curTypename) Then
            Exit Sub
        End If

        ' Values are written before DialogResult is set to Yes, so a caller that tests for Yes
        ' knows the write has already run.
        ModifyOrderValue()
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    ''' <summary>
    ''' Maps row N (1 to 5) to the field named in that row. When no field has orderIndex N, the
    ''' row's field keeps its totalIndex.
    ''' </summary>
    Private Sub ModifyOrderValue()
        ' Only totalIndex, ascending and isTotal change below; each field's orderIndex is passed
        ' through to the write unchanged.
        Dim arrCharacter As ArrayList = CustomReportShare.GetDicCharacterAndCountItemByList(m_dicCharacter, m_curTypename, CalculationMode.UnReportCalculation, True, m_specName)
        Dim userReport As New UserDefineReportSettingFrm
        ' Records the totalIndex each orderIndex held before any swap, so later swaps cannot
        ' change which value a row targets. When an orderIndex repeats, the first field in list
        ' order supplies the value.
        Dim slotValues As New Dictionary(Of Integer, Integer)
        For Each characterItem As ReportCharacter In arrCharacter
            If Not slotValues.ContainsKey(characterItem.orderIndex) Then slotValues.Add(characterItem.orderIndex, characterItem.totalIndex)
        Next
        ' Each field is tested against rows 1 to 5 in order, and the first row whose text matches
        ' handles it. A name chosen in two rows is therefore applied only with the lower row's
        ' settings.
        For Each characterItem As ReportCharacter In arrCharacter
            If characterItem.characterName = cbOrderCharacter1.Text Then
                ' Swaps totalIndex between the chosen field and the field now holding the totalIndex
                ' that the field with orderIndex equal to the row number had at the start. Example:
                ' row 2 picks A (totalIndex 7) and B has orderIndex 2
                ' (totalIndex 3), so afterwards A has 3 and B has 7. If A is B, nothing moves.
                Dim oldItem As ReportCharacter = GetSlotHolder(arrCharacter, slotValues, 1, characterItem)
                ' GetSlotHolder matches on current totalIndex values, so a field moved by an
                ' earlier swap in this loop can be the one found.
                Dim orderValue As Integer = oldItem.totalIndex
                Dim newOrderValue As Integer = characterItem.totalIndex
                characterItem.totalIndex = orderValue
                oldItem.totalIndex = newOrderValue
                ' Direction and total flag are stored as 1 or 0, taken from this row's controls.
                characterItem.ascending = IIf(rbtnAsc1.Checked, 1, 0)
                characterItem.isTotal = IIf(chkIsTotal1.Checked, 1, 0)
            ElseIf characterItem.characterName = cbOrderCharacter2.Text Then
                ' Same rule as row 1 but against slotValues(2). Example: slot values are {1: 3, 2:
                ' 5}, row 1 picks A (7), row 2 picks D (9), B has orderIndex 1 and C has
                ' orderIndex 2. After the loop A = 3, D = 5, B = 7 and C = 9.
                Dim oldItem As ReportCharacter = GetSlotHolder(arrCharacter, slotValues, 2, characterItem)
                Dim orderValue As Integer = oldItem.totalIndex
                Dim newOrderValue As Integer = characterItem.totalIndex
                characterItem.totalIndex = orderValue
                oldItem.totalIndex = newOrderValue
                characterItem.ascending = IIf(rbtnAsc2.Checked, 1, 0)
                characterItem.isTotal = IIf(chkIsTotal2.Checked, 1, 0)
            ElseIf characterItem.characterName = cbOrderCharacter3.Text Then
                Dim oldItem As ReportCharacter = GetSlotHolder(arrCharacter, slotValues, 3, characterItem)
                Dim orderValue As Integer = oldItem.totalIndex
                Dim newOrderValue As Integer = characterItem.totalIndex
                characterItem.totalIndex = orderValue
                oldItem.totalIndex = newOrderValue
                characterItem.ascending = IIf(rbtnAsc3.Checked, 1, 0)
                characterItem.isTotal = IIf(chkIsTotal3.Checked, 1, 0)
            ElseIf characterItem.characterName = cbOrderCharacter4.Text Then
                Dim oldItem As ReportCharacter = GetSlotHolder(arrCharacter, slotValues, 4, characterItem)
                Dim orderValue As Integer = oldItem.totalIndex
                Dim newOrderValue As Integer = characterItem.totalIndex
                characterItem.totalIndex = orderValue
                oldItem.totalIndex = newOrderValue
                characterItem.ascending = IIf(rbtnAsc4.Checked, 1, 0)
                characterItem.isTotal = IIf(chkIsTotal4.Checked, 1, 0)
            ElseIf characterItem.characterName = cbOrderCharacter5.Text Then
                Dim oldItem As ReportCharacter = GetSlotHolder(arrCharacter, slotValues, 5, characterItem)
                Dim orderValue As Integer = oldItem.totalIndex
                Dim newOrderValue As Integer = characterItem.totalIndex
                characterItem.totalIndex = orderValue
                oldItem.totalIndex = newOrderValue
                characterItem.ascending = IIf(rbtnAsc5.Checked, 1, 0)
                characterItem.isTotal = IIf(chkIsTotal5.Checked, 1, 0)
            Else
                ' Fields named in no row lose their total flag and return to ascending. Any
                ' totalIndex they receive from a swap, before or after this point in the loop, is
                ' kept.
                characterItem.isTotal = 0
                characterItem.ascending = 1
            End If
        Next

        ' Every field in the list is passed on, whether or not it changed, along with the spec and
        ' type name.
        For Each characterItem As ReportCharacter In arrCharacter
            userReport.ModifyOrderValue(m_specName, m_curTypename, characterItem.characterName, characterItem.orderIndex, characterItem.isTotal, characterItem.totalIndex, characterItem.ascending)
        Next
    End Sub

    ''' <summary>
    ''' For each field named in row N, finds the first field whose orderIndex is N-1, so the slots
    ''' count from 0 here. It swaps both orderIndex and totalIndex with that field, then sets the
    ''' row's direction and total flag. Lookups use current orderIndex values, so an earlier swap in
    ''' the loop changes which field a later row finds.
    ''' </summary>
    Private Sub ModifyOrderValue1()
        Dim arrCharacter As ArrayList = CustomReportShare.GetDicCharacterAndCountItemByList(m_dicCharacter, m_curTypename, CalculationMode.UnReportCalculation, True, m_specName)
        Dim userReport As New UserDefineReportSettingFrm
        For Each characterItem As ReportCharacter In arrCharacter
            If characterItem.characterName = cbOrderCharacter1.Text Then
                Dim oldItem As ReportCharacter = GetCharacterByOrderIndex(arrCharacter, 0)
                ' Example: row 1 picks A (orderIndex 3, totalIndex 8) and B has orderIndex 0
                ' (totalIndex 2). Afterwards A has orderIndex 0 and totalIndex 2, and B has 3 and
                ' 8.
                Dim orderValue As Integer = oldItem.orderIndex
                Dim totalOrder As Integer = oldItem.totalIndex
                Dim newOrderValue As Integer = characterItem.orderIndex
                Dim newTotalOrder As Integer = characterItem.totalIndex
                characterItem.orderIndex = orderValue
                characterItem.totalIndex = totalOrder
                oldItem.orderIndex = newOrderValue
                oldItem.totalIndex = newTotalOrder
                characterItem.ascending = IIf(rbtnAsc1.Checked, 1, 0)
                characterItem.isTotal = IIf(chkIsTotal1.Checked, 1, 0)
            ElseIf characterItem.characterName = cbOrderCharacter2.Text Then
                Dim oldItem As ReportCharacter = GetCharacterByOrderIndex(arrCharacter, 1)
                Dim orderValue As Integer = oldItem.orderIndex
                Dim totalOrder As Integer = oldItem.totalIndex
                Dim newOrderValue As Integer = characterItem.orderIndex
                Dim newTotalOrder As Integer = characterItem.totalIndex
                characterItem.orderIndex = orderValue
                characterItem.totalIndex = totalOrder
                oldItem.orderIndex = newOrderValue
                oldItem.totalIndex = newTotalOrder
                characterItem.ascending = IIf(rbtnAsc2.Checked, 1, 0)
                characterItem.isTotal = IIf(chkIsTotal2.Checked, 1, 0)
            ElseIf characterItem.characterName = cbOrderCharacter3.Text Then
                Dim oldItem As ReportCharacter = GetCharacterByOrderIndex(arrCharacter, 2)
                Dim orderValue As Integer = oldItem.orderIndex
                Dim totalOrder As Integer = oldItem.totalIndex
                Dim newOrderValue As Integer = characterItem.orderIndex
                Dim newTotalOrder As Integer = characterItem.totalIndex
                characterItem.orderIndex = orderValue
                characterItem.totalIndex = totalOrder
                oldItem.orderIndex = newOrderValue
                oldItem.totalIndex = newTotalOrder
                characterItem.ascending = IIf(rbtnAsc3.Checked, 1, 0)
                characterItem.isTotal = IIf(chkIsTotal3.Checked, 1, 0)
            ElseIf characterItem.characterName = cbOrderCharacter4.Text Then
                Dim oldItem As ReportCharacter = GetCharacterByOrderIndex(arrCharacter, 3)
                Dim orderValue As Integer = oldItem.orderIndex
                Dim totalOrder As Integer = oldItem.totalIndex
                Dim newOrderValue As Integer = characterItem.orderIndex
                Dim newTotalOrder As Integer = characterItem.totalIndex
                characterItem.orderIndex = orderValue
                characterItem.totalIndex = totalOrder
                oldItem.orderIndex = newOrderValue
                oldItem.totalIndex = newTotalOrder
                characterItem.ascending = IIf(rbtnAsc4.Checked, 1, 0)
                characterItem.isTotal = IIf(chkIsTotal4.Checked, 1, 0)
            ElseIf characterItem.characterName = cbOrderCharacter5.Text Then
                Dim oldItem As ReportCharacter = GetCharacterByOrderIndex(arrCharacter, 4)
                Dim orderValue As Integer = oldItem.orderIndex
                Dim totalOrder As Integer = oldItem.totalIndex
                Dim newOrderValue As Integer = characterItem.orderIndex
                Dim newTotalOrder As Integer = characterItem.totalIndex
                characterItem.orderIndex = orderValue
                characterItem.totalIndex = totalOrder
                oldItem.orderIndex = newOrderValue
                oldItem.totalIndex = newTotalOrder
                characterItem.ascending = IIf(rbtnAsc5.Checked, 1, 0)
                characterItem.isTotal = IIf(chkIsTotal5.Checked, 1, 0)
            Else
                ' As in ModifyOrderValue, unchosen fields are reset to ascending with no total,
                ' and below every field is passed on.
                characterItem.isTotal = 0
                characterItem.ascending = 1
            End If
        Next

        For Each characterItem As ReportCharacter In arrCharacter
            userReport.ModifyOrderValue(m_specName, m_curTypename, characterItem.characterName, characterItem.orderIndex, characterItem.isTotal, characterItem.totalIndex, characterItem.ascending)
        Next
    End Sub

    ''' <summary>
    ''' Returns the first field in list order with the given orderIndex. Returns Nothing for a
    ''' Nothing or empty list, or when no field matches.
    ''' </summary>
    Private Function GetCharacterByOrderIndex(ByVal arrCharacter As ArrayList, ByVal orderIndex As Integer) As ReportCharacter
        If arrCharacter Is Nothing OrElse arrCharacter.Count = 0 Then
            Return Nothing
        End If

        For Each characterItem As ReportCharacter In arrCharacter
            If characterItem.orderIndex = orderIndex Then
                Return characterItem
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Scans in list order for the field that now holds the totalIndex this slot's orderIndex had
    ''' when slotValues was built. It returns fallback when no such slot was recorded or no field
    ''' holds that value anymore, which turns the caller's swap into a no-op.
    ''' </summary>
    Private Function GetSlotHolder(ByVal arrCharacter As ArrayList, ByVal slotValues As Dictionary(Of Integer, Integer), ByVal orderIndex As Integer, ByVal fallback As ReportCharacter) As ReportCharacter
        If Not slotValues.ContainsKey(orderIndex) Then
            Return fallback
        End If

        For Each characterItem As ReportCharacter In arrCharacter
            If characterItem.totalIndex = slotValues(orderIndex) Then
                Return characterItem
            End If
        Next

        Return fallback
    End Function

    ''' <summary>
    ''' Clicking a row's ascending button checks it and clears that row's descending button
    ''' directly, keeping the pair exclusive; clicking a button that is already checked changes
    ''' nothing.
    ''' </summary>
    Private Sub rbtnAsc1_Click(sender As Object, e As EventArgs) Handles rbtnAsc1.Click
        If Not rbtnAsc1.Checked Then
            rbtnAsc1.Checked = True
            rbtnDesc1.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The other eight handlers below follow the same pattern for their own row and direction.
    ''' </summary>
    Private Sub rbtnDesc1_Click(sender As Object, e As EventArgs) Handles rbtnDesc1.Click
        If Not rbtnDesc1.Checked Then
            rbtnDesc1.Checked = True
            rbtnAsc1.Checked = False
        End If
    End Sub

    Private Sub rbtnAsc2_Click(sender As Object, e As EventArgs) Handles rbtnAsc2.Click
        If Not rbtnAsc2.Checked Then
            rbtnAsc2.Checked = True
            rbtnDesc2.Checked = False
        End If
    End Sub

    Private Sub rbtnDesc2_Click(sender As Object, e As EventArgs) Handles rbtnDesc2.Click
        If Not rbtnDesc2.Checked Then
            rbtnDesc2.Checked = True
            rbtnAsc2.Checked = False
        End If
    End Sub
    Private Sub rbtnAsc3_Click(sender As Object, e As EventArgs) Handles rbtnAsc3.Click
        If Not rbtnAsc3.Checked Then
            rbtnAsc3.Checked = True
            rbtnDesc3.Checked = False
        End If
    End Sub

    Private Sub rbtnDesc3_Click(sender As Object, e As EventArgs) Handles rbtnDesc3.Click
        If Not rbtnDesc3.Checked Then
            rbtnDesc3.Checked = True
            rbtnAsc3.Checked = False
        End If
    End Sub
    Private Sub rbtnAsc4_Click(sender As Object, e As EventArgs) Handles rbtnAsc4.Click
        If Not rbtnAsc4.Checked Then
            rbtnAsc4.Checked = True
            rbtnDesc4.Checked = False
        End If
    End Sub

    Private Sub rbtnDesc4_Click(sender As Object, e As EventArgs) Handles rbtnDesc4.Click
        If Not rbtnDesc4.Checked Then
            rbtnDesc4.Checked = True
            rbtnAsc4.Checked = False
        End If
    End Sub

    Private Sub rbtnAsc5_Click(sender As Object, e As EventArgs) Handles rbtnAsc5.Click
        If Not rbtnAsc5.Checked Then
            rbtnAsc5.Checked = True
            rbtnDesc5.Checked = False
        End If
    End Sub

    Private Sub rbtnDesc5_Click(sender As Object, e As EventArgs) Handles rbtnDesc5.Click
        If Not rbtnDesc5.Checked Then
            rbtnDesc5.Checked = True
            rbtnAsc5.Checked = False
        End If
    End Sub
End Class
