' Lets the user view, add, delete and confirm tile size rows, each a length, width and height,
' held in a grid. On load it binds either sizeData or a list passed through FloorTile.GetDefault,
' then selects the rows whose joined key equals outSize. Confirming records the focused row in
' focusrow, rebinds the grid to a copy with duplicate keys removed, and closes with OK. CkgClass
' holds the three dimensions as strings and checks edits in its property setters.
Imports DevExpress.XtraGrid.Columns

Public Class SpecificationsSet
    ''' <summary>
    ''' Rows to edit; when it is Nothing the load handler binds a new local list instead.
    ''' </summary>
    Public sizeData As New List(Of CkgClass)
    Public focusrow As CkgClass
    ''' <summary>
    ''' Key in transToStr form, such as "600*600*10", whose matching rows are selected on load.
    ''' </summary>
    Public outSize As String


    Private Sub SpecificationsSet_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim ll As New List(Of CkgClass)
        Call FloorTile.GetDefault(ll, True)
        If sizeData Is Nothing Then
            Me.GridControl1.DataSource = ll
        Else
            Me.GridControl1.DataSource = sizeData
        End If
        ' Read back from the grid so the search covers whichever list was bound.
        Dim objSource = CType(Me.GridControl1.DataSource, List(Of CkgClass))
        For index As Integer = 0 To objSource.Count - 1
            Dim strTemp = CkgClass.transToStr(objSource(index))
            ' Every matching row is selected; focus ends on the last match.
            If strTemp = outSize Then
                Dim hdl As Integer = Me.GridView1.GetRowHandle(index)
                Me.GridView1.SelectRow(hdl)
                Me.GridView1.FocusedRowHandle = hdl
            End If
        Next
    End Sub

    Private Sub Btn_Add_Click(sender As Object, e As EventArgs) Handles Btn_Add.Click
        Dim cd As List(Of CkgClass) = CType(Me.GridControl1.DataSource, List(Of CkgClass))
        ' The bound list itself is passed to GetDefault with False, and the refresh shows its
        ' current contents.
        Call FloorTile.GetDefault(cd, False)
        Me.GridControl1.DataSource = cd
        Me.GridControl1.RefreshDataSource()
    End Sub

    Private Sub Btn_Delete_Click(sender As Object, e As EventArgs) Handles Btn_Delete.Click
        Me.GridView1.DeleteSelectedRows()
        Me.GridControl1.RefreshDataSource()
    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        Me.Close()
    End Sub

    Private Sub Btn_ok_Click(sender As Object, e As EventArgs) Handles Btn_ok.Click
        ' With no rows left, a new list is built through GetDefault and bound, and its first row
        ' selected, so a focused row can exist.
        If CType(Me.GridControl1.DataSource, List(Of CkgClass)).Count = 0 Then
            sizeData = New List(Of CkgClass)
            Call FloorTile.GetDefault(sizeData, False)
            Me.GridControl1.DataSource = sizeData
            GridView1.SelectRow(0)
        End If

        Dim llStr As New List(Of String)
        Dim ll As New List(Of CkgClass)
        ' Taken before duplicates are dropped, so it refers to a row object from the list bound
        ' before.
        focusrow = Me.GridView1.GetFocusedRow
        For Each row As CkgClass In CType(Me.GridControl1.DataSource, List(Of CkgClass))
            Dim tempSTr = CkgClass.transToStr(row)
            ' Rows are compared by their joined key, so of two rows with equal dimensions only the
            ' first one is kept.
            If Not llStr.Contains(tempSTr) Then
                llStr.Add(tempSTr)
                ll.Add(row)
            End If
        Next
        Me.GridControl1.DataSource = ll

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub SpecificationsSet_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub
End Class
''' <summary>
''' The constructor sets the fields directly, without the setters' checks.
''' </summary>
Public Class CkgClass
    Public _length As String
    Public _width As String
    Public _height As String

    Public Sub New(ByVal str1 As String, ByVal str2 As String, ByVal str3 As String)
        _length = str1
        _width = str2
        _height = str3
    End Sub

    Public Property Length As String
        Get
            Return _length
        End Get
        Set(value As String)
            ' Int floors the value and the number is stored back as text, so "12.7" becomes "12".
            If JudgeNum(value) Then
                _length = Int(value)
            End If

        End Set
    End Property

    Public Shared Function transToStr(ByVal ckg As CkgClass)
        Dim str As String = ""
        ' For example, 600, 600 and 10 give "600*600*10".
        str = ckg._length + "*" + ckg._width + "*" + ckg._height
        Return str
    End Function

    ''' <summary>
    ''' Accepts numeric text whose floor lies strictly between 0 and 10000: "0.5" fails since its
    ''' floor is 0, "9999.9" passes. A failure also shows an information message box.
    ''' </summary>
    Private Function JudgeNum(ByVal value As String) As Boolean
        Dim res As Boolean = True
        Dim str As String = "请输入(0,10000)的正整数"
        If Not IsNumeric(value) Then
            res = False
        Else
            If 0 < Int(CDbl(value)) And Int(CDbl(value)) < 10000 Then
                res = True
            Else
                res = False
            End If
        End If
        If res = False Then
            MsgBox(str, MsgBoxStyle.Information, "提示")
        End If
        Return res
    End Function


    Public Property Width As String
        Get
            Return _width
        End Get
        Set(value As String)
            If JudgeNum(value) Then
                _width = Int(value)
            End If
        End Set
    End Property

    Public Property Height As String
        Get
            Return _height
        End Get
        Set(value As String)
            If JudgeNum(value) Then
                _height = Int(value)
            End If
        End Set
    End Property
End Class
