' Lets the user pick up to five sort names, each ascending or descending, and stores the choice in
' the database. On load, the list of available names and the saved settings are read into the two
' public fields. BindOrderData then fills the five drop-downs from the list and presets the first
' five saved entries. Changing a drop-down restores that name's saved direction through
' BindCharacterOrder. OK first runs CleanData and then SaveData, which writes one row per filled,
' distinct slot with its slot index.
Imports SqlDbOperating

Public Class CharacterOrderFrm
    ''' <summary>
    ''' Names offered in every drop-down, replaced by LoadCharacter each time the form loads.
    ''' </summary>
    Public m_lisCharacter As List(Of String)
    ''' <summary>
    ''' Saved settings keyed by name, where a value of 1 means ascending and any other value
    ''' descending; both BindOrderData and BindCharacterOrder read it.
    ''' </summary>
    Public m_dicCharacter As Dictionary(Of String, Integer)

    Private Sub OrderFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The fields are passed ByRef, so the new collections the loaders create replace them, and
        ' both must be filled before BindOrderData enumerates them.
        LoadCharacter(m_lisCharacter)
        LoadOrderCharacter(m_dicCharacter)

        BindOrderData()
    End Sub

#Region "加载"
    ''' <summary>
    ''' Runs the SelectCharacterByList query and keeps the first column of each row as a name.
    ''' </summary>
    Public Sub LoadCharacter(ByRef lisCharacter As List(Of String))
        ' The list is created before the query, so a failed query or an empty result leaves an
        ' empty list rather than Nothing, and the loop in BindOrderData still runs.
        lisCharacter = New List(Of String)
        Dim spQuery As String = $"SelectCharacterByList"

        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        Dim bSuccess As Boolean = g_db.QueryInterfacePara(spQuery, ds, "")
        If bSuccess = False OrElse ds.Tables.Count = 0 Then
            Return
        End If

        For Each row As DataRow In ds.Tables(0).Rows
            ' Rows whose first column is DB null are skipped, so the list holds only real values.
            If IsDBNull(row(0)) = False AndAlso row(0) IsNot Nothing Then
                lisCharacter.Add(row(0))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs SelectOrderCharacter and maps column 0, the name, to column 1, the direction.
    ''' </summary>
    Public Sub LoadOrderCharacter(ByRef dicCharacter As Dictionary(Of String, Integer))
        dicCharacter = New Dictionary(Of String, Integer)
        Dim spQuery As String = $"SelectOrderCharacter"

        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        Dim bSuccess As Boolean = g_db.QueryInterfacePara(spQuery, ds, "")
        If bSuccess = False OrElse ds.Tables.Count = 0 Then
            Return
        End If

        For Each row As DataRow In ds.Tables(0).Rows
            If IsDBNull(row(0)) = False Then
                ' If a name repeats, the first row's direction is kept and later rows are ignored
                ' rather than raising a duplicate-key error.
                If dicCharacter.ContainsKey(row(0)) Then
                    Continue For
                End If
                dicCharacter.Add(row(0), row(1))
            End If
        Next
    End Sub

    Private Sub BindOrderData()
        ' The gm_strlen entry goes at index 0 of every box, so SelectedIndex = 0 below selects it,
        ' and SaveData treats a box showing it as unused.
        Me.cbOrderCharacter1.Items.Add(gm_strlen)
        Me.cbOrderCharacter2.Items.Add(gm_strlen)
        Me.cbOrderCharacter3.Items.Add(gm_strlen)
        Me.cbOrderCharacter4.Items.Add(gm_strlen)
        Me.cbOrderCharacter5.Items.Add(gm_strlen)
        For Each item In m_lisCharacter
            Me.cbOrderCharacter1.Items.Add(item)
            Me.cbOrderCharacter2.Items.Add(item)
            Me.cbOrderCharacter3.Items.Add(item)
            Me.cbOrderCharacter4.Items.Add(item)
            Me.cbOrderCharacter5.Items.Add(item)
        Next
        ' Moving a box from no selection to index 0 raises SelectedIndexChanged, so
        ' BindCharacterOrder runs for the placeholder and checks ascending unless the placeholder
        ' is itself a saved key.
        Me.cbOrderCharacter1.SelectedIndex = 0
        Me.cbOrderCharacter2.SelectedIndex = 0
        Me.cbOrderCharacter3.SelectedIndex = 0
        Me.cbOrderCharacter4.SelectedIndex = 0
        Me.cbOrderCharacter5.SelectedIndex = 0

        ' iNumber counts the saved entries, and only the first five fill slots 1 to 5; any further
        ' entries are dropped by the Exit For.
        Dim iNumber As Integer = 0
        For Each keyVal In Me.m_dicCharacter
            If iNumber > 4 Then
                Exit For
            End If
            Select Case iNumber
                Case 0
                    ' Selecting the key also raises SelectedIndexChanged, and the next two lines
                    ' set the direction explicitly. For example, a saved value of 0 leaves
                    ' rbtnAsc1 unchecked and rbtnDesc1 checked.
                    Me.cbOrderCharacter1.SelectedItem = keyVal.Key
                    Me.rbtnAsc1.Checked = IIf(keyVal.Value = 1, True, False)
                    Me.rbtnDesc1.Checked = Not Me.rbtnAsc1.Checked
                Case 1
                    Me.cbOrderCharacter2.SelectedItem = keyVal.Key
                    Me.rbtnAsc2.Checked = IIf(keyVal.Value = 1, True, False)
                    Me.rbtnDesc2.Checked = Not Me.rbtnAsc2.Checked
                Case 2
                    Me.cbOrderCharacter3.SelectedItem = keyVal.Key
                    Me.rbtnAsc3.Checked = IIf(keyVal.Value = 1, True, False)
                    Me.rbtnDesc3.Checked = Not Me.rbtnAsc3.Checked
                Case 3
                    Me.cbOrderCharacter4.SelectedItem = keyVal.Key
                    Me.rbtnAsc4.Checked = IIf(keyVal.Value = 1, True, False)
                    Me.rbtnDesc4.Checked = Not Me.rbtnAsc4.Checked
                Case 4
                    Me.cbOrderCharacter5.SelectedItem = keyVal.Key
                    Me.rbtnAsc5.Checked = IIf(keyVal.Value = 1, True, False)
                    Me.rbtnDesc5.Checked = Not Me.rbtnAsc5.Checked
            End Select
            iNumber += 1
        Next
    End Sub
#End Region

    Private Sub cbOrderCharacter1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOrderCharacter1.SelectedIndexChanged
        Dim itemName As String = CStr(Me.cbOrderCharacter1.SelectedItem)
        BindCharacterOrder(itemName, Me.rbtnAsc1, Me.rbtnDesc1)
    End Sub

    Private Sub cbOrderCharacter2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOrderCharacter2.SelectedIndexChanged
        Dim itemName As String = CStr(Me.cbOrderCharacter2.SelectedItem)
        BindCharacterOrder(itemName, Me.rbtnAsc2, Me.rbtnDesc2)
    End Sub

    Private Sub cbOrderCharacter3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOrderCharacter3.SelectedIndexChanged
        Dim itemName As String = CStr(Me.cbOrderCharacter3.SelectedItem)
        BindCharacterOrder(itemName, Me.rbtnAsc3, Me.rbtnDesc3)
    End Sub

    Private Sub cbOrderCharacter4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOrderCharacter4.SelectedIndexChanged
        Dim itemName As String = CStr(Me.cbOrderCharacter4.SelectedItem)
        BindCharacterOrder(itemName, Me.rbtnAsc4, Me.rbtnDesc4)
    End Sub

    Private Sub cbOrderCharacter5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOrderCharacter5.SelectedIndexChanged
        Dim itemName As String = CStr(Me.cbOrderCharacter5.SelectedItem)
        BindCharacterOrder(itemName, Me.rbtnAsc5, Me.rbtnDesc5)
    End Sub

    ''' <summary>
    ''' Sets the radio pair for the chosen name: its saved direction if the name is in
    ''' m_dicCharacter, otherwise ascending. The Desc button is always the inverse of Asc, so
    ''' exactly one is checked.
    ''' </summary>
    Private Sub BindCharacterOrder(characterName As String, ByRef rbtnAsc As RadioButton, ByRef rbtnDesc As RadioButton)
        If m_dicCharacter.ContainsKey(characterName) Then
            rbtnAsc.Checked = IIf(m_dicCharacter(characterName) = 1, True, False)
        Else
            rbtnAsc.Checked = True
        End If
        rbtnDesc.Checked = Not rbtnAsc.Checked
    End Sub

#Region "事件"
    ''' <summary>
    ''' Closes without touching the database and without setting DialogResult to Yes, so the caller
    ''' can tell Cancel apart from OK.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        '删除与之对应的设置
        CleanData()
        ' Existing rows are deleted first, so after SaveData the table holds only what this dialog
        ' shows. The order of these two calls matters.
        SaveData()
        ' Yes tells the caller that the settings were rewritten.
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs DeleteOrderCharacter to remove every stored setting before SaveData inserts the new
    ''' ones.
    ''' </summary>
    Private Sub CleanData()
        Dim spDelete As String = "DeleteOrderCharacter"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(spDelete, True, Utility.ALStr31, CommandType.Text)
    End Sub
    ''' <summary>
    ''' Inserts one tbOrdercharacter row per used slot, with its direction and slot number.
    ''' </summary>
    Private Sub SaveData()
        Dim spInsert As String = ""
        Dim lisOrderCharacter As New List(Of String)
        ' i is the zero-based slot index and is stored as SerialNumber, so gaps remain. For
        ' example, if only boxes 2 and 4 are filled, the rows get SerialNumber 1 and 3.
        For i = 0 To 4
            Dim tempOrderCharacter As String = ""
            Dim tempOrderToInt As Integer = 0
            Select Case i
                Case 0
                    ' A slot that is empty or still shows the gm_strlen placeholder writes no row.
                    If String.IsNullOrEmpty(Me.cbOrderCharacter1.Text) OrElse Me.cbOrderCharacter1.Text.Equals(gm_strlen) Then
                        Continue For
                    End If
                    lisOrderCharacter.Add(tempOrderCharacter)
                    tempOrderCharacter = Me.cbOrderCharacter1.Text
                    tempOrderToInt = IIf(Me.rbtnAsc1.Checked, 1, 0)
                Case 1
                    If String.IsNullOrEmpty(Me.cbOrderCharacter2.Text) OrElse Me.cbOrderCharacter2.Text.Equals(gm_strlen) Then
                        Continue For
                    End If
                    tempOrderCharacter = Me.cbOrderCharacter2.Text
                    tempOrderToInt = IIf(Me.rbtnAsc2.Checked, 1, 0)
                Case 2
                    If String.IsNullOrEmpty(Me.cbOrderCharacter3.Text) OrElse Me.cbOrderCharacter3.Text.Equals(gm_strlen) Then
                        Continue For
                    End If
                    tempOrderCharacter = Me.cbOrderCharacter3.Text
                    tempOrderToInt = IIf(Me.rbtnAsc3.Checked, 1, 0)
                Case 3
                    If String.IsNullOrEmpty(Me.cbOrderCharacter4.Text) OrElse Me.cbOrderCharacter4.Text.Equals(gm_strlen) Then
                        Continue For
                    End If
                    tempOrderCharacter = Me.cbOrderCharacter4.Text
                    tempOrderToInt = IIf(Me.rbtnAsc4.Checked, 1, 0)
                Case 4
                    If String.IsNullOrEmpty(Me.cbOrderCharacter5.Text) OrElse Me.cbOrderCharacter5.Text.Equals(gm_strlen) Then
                        Continue For
                    End If
                    tempOrderCharacter = Me.cbOrderCharacter5.Text
                    tempOrderToInt = IIf(Me.rbtnAsc5.Checked, 1, 0)
            End Select

            '插入设置
            If lisOrderCharacter.Contains(tempOrderCharacter) Then
                ' A name already written from an earlier slot is skipped, so the first slot wins.
                ' For example, if boxes 2 and 4 both show the same name, only the row with
                ' SerialNumber 1 is inserted.
                Continue For
            End If
            lisOrderCharacter.Add(tempOrderCharacter)
            ' Single quotes are doubled so the name stays inside the quoted SQL literal, so a'b
            ' becomes a''b.
            Dim safeOrderCharacter As String = tempOrderCharacter.Replace("'", "''")
            ' ordertype uses the same encoding the loader reads, with 1 for ascending and 0 for
            ' descending.
            spInsert = $"Insert into tbOrdercharacter(name,ordertype,SerialNumber) values('{safeOrderCharacter}', {tempOrderToInt},{i})"

            g_db.ExecSQLPara(spInsert, True, ALStr30, CommandType.Text)
        Next
    End Sub

    ''' <summary>
    ''' Clicking an unchecked button checks it and unchecks its partner, so each slot's pair always
    ''' has exactly one button set. Clicking a button that is already checked changes nothing.
    ''' </summary>
    Private Sub rbtnAsc1_Click(sender As Object, e As EventArgs) Handles rbtnAsc1.Click
        If rbtnAsc1.Checked = False Then
            rbtnAsc1.Checked = True
            rbtnDesc1.Checked = False
        End If
    End Sub

    Private Sub rbtnDesc1_Click(sender As Object, e As EventArgs) Handles rbtnDesc1.Click
        If rbtnDesc1.Checked = False Then
            rbtnDesc1.Checked = True
            rbtnAsc1.Checked = False
        End If
    End Sub

    Private Sub rbtnAsc2_Click(sender As Object, e As EventArgs) Handles rbtnAsc2.Click
        If rbtnAsc2.Checked = False Then
            rbtnAsc2.Checked = True
            rbtnDesc2.Checked = False
        End If
    End Sub

    Private Sub rbtnDesc2_Click(sender As Object, e As EventArgs) Handles rbtnDesc2.Click
        If rbtnDesc2.Checked = False Then
            rbtnDesc2.Checked = True
            rbtnAsc2.Checked = False
        End If
    End Sub
    Private Sub rbtnAsc3_Click(sender As Object, e As EventArgs) Handles rbtnAsc3.Click
        If rbtnAsc3.Checked = False Then
            rbtnAsc3.Checked = True
            rbtnDesc3.Checked = False
        End If
    End Sub

    Private Sub rbtnDesc3_Click(sender As Object, e As EventArgs) Handles rbtnDesc3.Click
        If rbtnDesc3.Checked = False Then
            rbtnDesc3.Checked = True
            rbtnAsc3.Checked = False
        End If
    End Sub

    Private Sub rbtnAsc4_Click(sender As Object, e As EventArgs) Handles rbtnAsc4.Click
        If rbtnAsc4.Checked = False Then
            rbtnAsc4.Checked = True
            rbtnDesc4.Checked = False
        End If
    End Sub

    Private Sub rbtnDesc4_Click(sender As Object, e As EventArgs) Handles rbtnDesc4.Click
        If rbtnDesc4.Checked = False Then
            rbtnDesc4.Checked = True
            rbtnAsc4.Checked = False
        End If
    End Sub
    Private Sub rbtnAsc5_Click(sender As Object, e As EventArgs) Handles rbtnAsc5.Click
        If rbtnAsc5.Checked = False Then
            rbtnAsc5.Checked = True
            rbtnDesc5.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The same exclusive toggle as the other handlers, applied to the fifth slot's pair.
    ''' </summary>
    Private Sub rbtnDesc5_Click(sender As Object, e As EventArgs) Handles rbtnDesc5.Click
        If rbtnDesc5.Checked = False Then
            rbtnDesc5.Checked = True
            rbtnAsc5.Checked = False
        End If
    End Sub
#End Region

End Class
