' Loads a sheet of leftover rebar material into a grid and saves it back as one delimited text
' string. ReadData fetches the stored text, or builds 20 blank rows if none is found, and parses
' it into BoundData rows. It sets each value through reflection and the property setters, so
' values are validated on load as well as on grid edits. The bds list is shared: Load fills it and
' binds it to the grid, and StoreData and InitPartColumnData act on it and do nothing while it is
' Nothing. Changes made in code reach the grid only after RefreshData.
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports RebarEngine

Public Class RestMaterialSheet

    ''' <summary>
    ''' Holds the same row objects the grid edits and StoreData writes out.
    ''' </summary>
    Public bds As List(Of BoundData)
    ''' <summary>
    ''' One grid row; a setter that rejects a value shows a message and leaves the old value in
    ''' place.
    ''' </summary>
    Public Class BoundData
        ''' <summary>
        ''' The 1-based position of the row in the parsed text; it is set only in the constructor.
        ''' </summary>
        Public ReadOnly Property SerialNumber As Integer
        Private _specification As String
        Private _restMaterialLength As String
        Private _restMaterialRootNumber As String
        Private _deductCuttingMaterialRootNumber As String
        Private _surplusRestMaterialRootNumber As String
        Private _note As String

        Public Property Specification As String
            Get
                Return _specification
            End Get
            Set(value As String)
                ' Input is upper-cased before it is checked, so "c25" is stored as "C25"; "C8"
                ' fails the pattern and is rejected.
                If String.IsNullOrEmpty(value) = False Then value = value.ToUpper()
                ' A rejected value leaves the previous value in place; the grid cell reverts to
                ' it. A blank value is accepted so a cell can be cleared.
                If String.IsNullOrEmpty(value) OrElse IsCorrectSpecification(value) = True Then
                    _specification = value
                End If

            End Set
        End Property
        Public Property RestMaterialLength As String
            Get
                Return _restMaterialLength
            End Get
            Set(value As String)
                ' Accepts an empty value or digits only. "6000" is kept, while "12.5" or "-3"
                ' raises the message and keeps the previous length.
                If IsCorrectFormat(value) = True Then
                    _restMaterialLength = value
                End If
            End Set
        End Property
        Public Property RestMaterialRootNumber As String
            Get
                Return _restMaterialRootNumber
            End Get
            Set(value As String)
                If IsCorrectFormat(value) = True Then
                    _restMaterialRootNumber = value
                End If
            End Set
        End Property
        Public Property DeductCuttingMaterialRootNumber As String
            Get
                Return _deductCuttingMaterialRootNumber
            End Get
            Set(value As String)
                _deductCuttingMaterialRootNumber = value
            End Set
        End Property
        Public Property SurplusRestMaterialRootNumber As String
            Get
                Return _surplusRestMaterialRootNumber
            End Get
            Set(value As String)
                _surplusRestMaterialRootNumber = value
            End Set
        End Property
        Public Property Note As String
            Get
                Return _note
            End Get
            Set(value As String)
                _note = value
            End Set
        End Property

        Public Sub New(serialNumber As Integer)
            Me.SerialNumber = serialNumber
        End Sub

        Private Function IsCorrectSpecification(inputValue As String) As Boolean
            ' Exactly one letter followed by exactly two digits.
            Dim reg As New Regex("^[A-Za-z]{1}[0-9]{2}$")
            If reg.IsMatch(inputValue) = True Then
                Return True
            Else
                MsgBox("输入的规格填写不合法", MsgBoxStyle.OkOnly, "提示")
                Return False
            End If
        End Function

        Private Function IsCorrectFormat(inputValue As String) As Boolean
            If String.IsNullOrEmpty(inputValue) = True Then
                Return True
            End If
            ' One or more decimal digits, with no sign or decimal point; leading zeros such as
            ' "007" pass.
            Dim reg As New Regex("^[0-9]\d*$")
            If reg.IsMatch(inputValue) = True Then
                Return True
            Else
                MsgBox("输入的规格填写不合法", MsgBoxStyle.OkOnly, "提示")
                Return False
            End If
        End Function
    End Class


    Private Sub RestMaterialSheet_Load(sender As Object, e As EventArgs) Handles Me.Load
        bds = ReadData()
        GrdRestMaterialSheet.DataSource = bds
    End Sub

    Public Function ReadData() As List(Of BoundData)
        '加载余料统计表数据
        Dim startData As String = GetModifyData()
        If String.IsNullOrEmpty(startData) Then
            '如果为空，获取默认的余料表数据
            startData = GetDefaultData()
        End If

        ' Strips the markers and trailing semicolons. An empty last segment would otherwise split
        ' into a pair with no value, and kvStr(1) would throw.
        startData = startData.Replace(DefaultData, "").Replace(ReInStr, "").TrimEnd(";")
        ' Rows are separated by ";", fields by ",", and name from value by ":". For example,
        ' "specification:C25,restmateriallength:6000;" gives row 1 with Specification C25 and
        ' length 6000.
        Dim bdStrs As String() = startData.Split(";")
        Dim props As Dictionary(Of String, PropertyInfo) = GetProDic()
        Dim bds As New List(Of BoundData)
        For index = 0 To bdStrs.Length - 1
            Dim bdStr As String = bdStrs(index)
            Dim proStrs As String() = bdStr.Split(",")
            Dim bd As New BoundData(index + 1)
            For index2 = 0 To proStrs.Length - 1
                ' A value containing ":" keeps only the text before its first colon. A field
                ' without a colon throws at the next line.
                Dim kvStr() As String = proStrs(index2).Split(":")
                Dim propName As String = kvStr(0)
                Dim propValue As String = kvStr(1)
                ' The name must be a field label or a property name in lower case, or the lookup throws.
                Dim proInfo = props(propName)
                ' SetValue runs the property setter, so a stored value that fails validation shows
                ' the message and leaves the property Nothing.
                proInfo.SetValue(bd, propValue)
            Next
            bds.Add(bd)
        Next
        Return bds
    End Function

    Private Function GetDefaultData() As String
        Dim result As String = String.Empty
        ' Twenty rows with every label present and every value empty, so the grid starts with rows
        ' numbered 1 to 20.
        For index = 1 To 20
            result = result & "规格:,余料长度:,余料根数:,圆燕尾梁扣切料根数:,剩余的余料根数:,备注:;"
        Next
        Return result
    End Function


    Private Function GetModifyData() As String
        Dim sds As DataSet = SqlRebarData.Load_RebarIncomingMaterialsReport()
        Dim data As String = String.Empty
        If sds IsNot Nothing Then
            For Each row As DataRow In sds.Tables(0).Rows
                ' Takes the first matching row only; if none matches or the dataset is Nothing,
                ' the empty result triggers the default rows.
                If row(RegName) = RestMaterialSheetName Then
                    data = row(RestMaterialSheetData)
                    Exit For
                End If
            Next
        End If
        Return data
    End Function

    Friend Sub StoreData()
        '存储余料统计表的数据
        If bds IsNot Nothing Then
            Dim data As String = String.Empty
            bds.ForEach(Sub(x)
                            ' Uses the same labels ReadData maps back. SerialNumber is not
                            ' written, because it is reassigned from row position on reload.
                            data &= $"规格:{x.Specification},余料长度:{x.RestMaterialLength},余料根数:{x.RestMaterialRootNumber},圆燕尾梁扣切料根数:{x.DeductCuttingMaterialRootNumber},剩余的余料根数:{x.SurplusRestMaterialRootNumber},备注:{x.Note};"
                        End Sub)
            ' Saved under the same name that GetModifyData searches for.
            SqlRebarData.Updata_RebarIncomingMaterialsReport(RestMaterialSheetName, data)
        End If
    End Sub

    ''' <summary>
    ''' 获取属性名称和属性的对应关系
    ''' </summary>
    Private Function GetProDic() As Dictionary(Of String, PropertyInfo)
        Dim propInfos() As PropertyInfo = GetType(BoundData).GetProperties
        Dim dic As New Dictionary(Of String, PropertyInfo)
        For Each proInfo As PropertyInfo In propInfos
            ' Lower-cased property names are keys too, so stored text may use either these or the
            ' labels below.
            dic.Add(proInfo.Name.ToLower, proInfo)
        Next
        ' Field labels used in the stored text.
        dic.Add("规格", dic("specification"))
        dic.Add("余料长度", dic("restmateriallength"))
        dic.Add("余料根数", dic("restmaterialrootnumber"))
        dic.Add("圆燕尾梁扣切料根数", dic("deductcuttingmaterialrootnumber"))
        ' Two labels lead to the same property, so both forms parse; StoreData writes only the
        ' longer one.
        dic.Add("扣切料根数", dic("deductcuttingmaterialrootnumber"))
        dic.Add("剩余的余料根数", dic("surplusrestmaterialrootnumber"))
        dic.Add("备注", dic("note"))
        Return dic
    End Function

    Public Sub InitPartColumnData()
        If bds IsNot Nothing Then
            For index = 0 To bds.Count - 1
                ' Clears these two columns in every row; the grid shows the change only after
                ' RefreshData.
                bds(index).DeductCuttingMaterialRootNumber = String.Empty
                bds(index).SurplusRestMaterialRootNumber = String.Empty
            Next
        End If
    End Sub

    Public Sub RefreshData()
        GrdRestMaterialSheet.RefreshDataSource()
    End Sub

End Class
