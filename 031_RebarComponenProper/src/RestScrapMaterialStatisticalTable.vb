' Loads one stored report text from the database, parses it into rows shown in a grid, and writes
' edited rows back in the same text form. The text is records ending in semicolons, each a
' comma-separated list of Name:value pairs, possibly behind a report tag. ReadData parses it
' through the name-to-property map from GetProDic, and StoreData rebuilds it from the same fields.
' bds is shared by the grid, RefreshData and StoreData, so all three see the same list.
Imports RebarEngine

Public Class RestScrapMaterialStatisticalTable

    ''' <summary>
    ''' Nothing when the database holds no report text; StoreData then writes nothing.
    ''' </summary>
    Public bds As List(Of BoundData)
    Private Sub RestScrapMaterialStatisticalTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        bds = ReadData()
        Me.GridControl1.DataSource = bds
    End Sub

    ''' <summary>
    ''' Row serial numbers come from record position, starting at 1. Example:
    ''' "Specification:C12,Note:a;Specification:C16;" loses its trailing semicolon, splits into two
    ''' records with serials 1 and 2, and leaves every unnamed property of the second row Nothing.
    ''' </summary>
    Public Function ReadData() As List(Of BoundData)
        Dim strContent As String = GetModifyData()
        If String.IsNullOrEmpty(strContent) Then
            Return Nothing
        End If
        ' Both spellings of the tag are removed, and the trailing semicolon is trimmed so Split
        ' does not yield an empty last record.
        strContent = strContent.Replace("IncomingMaterialsReport:", "").Replace("INCOMINGMATERIALSREPORT:", "").TrimEnd(";"c)
        Dim recs As String() = strContent.Split(";"c)
        Dim props = GetProDic()
        Dim Datas As New List(Of BoundData)   '存放返回的行
        For index = 0 To recs.Length - 1
            Dim rec = recs(index)
            Dim fields = rec.Split(","c)
            Dim temp As New BoundData(index + 1)
            For i = 0 To fields.Length - 1
                Dim field As String = fields(i)
                ' Only the text between the first and second colon is kept, so a value holding a
                ' colon is cut short, and a field with no colon has no fss(1).
                Dim fss As String() = field.Split(":"c)
                Dim propName As String = fss(0)
                Dim v As String = fss(1)
                ' Names are lowercased to match GetProDic keys, so their case in the text does not
                ' matter; a name with no matching property has no key and throws.
                Dim pro = props(propName.ToLower)
                pro.SetValue(temp, v)
            Next
            Datas.Add(temp)
        Next
        Return Datas
    End Function

    ''' <summary>
    ''' Takes ModifyData from the first row whose RebarType matches 进料明细表; returns an empty string
    ''' if the dataset is Nothing or no row matches.
    ''' </summary>
    Private Function GetModifyData() As String
        Dim incomingMaterialsReport As DataSet = SqlRebarData.Load_RebarIncomingMaterialsReport()
        Dim modifyData = String.Empty
        If incomingMaterialsReport IsNot Nothing Then
            For Each row As DataRow In incomingMaterialsReport.Tables(0).Rows
                If row("RebarType") = ProductComponentName.进料明细表 Then
                    modifyData = row("ModifyData")
                    Exit For
                End If
            Next
        End If
        Return modifyData
    End Function
    ''' <summary>
    ''' Writes every field except SerialNumber, which ReadData rebuilds from position, and ends each
    ''' record with a semicolon to match the parser. A value holding a comma, colon or semicolon
    ''' would not read back the same.
    ''' </summary>
    Friend Sub StoreData()
        If bds Is Nothing Then
            Exit Sub
        End If
        Dim modifyData As String = String.Empty
        bds.ForEach(Sub(x)
                        modifyData &= $"Specification:{x.Specification},RawMaterialLength:{x.RawMaterialLength},IncomingMaterialRootNumber:{x.IncomingMaterialRootNumber},TotalWeight:{x.TotalWeight},FinishedProductUtilizationRate:{x.FinishedProductUtilizationRate},RestMaterialRate:{x.RestMaterialRate},ScrapMaterialRate:{x.ScrapMaterialRate},Note:{x.Note};"
                    End Sub)
        SqlRebarData.Updata_RebarIncomingMaterialsReport(ProductComponentName.进料明细表, modifyData)
    End Sub


    ''' <summary>
    ''' Keys are lowercased property names, so lookups ignore case; Add would throw if two
    ''' properties differed only in case, which BoundData's do not.
    ''' </summary>
    Private Function GetProDic() As Dictionary(Of String, Reflection.PropertyInfo)
        Dim pros() As Reflection.PropertyInfo = GetType(BoundData).GetProperties
        Dim dic As New Dictionary(Of String, Reflection.PropertyInfo)
        For Each item In pros
            dic.Add(item.Name.ToLower, item)
        Next
        Return dic
    End Function

    ''' <summary>
    ''' Renumbers rows 1 to n in current list order, then rebinds and refreshes the grid so added or
    ''' removed rows show correct serials.
    ''' </summary>
    Public Sub RefreshData()
        For i = 0 To bds.Count - 1
            bds(i).SetSerialNumber(i + 1)
        Next
        Me.GridControl1.DataSource = bds
        Me.GridControl1.RefreshDataSource()
    End Sub
    ''' <summary>
    ''' One grid row; every value is kept as the string read from the stored text.
    ''' </summary>
    Public Class BoundData
        Private _serialNumber As String
        Public ReadOnly Property SerialNumber() As String
            Get
                Return _serialNumber
            End Get
        End Property

        Private _specification As String '规格
        Public Property Specification As String
            Get
                Return _specification
            End Get
            Set(ByVal value As String)
                _specification = value
            End Set
        End Property

        Private _rawMaterialLength As String '原材长度
        Public Property RawMaterialLength As String
            Get
                Return _rawMaterialLength
            End Get
            Set(ByVal value As String)
                _rawMaterialLength = value
            End Set
        End Property

        Private _incomingMaterialRootNumber As String '进料根数
        Public Property IncomingMaterialRootNumber As String
            Get
                Return _incomingMaterialRootNumber
            End Get
            Set(ByVal value As String)
                _incomingMaterialRootNumber = value
            End Set
        End Property

        Private _totalWeight As String '进料总重(t)
        Public Property TotalWeight As String
            Get
                Return _totalWeight
            End Get
            Set(ByVal value As String)
                _totalWeight = value
            End Set
        End Property

        Private _finishedProductUtilizationRate As String '成品钢筋利用率(%)
        Public Property FinishedProductUtilizationRate As String
            Get
                Return _finishedProductUtilizationRate
            End Get
            Set(ByVal value As String)
                _finishedProductUtilizationRate = value
            End Set
        End Property

        Private _restMaterialRate As String '其余料利用率(%)
        Public Property RestMaterialRate As String
            Get
                Return _restMaterialRate
            End Get
            Set(ByVal value As String)
                _restMaterialRate = value
            End Set
        End Property

        Private _scrapMaterialRate As String '边角料率(%)
        Public Property ScrapMaterialRate As String
            Get
                Return _scrapMaterialRate
            End Get
            Set(ByVal value As String)
                _scrapMaterialRate = value
            End Set
        End Property

        Private _note As String '备注
        Public Property Note As String
            Get
                Return _note
            End Get
            Set(ByVal value As String)
                _note = value
            End Set
        End Property

        Public Sub New(serialNumber As Integer)
            _serialNumber = CStr(serialNumber)
        End Sub
        ''' <summary>
        ''' Takes Object and converts with CStr, so RefreshData can pass its loop counter directly.
        ''' </summary>
        Public Sub SetSerialNumber(serialNumber As Object)
            _serialNumber = CStr(serialNumber)
        End Sub

        ''' <summary>
        ''' Joins the values with spaces and leaves out Note.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return $"{SerialNumber} {Specification} {RawMaterialLength} {IncomingMaterialRootNumber} {TotalWeight} {FinishedProductUtilizationRate} {RestMaterialRate} {ScrapMaterialRate}"
        End Function
    End Class
End Class
