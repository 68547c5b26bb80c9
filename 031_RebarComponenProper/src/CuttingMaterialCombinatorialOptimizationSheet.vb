''' <summary>
''' Loads the rows of the cutting-combination grid from one text record in the rebar
''' incoming-materials report and writes edits back to that record. ReadData gets the record through
''' GetModifyData and strips its key and markers. It splits the text into ";"-separated
''' "{name:value,...}" entries and fills each BoundData by reflection, using GetProDic's map of
''' lowercase property names. StoreData rebuilds the same format from bds, so the reader and the
''' writer must stay in step. RefreshData renumbers the rows after bds changes and rebinds the grid.
''' </summary>
Public Class CuttingMaterialCombinatorialOptimizationSheet
    ''' <summary>
    ''' Stays Nothing when no record is found, and StoreData then writes nothing.
    ''' </summary>
    Public bds As List(Of BoundData)
    Private Sub CuttingMaterialCombinatorialOptimizationSheet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        bds = ReadData()
        GridControl1.DataSource = bds
    End Sub

    Public Class BoundData
        ''' <summary>
        ''' Comes from the row's position rather than from the stored text, and StoreData does not
        ''' write it.
        ''' </summary>
        Public ReadOnly Property SerialNumber As Integer
            Get
                Return _serialNumber
            End Get
        End Property
        Public Property Specification As String
        Public Property RawMaterialLength As String
        Public Property RootNumber As String
        Public Property CuttingMaterialCombination As String
        Public Property RestMaterialLength As String
        Public Property ScrapMaterialLength As String
        Public Property Note As String

        Public Property CuttingMaterialCombinationLength As Integer
        Public Property TotalRowSpecificationNumber As String
        Public Sub New(ByVal serialNumber As Integer)
            _serialNumber = serialNumber
        End Sub
        Public Sub SetSerialNumber(ByVal serialNumber As Integer)
            _serialNumber = serialNumber
        End Sub
        Private _serialNumber As Integer
        ''' <summary>
        ''' Shallow copy, but the members are integers and immutable strings, so the copy does not
        ''' share mutable state with the source.
        ''' </summary>
        Public Function Copy() As BoundData
            Return Me.MemberwiseClone
        End Function

        Public Overrides Function ToString() As String
            Return String.Format("序号:{0},规格:{1}, 原材料长度:{2}, 根数:{3}, 切料组合:{4}", SerialNumber, Specification, RawMaterialLength, RootNumber, CuttingMaterialCombination)
        End Function

    End Class
    Public Function ReadData() As List(Of BoundData)
        Dim modifyData As String = GetModifyData()
        If String.IsNullOrEmpty(modifyData) Then Return Nothing
        ' For example, "CuttingMaterialCombinatorial:{Specification:A};{Specification:B};" becomes
        ' "{Specification:A};{Specification:B}", which splits into two entries.
        modifyData = modifyData.Replace("CuttingMaterialCombinatorial:", "").Replace("@@@", "").TrimEnd(";"c)
        Dim vs() As String = modifyData.Split(";"c)
        Dim dic As Dictionary(Of String, System.Reflection.PropertyInfo) = GetProDic()
        Dim bds As New List(Of BoundData)
        For i = 0 To vs.Length - 1
            ' Only the outer braces are trimmed, so a comma inside a value would split it into a
            ' separate field.
            Dim value As String = vs(i).Trim("{"c, "}"c)
            Dim infos() As String = value.Split(","c)
            ' Serial numbers start at 1 and follow the stored order.
            Dim bd As BoundData = New BoundData(i + 1)
            For s = 0 To infos.Length - 1
                ' Each field must be "name:value". Only text up to a second colon is kept, and the
                ' lowercased name must equal a lowercased property name exactly, or Item throws.
                Dim v() As String = infos(s).Split(":"c)
                Dim key As String = v(0).ToLower
                Dim v2 = v(1)
                Dim info As System.Reflection.PropertyInfo = dic.Item(key)
                info.SetValue(bd, v2)
            Next
            bds.Add(bd)
        Next
        Return bds
    End Function
    Private Function GetModifyData() As String
        ' Takes the first row whose item equals the key. The result is empty if the dataset is
        ' Nothing or no row matches, and ReadData then returns Nothing.
        Dim dt As DataSet = RebarEngine.SqlRebarData.Load_RebarIncomingMaterialsReport()
        Dim modifyData As String = String.Empty
        If dt IsNot Nothing Then
            For Each dr As DataRow In dt.Tables(0).Rows
                If dr("XistWinformItem") = "CuttingMaterialCombinatorial:" Then
                    modifyData = dr("XistWinformData")
                    Exit For
                End If
            Next
        End If
        Return modifyData
    End Function
    Friend Sub StoreData()
        If bds IsNot Nothing Then
            Dim modifyData As String = String.Empty
            bds.ForEach(Sub(x As BoundData)
                            ' The doubled braces produce literal "{" and "}". Every entry ends
                            ' with ";", and ReadData's TrimEnd removes the last one.
                            modifyData &= String.Format("{{Specification:{0},RawMaterialLength:{1},RootNumber:{2},CuttingMaterialCombination:{3},RestMaterialLength:{4},ScrapMaterialLength:{5},Note:{6}}};", x.Specification, x.RawMaterialLength, x.RootNumber, x.CuttingMaterialCombination, x.RestMaterialLength, x.ScrapMaterialLength, x.Note)
                        End Sub
                        )
            ' Saved under the same key that GetModifyData searches for.
            RebarEngine.SqlRebarData.Updata_RebarIncomingMaterialsReport("CuttingMaterialCombinatorial:", modifyData)
        End If
    End Sub
    Private Function GetProDic() As Dictionary(Of String, System.Reflection.PropertyInfo)
        Dim props As System.Reflection.PropertyInfo() = GetType(BoundData).GetProperties
        Dim dic As New Dictionary(Of String, System.Reflection.PropertyInfo)
        For Each p In props
            ' Lowercased keys make ReadData's lookups case-insensitive.
            dic.Add(p.Name.ToLower, p)
        Next
        Return dic
    End Function

    Public Sub RefreshData()
        For i = 0 To bds.Count - 1
            Dim x As BoundData = bds.Item(i)
            ' Renumbers the rows from 1 after they are added, removed or reordered, before the
            ' grid is rebound and refreshed.
            x.SetSerialNumber(i + 1)
        Next
        Me.GridControl1.DataSource = bds
        Me.GridControl1.RefreshDataSource()
    End Sub
End Class
