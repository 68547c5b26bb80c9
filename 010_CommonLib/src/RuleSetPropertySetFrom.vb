' Lets the user split a component's text properties into an available list and a chosen list, then
' stores the choice in the CustomlRuleData table. On load, the table row matching the system and
' component supplies the chosen names, and every other name in the comma-separated property string
' becomes available. Add and Delete move the selected grid rows between the two in-memory lists,
' and the search box rebuilds the available grid's source. OK replaces the stored row by deleting
' it and inserting a new one. g_db must be assigned before the form loads.
Imports System.Data.SqlServerCe
Imports NPOI.SS.UserModel
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid
Imports System.Linq

Public Class RuleSetPropertySetFrom
    Public Property componentType As String
    Public Property systemType As String
    Public Property isAz As Boolean = False
    Public Property g_db As SqlDB.DbClass
    Public IsJz As Boolean = False
    Public Property allTextProperty As String

    ''' <summary>
    ''' Only stores the keys and the property string; the lists are built from them in loadData when
    ''' the form loads.
    ''' </summary>
    Public Sub New(ByVal componentType As String, ByVal systemType As String, ByVal allTextProperty As String)

        Me.componentType = componentType
        Me.systemType = systemType
        Me.allTextProperty = allTextProperty
        ' 此调用是设计器所必需的。
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Wraps a single name so each grid can bind it as a column; instances are compared by
    ''' reference when removed from the lists.
    ''' </summary>
    Class RulePropertyString
        Public Property PropertyName As String
    End Class
    ''' <summary>
    ''' Backing list for the available grid; the search box may bind a filtered copy that holds the
    ''' same objects instead.
    ''' </summary>
    Dim lisCanAddProperty As New List(Of RulePropertyString)
    Dim lisAddEddProperty As New List(Of RulePropertyString)
    Private Sub loadData()
        lisCanAddProperty.Clear()
        lisAddEddProperty.Clear()
        lbCurComponentType.Text = componentType
        Dim dtConstructDataSource As New DataSet
        Dim querySQL = String.Format("select * from CustomlRuleData ")
        Try
            ' A failed query leaves every field shown as available, so saving is turned off.
            If Not g_db.QueryInterfacePara(querySQL, dtConstructDataSource, "-1") Then
                btnOk.Enabled = False
                btnCopyCall.Enabled = False
            End If
        Catch ex As Exception

        End Try
        Dim AddAbleString As New HashSet(Of String)
        Dim AddedString As New HashSet(Of String)
        If dtConstructDataSource IsNot Nothing AndAlso dtConstructDataSource.Tables.Count <> 0 Then
            For Each item As DataRow In dtConstructDataSource.Tables(0).Rows
                Dim sysType = item("SystemName").ToString
                Dim comptype = item("ComponentName").ToString
                ' The match is case-sensitive and only the first matching row is used; its
                ' AddedProperty column holds the chosen names.
                If comptype.Equals(componentType) AndAlso sysType.Equals(systemType) Then
                    ' Saved text begins with a comma, e.g. ",C,D" splits to "", "C", "D"; the
                    ' empty entry is skipped when the lists are built.
                    Dim addeds() = item("AddedProperty").ToString.Split(",")
                    For Each added In addeds
                        AddedString.Add(added)
                    Next
                    Exit For
                End If
            Next
        End If

        For Each item In allTextProperty.Split(",")
            If String.IsNullOrEmpty(item) Then
                Continue For
            End If
            ' A name that is both listed and chosen appears only on the chosen side; chosen names
            ' absent from allTextProperty still show there.
            If AddedString.Contains(item) Then
                Continue For
            End If
            AddAbleString.Add(item)
        Next
        For Each item In AddedString
            If String.IsNullOrEmpty(item) Then
                Continue For
            End If
            Dim s As New RulePropertyString
            s.PropertyName = item
            lisAddEddProperty.Add(s)
        Next

        For Each canaddItem In AddAbleString
            If String.IsNullOrEmpty(canaddItem) Then
                Continue For
            End If
            Dim ss As New RulePropertyString
            ss.PropertyName = canaddItem
            lisCanAddProperty.Add(ss)
        Next
        gcCanAddProperty.DataSource = (lisCanAddProperty)
        gcAddEdProperty.DataSource = (lisAddEddProperty)
    End Sub
    Private Sub RuleSetPropertySetFrom_Load(sender As Object, e As EventArgs) Handles Me.Load
        loadData()
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim selectAddProp As New List(Of RulePropertyString)
        Dim rowncot = gvwCanAddProperty.GetSelectedRows()
        For Each row In rowncot
            ' GetRow reads from whichever source is bound, possibly the filtered copy, and that
            ' copy holds the same objects, so Remove below still finds them.
            Dim s = CType(gvwCanAddProperty.GetRow(row), RulePropertyString)
            selectAddProp.Add(s)
        Next
        For Each item In selectAddProp
            Dim IsCanAdd = True
            For Each addedItem In lisAddEddProperty
                ' An already chosen name is not added twice, but the item still leaves the
                ' available list.
                If addedItem.PropertyName.Equals(item.PropertyName) Then
                    IsCanAdd = False
                    Exit For
                End If
            Next
            If IsCanAdd Then
                lisAddEddProperty.Add(item)
            End If
            lisCanAddProperty.Remove(item)
        Next
        ' Rebuilds the filtered source, since a bound filtered copy would otherwise still show the
        ' moved items.
        TextEdit1_EditValueChanged(New Object(), New EventArgs)
        gvwAddEdProperty.RefreshData()
        gvwCanAddProperty.RefreshData()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim selectAddProp As New List(Of RulePropertyString)
        Dim rowncot = gvwAddEdProperty.GetSelectedRows()
        For Each row In rowncot
            Dim s = CType(gvwAddEdProperty.GetRow(row), RulePropertyString)
            selectAddProp.Add(s)
        Next
        For Each item In selectAddProp
            ' Items go to the end of the available list, not back to their old position.
            lisCanAddProperty.Add(item)
            lisAddEddProperty.Remove(item)
        Next
        TextEdit1_EditValueChanged(New Object(), New EventArgs)
        gvwAddEdProperty.RefreshData()
        gvwCanAddProperty.RefreshData()
    End Sub

    Private Sub btnCopyCall_Click(sender As Object, e As EventArgs) Handles btnCopyCall.Click
        Dim propertyCopyFrom As New RulePropertyCopyForm(g_db, componentType, systemType)
        Dim dlgRes = propertyCopyFrom.ShowDialog()
        If dlgRes = DialogResult.OK Then
            ' Saves this form's lists first, which also sets this form's DialogResult to OK, then
            ' asks the copy dialog to save.
            btnOk_Click(New Object(), New EventArgs)
            propertyCopyFrom.SaveData()
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Replaces the row for this system and component: the old one is deleted, then one new row
        ' is inserted with the same keys.
        Dim deleteSql = "DELETE FROM CustomlRuleData WHERE SystemName = ? AND ComponentName = ?;"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(systemType, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(componentType, Nothing, Nothing, Nothing)
        Dim flag = g_db.ExecSQLPara(deleteSql, True, "", CommandType.Text)
        Dim insertSql = "insert into CustomlRuleData values(?,?,?,?)"
        Dim allasstext = ""
        Dim allAddText = ""
        ' Example: available A,B and chosen C give allAddText ",C" and allasstext ",A,B,C"; the
        ' fourth value lists every name, chosen ones last.
        For Each item In lisCanAddProperty
            allasstext = allasstext & "," & item.PropertyName
        Next
        For Each item In lisAddEddProperty
            allAddText = allAddText & "," & item.PropertyName
            allasstext = allasstext & "," & item.PropertyName
        Next
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(systemType, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(componentType, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(allAddText, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(allasstext, Nothing, Nothing, Nothing)
        ' The insert is run through QueryInterfacePara with a new DataSet that is discarded
        ' afterwards.
        g_db.QueryInterfacePara(insertSql, New DataSet, "")
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCannel_Click(sender As Object, e As EventArgs) Handles btnCannel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged
        ' Filtering is a case-sensitive substring match; an empty box binds the live list itself,
        ' so RefreshData shows later moves.
        If String.IsNullOrEmpty(TextEdit1.Text) Then
            gcCanAddProperty.DataSource = lisCanAddProperty
        Else
            Dim tempList As New List(Of RulePropertyString)
            For Each item In lisCanAddProperty
                If Not item.PropertyName.Contains(TextEdit1.Text) Then
                    Continue For
                End If
                tempList.Add(item)
            Next
            gcCanAddProperty.DataSource = tempList
        End If
    End Sub

    Private Sub gvwAddEdProperty_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles gvwAddEdProperty.CustomDrawRowIndicator
        ' Negative handles are header or group rows; data rows get 1-based numbers, e.g. handle 0
        ' shows 1.
        If e.RowHandle < 0 Then Return
        e.Info.DisplayText = (e.RowHandle + 1).ToString
    End Sub

    Private Sub gvwCanAddProperty_CustomDrawRowIndicator(sender As Object, e As RowIndicatorCustomDrawEventArgs) Handles gvwCanAddProperty.CustomDrawRowIndicator
        ' Same numbering as the chosen grid, so both grids count their rows from 1.
        If e.RowHandle < 0 Then Return
        e.Info.DisplayText = (e.RowHandle + 1).ToString
    End Sub
End Class
