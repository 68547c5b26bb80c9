' Provides a dialog for editing a grid of rebar specifications with their raw-material and scrap
' lengths, stored as one delimited string in the database. On load, ReadData takes the stored
' string, or a built-in default when that is empty, and turns each record into a BoundData row
' through reflection. The grid binds directly to the shared bds list. The add, delete and copy
' buttons change that list and then call RefreshData to renumber rows and restore focus.
' Confirming serializes bds back under the same label that GetModifyData reads.
Imports RebarEngine
Imports BaseControlLib
Imports System.Text.RegularExpressions
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Reflection
Public Class CalculateSetting
    Public bds As List(Of BoundData)
    Private Sub CalculateSetting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Reset also calls this handler, so reloading replaces bds with a fresh list and discards
        ' any unsaved edits.
        bds = ReadData()
        GridControl1.DataSource = bds
        GridView1.FocusedRowHandle = 0
    End Sub

    ''' <summary>
    ''' Each property setter validates its input first; rejected input shows a message box and
    ''' leaves the previous value unchanged.
    ''' </summary>
    Public Class BoundData
        ''' <summary>
        ''' The read-only auto property is backed by _SerialNumber, which only the constructor and
        ''' SetSerialNumber write.
        ''' </summary>
        Public ReadOnly Property SerialNumber As Integer
        Public Property Specification As String
            Get
                Return _specification
            End Get
            Set(value As String)
                ' The value is upper-cased before the pattern test, so "8/10a" is stored as
                ' "8/10A".
                value = value.ToUpper
                Dim b As Boolean = IsCorrectSpecification(value)
                If b = True Then
                    _specification = value
                End If
            End Set
        End Property
        Private _specification As String
        Public Property RawMaterialLength As String
            Get
                Return _rawMaterialLength
            End Get
            Set(value As String)
                Dim b As Boolean = IsCorrectFormat2(value)
                If b = True Then
                    _rawMaterialLength = value
                End If
            End Set
        End Property
        Private _rawMaterialLength As String
        ''' <summary>
        ''' When the text holds a slash, the part after the first slash is used, for example
        ''' "9000/12000" gives 12000; otherwise the whole text is converted.
        ''' </summary>
        Public ReadOnly Property LongRawMaterialLength As Integer
            Get
                If RawMaterialLength.Contains("/") Then
                    _longRawMaterialLength = CInt(RawMaterialLength.Split("/"c)(1))
                Else
                    _longRawMaterialLength = CInt(RawMaterialLength)
                End If
                Return _longRawMaterialLength
            End Get
        End Property
        Private _longRawMaterialLength As Integer
        Public Property ScrapMaterialLength As String
            Get
                Return _scrapMaterialLength
            End Get
            Set(value As String)
                ' An empty value is accepted here, as are slash-separated digit groups such as
                ' "3/5".
                Dim b As Boolean = IsCorrectFormat(value)

                If b = True Then
                    _scrapMaterialLength = value
                End If
            End Set
        End Property

        Private _scrapMaterialLength As String
        Public Sub New(serialNumber As Integer)
            _SerialNumber = serialNumber
        End Sub
        Public Sub SetSerialNumber(serialNumber As Integer)
            _SerialNumber = serialNumber
        End Sub
        Public Function Copy() As BoundData
            ' This is a shallow copy, so the clone keeps the source's serial number until
            ' RefreshData renumbers the list.
            Return CType(Me.MemberwiseClone, BoundData)
        End Function

        Private Function IsCorrectSpecification(inputValue As String) As Boolean
            ' The pattern needs one or more digit groups separated by slashes, followed by at
            ' least one letter, so a bare "8" is rejected.
            Dim reg As New Regex("^[0-9]+(/[0-9]+)*[a-zA-Z]+$")
            Dim Str As String = inputValue
            If reg.IsMatch(Str) Then
                Return True
            Else
                MsgBox("格式不正确", , "")
                Return False
            End If
        End Function
        Private Function IsCorrectFormat(inputValue As String) As Boolean
            If String.IsNullOrEmpty(inputValue) Then
                Return True
            End If
            Dim reg As New Regex("^[0-9]+(/[0-9]+)*$")
            Dim Str As String = inputValue
            If reg.IsMatch(Str) Then
                Return True
            Else
                MsgBox("格式不正确", , "")
                Return False
            End If
        End Function
        Private Function IsCorrectFormat2(inputValue As String) As Boolean
            If String.IsNullOrEmpty(inputValue) Then
                Return True
            End If
            Dim reg As New Regex("^[0-9]+$")
            Dim Str As String = inputValue
            If reg.IsMatch(Str) Then
                Return True
            Else
                MsgBox("格式不正确", , "")
                Return False
            End If
        End Function
    End Class
    Public Function ReadData() As List(Of BoundData)
        Dim Str As String = GetModifyData()
        If String.IsNullOrEmpty(Str) Then
            Str = GetDefaultData()
        End If
        ' Stripping "RawMaterialLength" also removes that text inside "ScrapMaterialLength".
        ' Trimming the trailing ';' stops the split from producing an empty final record.
        Str = Str.Replace("Specification", "").Replace("RawMaterialLength", "").TrimEnd(";"c)
        Dim stg() As String = Str.Split(";"c)

        Dim dic As Dictionary(Of String, System.Reflection.PropertyInfo) = GetProDic()
        Dim list1 As New List(Of BoundData)
        For i As Integer = 0 To stg.Length - 1
            Dim ss As String = stg(i)
            Dim s() As String = ss.Split(","c)

            ' Serial numbers start at 1 and follow record order.
            Dim bd As New BoundData(i + 1)

            For j As Integer = 0 To s.Length - 1
                Dim s1() As String = s(j).Split(":"c)
                Dim name As String = s1(0)
                Dim value As String = s1(1)
                ' The map's keys are lower-cased property names, so a field name that doesn't
                ' match one of them exactly throws.
                Dim p As System.Reflection.PropertyInfo = dic(name)
                p.SetValue(bd, value)
            Next
            list1.Add(bd)
        Next
        Return list1
    End Function
    Private Function GetModifyData() As String
        Dim ds As DataSet = SqlRebarData.Load_RebarIncomingMaterialsReport
        Dim reStr As String = String.Empty
        If ds IsNot Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                ' Only the first matching row in the first table is used. The result is empty when
                ' there is no dataset or no matching row.
                If dr("名称") = "毛料" Then
                    reStr = dr("规格范围")
                    Exit For
                End If
            Next
        End If
        Return reStr
    End Function
    Private Function GetDefaultData() As String

        ' This fallback is used only when GetModifyData returns an empty string.
        Return "Specification:6,RawMaterialLength:;Specification:8,RawMaterialLength:9000/12000;"

    End Function
    Private Sub StoreData()
        If bds Is Nothing Then Exit Sub
        Dim str As String = String.Empty
        ' Each row is written in the same field:value, comma and semicolon layout that ReadData
        ' parses. A property that is Nothing is written as empty text.
        bds.ForEach(Sub(x) str &= String.Format("Specification:{0},RawMaterialLength:{1},ScrapMaterialLength:{2};", x.Specification, x.RawMaterialLength, x.ScrapMaterialLength))
        SqlRebarData.Updata_RebarIncomingMaterialsReport("毛料", str)
    End Sub
    Private Function GetProDic() As Dictionary(Of String, PropertyInfo)
        Dim arr() As PropertyInfo = GetType(BoundData).GetProperties
        Dim dic As New Dictionary(Of String, PropertyInfo)
        For Each p As PropertyInfo In arr
            ' Dictionary.Add throws if two property names are identical after lower-casing.
            dic.Add(p.Name.ToLower, p)
        Next
        Return dic
    End Function

    Private Sub RefreshData(focusedRowHandle As Integer)
        ' Rows are renumbered from 1 after every insert, delete or copy, so serial numbers always
        ' match list order.
        For i As Integer = 0 To bds.Count - 1
            Dim bd As BoundData = bds(i)
            bd.SetSerialNumber(i + 1)
        Next

        GridControl1.RefreshDataSource()
        GridView1.ClearSelection()
        ' A handle of -1 leaves the grid with no focused or selected row.
        If focusedRowHandle <> -1 Then
            GridView1.FocusedRowHandle = focusedRowHandle
            GridView1.SelectRow(focusedRowHandle)
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' With no focused row the new row goes to the top. Otherwise it goes just after the
        ' focused row, so with row 2 focused it is inserted at index 3.
        Dim focusedRowHandle As Integer = 0
        If GridView1.FocusedRowHandle >= 0 Then
            focusedRowHandle = GridView1.FocusedRowHandle + 1
        End If
        Dim bd As New BoundData(1)
        bds.Insert(focusedRowHandle, bd)
        RefreshData(focusedRowHandle)
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim focusedRowHandle As Integer = GridView1.FocusedRowHandle
        If focusedRowHandle < 0 Then Exit Sub
        GridView1.DeleteSelectedRows()
        ' Focus moves to the previous row, so deleting row 0 passes -1 and leaves nothing focused.
        RefreshData(focusedRowHandle - 1)
    End Sub

    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        If GridView1.FocusedRowHandle < 0 Then Exit Sub
        Dim bd As BoundData = bds(GridView1.FocusedRowHandle).Copy
        ' The duplicate is appended at the end of the list rather than next to its source, and it
        ' then receives focus.
        bds.Add(bd)
        RefreshData(bds.Count - 1)
    End Sub

    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        CalculateSetting_Load(sender, e)
    End Sub

    Private Sub btnSure_Click(sender As Object, e As EventArgs) Handles btnSure.Click
        ' The rows are saved before the dialog closes. Cancel closes without saving.
        StoreData()
        Me.Close()
    End Sub
End Class
