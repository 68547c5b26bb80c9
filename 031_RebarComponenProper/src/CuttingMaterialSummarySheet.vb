' Keeps a grid of rebar cutting-material rows that round-trip through one text value in the rebar
' database. On load, ReadData fetches that text, or placeholder text when none is stored, splits
' it into BoundData rows and binds them to the grid. StoreData flattens the rows back into the
' same ";"/"," layout and writes them under the same drawing-number key. Every method shares the
' bds list: SortData and InitPartColumnData change or replace it, so RefreshData must follow them
' for the grid to show the change. TransformSpecificationDic and GetSpecifiedSpecificationDatas
' group the complete rows by grade for callers.
Imports System.Text.RegularExpressions

Public Class CuttingMaterialSummarySheet
    ''' <summary>
    ''' The list every method reads or rewrites; it is Nothing until the Load handler fills it,
    ''' which is why the other methods check for Nothing first.
    ''' </summary>
    Public bds As List(Of BoundData)
    Private Sub CuttingMaterialSummarySheet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        bds = ReadData()
        grdCuttingMaterialSummarySheet.DataSource = bds
    End Sub
    ''' <summary>
    ''' Positional names for bare fields, in the order StoreData writes them; each is a lower-cased
    ''' BoundData property name, so the map from GetProDic can resolve it.
    ''' </summary>
    Private Shared ReadOnly StoredFields() As String = {"specification", "cuttingmateriallength", "cuttingmaterialrootnumber", "restmaterialrootnumber", "actualamount", "calculation"}
    ''' <summary>
    ''' Parses the stored text into rows: terms are separated by ";", fields by ",", and each field
    ''' is "name:value", or a bare value named by its position (StoredFields). The name is looked up
    ''' in the lower-cased property map, so an unknown name throws KeyNotFoundException. Serial
    ''' numbers come from term position, starting at 1.
    ''' </summary>
    Public Function ReadData() As List(Of BoundData)
        Dim data As String = GetModifyData()
        If String.IsNullOrEmpty(data) Then
            data = GetDefaultData()
        End If
        ' Strips the placeholder tokens so the default text leaves no fields. Traced: each of the
        ' 20 default terms loses its last token with ";" and then five tokens with ",", leaving an
        ' empty string; Split turns that into one empty term, so the result is one blank row
        ' numbered 1.
        data = data.Replace("样例;", "").Replace("样例,", "").TrimEnd(";"c)

        ' The trailing ";" was trimmed above so the last separator adds no extra row; an empty
        ' term in the middle still yields a row whose fields all stay Nothing.
        Dim terms() = data.Split(";"c)
        Dim properDic As Dictionary(Of String, System.Reflection.PropertyInfo) = GetProDic()
        Dim bds As New List(Of BoundData)
        For n = 0 To terms.Length - 1
            Dim term As String = terms(n)
            Dim pts() = term.Split(","c)
            Dim bd As New BoundData(n + 1)
            For i = 0 To pts.Length - 1
                Dim pt As String = pts(i)
                If String.IsNullOrEmpty(pt) Then Continue For
                Dim dts() = pt.Split(":"c)
                ' StoreData writes the fields in column order, without their names.
                If dts.Length < 2 Then dts = New String() {StoredFields(i), pt}
                Dim pn As String = dts(0)
                Dim v As String = dts(1)
                ' Stored names must already be lower-case, because the map keys are lower-cased
                ' and the default dictionary lookup is case-sensitive.
                Dim property1 As System.Reflection.PropertyInfo = properDic(pn)
                ' Goes through the property setter, so a specification read here is upper-cased
                ' like any other assignment.
                property1.SetValue(bd, v)
            Next
            bds.Add(bd)
        Next
        Return bds
    End Function
    ''' <summary>
    ''' Builds 20 terms of six placeholder fields, matching the six-column layout that ReadData
    ''' strips.
    ''' </summary>
    Private Function GetDefaultData() As String
        Dim data As String = String.Empty
        For n = 1 To 20
            data += "样例,样例,样例,样例,样例,样例;"
        Next
        Return data
    End Function
    ''' <summary>
    ''' Returns Material_size from the first row of the report's first table whose Drawing_Number
    ''' equals the fixed key, or an empty string when the data set is Nothing or no row matches.
    ''' </summary>
    Private Function GetModifyData() As String
        Dim ds As DataSet = RebarEngine.SqlRebarData.Load_RebarIncomingMaterialsReport()
        Dim data As String = String.Empty
        If ds IsNot Nothing Then
            For Each dr As DataRow In ds.Tables(0).Rows
                If dr("Drawing_Number") = "备注钢筋来料表" Then
                    data = dr("Material_size")
                    Exit For
                End If
            Next
        End If
        Return data
    End Function
    ''' <summary>
    ''' Writes every row as six comma-separated values ended by ";", without field names, which
    ''' ReadData reads back by position. Nothing values become empty fields and are skipped again on
    ''' reading. SerialNumber is not written because ReadData numbers rows by their order.
    ''' </summary>
    Friend Sub StoreData()
        If bds IsNot Nothing Then
            Dim data As String = String.Empty
            bds.ForEach(Sub(x) data += $"{x.Specification},{x.CuttingMaterialLength},{x.CuttingMaterialRootNumber},{x.RestMaterialRootNumber},{x.ActualAmount},{x.Calculation};")
            RebarEngine.SqlRebarData.Updata_RebarIncomingMaterialsReport("备注钢筋来料表", data)
        End If
    End Sub
    ''' <summary>
    ''' The map covers every public property, keyed by lower-cased name, so a stored field name can
    ''' be turned into a property to set.
    ''' </summary>
    Private Function GetProDic() As Dictionary(Of String, System.Reflection.PropertyInfo)
        Dim pros As System.Reflection.PropertyInfo() = GetType(BoundData).GetProperties()
        Dim proDic As New Dictionary(Of String, System.Reflection.PropertyInfo)  '名称小写->属性

        For Each p In pros
            proDic.Add(p.Name.ToLower, p)
        Next
        Return proDic
    End Function
    ''' <summary>
    ''' Clears the leftover and actual quantity columns on every row and keeps the rest; the grid
    ''' shows this only after RefreshData.
    ''' </summary>
    Public Sub InitPartColumnData()
        If bds IsNot Nothing Then
            For n = 0 To bds.Count - 1
                bds(n).RestMaterialRootNumber = String.Empty
                bds(n).ActualAmount = String.Empty
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds bds with rows grouped by grade, groups ordered by the number in the grade and rows
    ''' ordered by length, then renumbers serials from 1. Because it assigns a new list, the grid
    ''' keeps the old one until RefreshData.
    ''' </summary>
    Public Sub SortData()
        If bds IsNot Nothing Then

            Dim speCollect As New List(Of SpecificationData)
            For m = 0 To bds.Count - 1
                Dim bd = bds(m)
                ' Groups on exact Specification text, with groups in first-seen order; the flag
                ' records whether an existing group took the row.
                Dim update As Boolean = False   '更新标志
                speCollect.ForEach(Sub(x)
                                       If x.Specification = bd.Specification Then
                                           x.Data.Add(bd)
                                           update = True
                                       End If
                                   End Sub)
                If update = False Then
                    Dim sd As New SpecificationData
                    sd.Specification = bd.Specification
                    sd.Data = New List(Of BoundData) From {bd}
                    speCollect.Add(sd)
                End If
            Next

            ' The grade key is the first run of digits. Traced: "C25", "C12" and an empty grade
            ' give 25, 12 and Integer.MaxValue, so the order becomes C12, C25, then the empty
            ' grade.
            Dim reg As New Regex("\d+")
            '排序材料按照规格
            For n = 0 To speCollect.Count - 2
                Dim sd1 = speCollect(n)
                Dim va1 As Integer = Integer.MaxValue
                If Not String.IsNullOrEmpty(sd1.Specification) Then
                    va1 = reg.Match(sd1.Specification).Value
                End If

                For i = n + 1 To speCollect.Count - 1
                    Dim sd2 = speCollect(i)
                    Dim va2 As Integer = Integer.MaxValue
                    If Not String.IsNullOrEmpty(sd2.Specification) Then
                        va2 = reg.Match(sd2.Specification).Value
                    End If
                    ' Swapping the smaller group into slot n and carrying its value in va1 leaves
                    ' slot n holding the smallest key of the remaining groups.
                    If va1 > va2 Then
                        Dim tp = speCollect(n)
                        speCollect(n) = speCollect(i)
                        speCollect(i) = tp
                        va1 = va2
                    End If
                Next
            Next
            '排序材料按照长度
            Dim result As New List(Of BoundData)
            For Each sd In speCollect
                Dim data = sd.Data
                ' Within one grade, orders rows by CuttingMaterialLength from greatest to least
                ' using numeric comparison. b1 is refreshed after each swap.
                For n = 0 To data.Count - 1 - 1
                    Dim b1 = data(n)
                    For i = n + 1 To data.Count - 1
                        Dim b2 = data(i)
                        If Val(b1.CuttingMaterialLength) < Val(b2.CuttingMaterialLength) Then
                            Dim t = data(n)
                            data(n) = data(i)
                            data(i) = t
                            b1 = data(n)
                        End If
                    Next
                Next
                result.AddRange(data)
            Next

            ' Serials follow the new order, so a row's number can change on each sort.
            For n = 0 To result.Count - 1
                result(n).SetSerialNumber(n + 1)
            Next
            bds = result

        End If
    End Sub
    Public Sub RefreshData()
        grdCuttingMaterialSummarySheet.DataSource = bds
        grdCuttingMaterialSummarySheet.RefreshDataSource()
    End Sub

#Region "材料求和表对接清单"

    Public Class BoundData

        ''' <summary>
        ''' Set only by the constructor and SetSerialNumber, because the property has no setter.
        ''' </summary>
        Public ReadOnly Property SerialNumber As Int32
            Get
                Return _serialNumber
            End Get

        End Property
        Public Property Specification As String
            Get
                Return _specification
            End Get
            Set(value As String)
                ' Upper-casing every assignment makes the grouping in SortData and the keys in
                ' TransformSpecificationDic ignore case, but lookups must pass upper-case text.
                value = value.ToUpper
                _specification = value
            End Set
        End Property
        Public Property CuttingMaterialLength As String
            Get
                Return _cuttingMaterialLength
            End Get
            Set(value As String)
                _cuttingMaterialLength = value
            End Set
        End Property
        Public Property CuttingMaterialRootNumber As String
            Get
                Return _cuttingMaterialRootNumber
            End Get
            Set(value As String)
                _cuttingMaterialRootNumber = value
            End Set
        End Property
        Public Property RestMaterialRootNumber As String
            Get
                Return _restMaterialRootNumber
            End Get
            Set(value As String)
                _restMaterialRootNumber = value
            End Set
        End Property
        Public Property ActualAmount As String
            Get
                Return _actualAmount
            End Get
            Set(value As String)
                _actualAmount = value
            End Set
        End Property
        Public Property Calculation As String
            Get
                Return _calculation
            End Get
            Set(value As String)
                _calculation = value
            End Set
        End Property

        Private _serialNumber As Int32
        Private _specification As String
        Private _cuttingMaterialLength As String
        Private _cuttingMaterialRootNumber As String
        Private _restMaterialRootNumber As String
        Private _actualAmount As String
        Private _calculation As String

        Public Sub New(serialNumber As Int32)
            _serialNumber = serialNumber
        End Sub
        Friend Sub SetSerialNumber(serialNumber As Int32)
            _serialNumber = serialNumber
        End Sub
        ''' <summary>
        ''' A shallow copy; the fields are only Int32 and String, so the copy shares no state that
        ''' can change under it.
        ''' </summary>
        Public Function Copy() As BoundData
            Return Me.MemberwiseClone
        End Function
        ''' <summary>
        ''' Calculation is left out of this text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("序号:{0},牌号规格:{1},原材长定尺:{2},取材根数:{3},余材根数:{4},实际量:{5}", SerialNumber, Specification, CuttingMaterialLength, CuttingMaterialRootNumber, RestMaterialRootNumber, ActualAmount)
        End Function

    End Class
    ''' <summary>
    ''' Holds one grade and its rows while SortData groups and orders them.
    ''' </summary>
    Private Class SpecificationData
        Public Property Specification As String
            Get
                Return _specification
            End Get
            Set(value As String)
                _specification = value
            End Set
        End Property
        Public Property Data As List(Of BoundData)
            Get
                Return _data
            End Get
            Set(value As List(Of BoundData))
                _data = value
            End Set
        End Property
        Private _specification As String
        Private _data As List(Of BoundData)
    End Class

#End Region


    ''' <summary>
    ''' Rebuilds the grouping on every call and returns the list for an exact, upper-case grade, or
    ''' Nothing when bds is Nothing or the grade has no complete row.
    ''' </summary>
    Public Function GetSpecifiedSpecificationDatas(specification As String) As List(Of BoundData)
        Dim iniDic As Dictionary(Of String, List(Of BoundData)) = TransformSpecificationDic()

        If iniDic Is Nothing Then Return Nothing

        If iniDic.ContainsKey(specification) Then
            Return iniDic(specification)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Keeps only rows with grade, length and root count all set, grouped by grade in bds order.
    ''' Returns Nothing only when bds is Nothing; otherwise the map may be empty.
    ''' </summary>
    Public Function TransformSpecificationDic() As Dictionary(Of String, List(Of BoundData))
        If bds Is Nothing Then Return Nothing

        Dim usefulDic As New Dictionary(Of String, List(Of BoundData))
        For Each cd In bds
            If String.IsNullOrEmpty(cd.Specification) OrElse String.IsNullOrEmpty(cd.CuttingMaterialLength) Then Continue For
            If String.IsNullOrEmpty(cd.CuttingMaterialRootNumber) Then Continue For

            If usefulDic.ContainsKey(cd.Specification) Then
                usefulDic(cd.Specification).Add(cd)
            Else
                usefulDic.Add(cd.Specification, New List(Of BoundData) From {cd})
            End If
        Next
        Return usefulDic
    End Function
End Class
