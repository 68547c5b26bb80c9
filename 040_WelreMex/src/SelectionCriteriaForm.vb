' A dialog for editing hanger selection rules, held as SelectionCriteriaGrdClass rows in a grid
' that is bound directly to the list passed in by the caller. The buttons add, copy, delete and
' reorder rows, and reordering swaps SequenceNumber values rather than moving list items. Two
' cells open child dialogs: the pipe-diameter text is parsed into PipeGroup items and rebuilt with
' "+", and the support specification is picked from size data read from SpecificationsSetting.xml
' at load. Apply writes the non-empty rows as XML to a separate "Modify" file, so Reset can still
' read the default file.
Imports System.IO
Imports System.Text
Imports Autodesk.Revit.DB
Imports DevExpress.XtraEditors.Repository
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Xml.Linq
Public Class SelectionCriteriaForm
    Public doc As Document
    Public xmlList As List(Of SelectionCriteriaGrdClass)
    Private _xmlSize As XElement = Nothing
    ''' <summary>
    ''' Appending "\.." to the assembly's file path steps up to its folder, so this resolves to
    ''' PropertyConfig beside the assembly; Reset reads its defaults from this file.
    ''' </summary>
    Private _imgDirectory As String = Reflection.Assembly.GetExecutingAssembly.Location & "\..\\PropertyConfig\HangersTypeSelect.xml"
    ''' <summary>
    ''' Apply writes here, never to the defaults file above, so Reset always has the original rules
    ''' to return to.
    ''' </summary>
    Private _savePath As String = Reflection.Assembly.GetExecutingAssembly.Location & "\..\\PropertyConfig\HangersTypeSelectModify.xml"
    Public Steeldatalist As List(Of String)
    Public ReadOnly Ts As Transaction
    Public Sub New(doc As Document, ByVal xmlList As List(Of SelectionCriteriaGrdClass), ByVal steeldatalist As List(Of String))

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.doc = doc
        Me.xmlList = xmlList
        Me.Steeldatalist = steeldatalist
        Ts = New Transaction(doc)
    End Sub

    Private Sub SelectionCriteriaForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The grid is bound to the caller's list itself, so row edits, adds and deletes change
        ' that list until Reset binds a new one.
        Me.GridControl1.DataSource = xmlList
        ' Cached once here and searched by GetSizeData each time a specification is chosen.
        _xmlSize = XElement.Load(IO.Path.Combine(App.RootPath, "PropertyConfig\SpecificationsSetting.xml"))
        supportTypeiCom.Items.AddRange(Me.Steeldatalist)
    End Sub

    Private Sub newBtn_Click(sender As Object, e As EventArgs) Handles newBtn.Click
        Dim data As New SelectionCriteriaGrdClass
        Dim dataList As List(Of SelectionCriteriaGrdClass) = Me.GridControl1.DataSource
        ' A new row gets the highest sequence number + 1 (1 when the list is empty), so it sorts
        ' last under the ascending sort.
        data.SequenceNumber = If(dataList.Count() = 0, 0, dataList.Max(Function(d) d.SequenceNumber)) + 1
        dataList.Add(data)
        GridControl1.RefreshDataSource()
    End Sub

    Private Sub DelBtn_Click(sender As Object, e As EventArgs) Handles DelBtn.Click
        Dim rows = SelectionCriteriaGrd.GetSelectedRows()
        If (rows.Length = 0) Then
            Exit Sub
        End If
        ' Only the first selected row is removed, even when several are selected.
        SelectionCriteriaGrd.DeleteRow(rows(0))
        GridControl1.RefreshDataSource()
    End Sub

    Private Sub CopyBtn_Click(sender As Object, e As EventArgs) Handles CopyBtn.Click
        Dim rows = SelectionCriteriaGrd.GetSelectedRows()
        If (rows.Length = 0) Then
            Exit Sub
        End If
        Dim dataList As List(Of SelectionCriteriaGrdClass) = Me.GridControl1.DataSource
        Dim data As SelectionCriteriaGrdClass = SelectionCriteriaGrd.GetRow(rows(0))
        ' A row is selected, so the list is not empty and Max is safe; the copy takes the next
        ' free number and keeps the other four fields.
        Dim data2 As SelectionCriteriaGrdClass = New SelectionCriteriaGrdClass(dataList.Max(Function(d) d.SequenceNumber) + 1, data.PipeDiameterModel, data.SupportType, data.SupportSpecification, data.SupportPipeEdgeDistance)
        dataList.Add(data2)
        GridControl1.RefreshDataSource()
    End Sub

    Private Sub ReSetBtn_Click(sender As Object, e As EventArgs) Handles ReSetBtn.Click
        Dim xmlList1 As List(Of SelectionCriteriaGrdClass) = New List(Of SelectionCriteriaGrdClass)
        ' The defaults go into a fresh list, leaving the caller's list as it was; later edits
        ' apply to the new list.
        SelectionCriteriaClass.GetDefaultXmlData(xmlList1, _imgDirectory, Nothing)
        GridControl1.DataSource = xmlList1
        GridControl1.RefreshDataSource()
    End Sub

    Private Sub UpBtn_Click(sender As Object, e As EventArgs) Handles UpBtn.Click
        Dim rows = SelectionCriteriaGrd.GetSelectedRows()
        If (rows.Length = 0) Then
            Exit Sub
        End If
        Dim data As SelectionCriteriaGrdClass = SelectionCriteriaGrd.GetRow(rows(0))
        ' The top row has nothing above it to swap with.
        If rows(0) = 0 Then
            Exit Sub
        Else
            ' The row moves up by trading SequenceNumber with the row just above it, and the
            ' refresh re-sorts the view. Example: the selected row has 7 and the one above has 5;
            ' afterwards the selected row has 5 and sorts first.
            Dim data2 As SelectionCriteriaGrdClass = SelectionCriteriaGrd.GetRow(rows(0) - 1)
            Dim sn As Integer = data.SequenceNumber
            data.SequenceNumber = data2.SequenceNumber
            data2.SequenceNumber = sn
        End If
        GridControl1.RefreshDataSource()
    End Sub

    Private Sub DownBtn_Click(sender As Object, e As EventArgs) Handles DownBtn.Click
        Dim dataList As List(Of SelectionCriteriaGrdClass) = GridControl1.DataSource
        Dim rows = SelectionCriteriaGrd.GetSelectedRows()
        If (rows.Length = 0) Then
            Exit Sub
        End If

        Dim data As SelectionCriteriaGrdClass = SelectionCriteriaGrd.GetRow(rows(0))
        ' The last row cannot move down; the list count gives the last row index.
        If (rows(0) = dataList.Count - 1) Then
            Exit Sub
        Else
            Dim data2 As SelectionCriteriaGrdClass = SelectionCriteriaGrd.GetRow(rows(0) + 1)
            Dim sn As Integer = data.SequenceNumber
            data.SequenceNumber = data2.SequenceNumber
            data2.SequenceNumber = sn
        End If
        GridControl1.RefreshDataSource()
    End Sub

    '完成
    Private Sub ApplyBtn_Click(sender As Object, e As EventArgs) Handles ApplyBtn.Click
        Dim dataList01 As List(Of SelectionCriteriaGrdClass) = Me.GridControl1.DataSource
        Dim rowList As List(Of SelectionCriteriaGrdClass) = New List(Of SelectionCriteriaGrdClass)

        '只是将界面中存在的数据保存，不保存空行
        For Each rowClassItem In dataList01
            ' Rows whose pipe diameter is Nothing or empty, such as rows just added with New and
            ' never filled in, are dropped before saving.
            If rowClassItem.PipeDiameterModel Is Nothing Then
            ElseIf rowClassItem.PipeDiameterModel = "" Then
            Else
                rowList.Add(rowClassItem)
            End If
        Next

        Dim memoryStream As MemoryStream = New MemoryStream()
        Dim sw As StreamWriter = New StreamWriter(memoryStream, System.Text.Encoding.UTF8)
        ' The serializer is built for List(Of SelectionCriteriaGrdClass), so the file holds one
        ' list element with one child per kept row.
        Dim xs As XmlSerializer = New XmlSerializer(rowList.[GetType]())
        xs.Serialize(sw, rowList)
        Dim result As String = System.Text.Encoding.UTF8.GetString(memoryStream.ToArray())
        memoryStream.Close()

        ' A write failure, such as a missing folder or a locked file, is shown in a message box
        ' instead of being thrown.
        Try
            System.IO.File.WriteAllText(_savePath, result)
            MsgBox("应用成功", MsgBoxStyle.Information, "提示")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "提示")
        End Try

    End Sub

    Private Sub diatypeBtnEdit_Click(sender As Object, e As EventArgs) Handles diatypeBtnEdit.Click
        Dim rows = SelectionCriteriaGrd.GetSelectedRows()

        ' 获取选中行的数据
        Dim data As SelectionCriteriaGrdClass = SelectionCriteriaGrd.GetRow(rows(0))
        Dim groupString As String = data.PipeDiameterModel
        ' 提取数组
        Dim groupList As List(Of PipeGroup) = NewLayoutElemSupportForm.ExtractPipeGroups(groupString)
        Dim dia_type_form As New RulesSettingForm(groupList)

        ' 显示dia_type_form并处理结果
        If dia_type_form.ShowDialog() = DialogResult.OK Then
            ' 获取用户修改后的dialist
            Dim newDiaList As List(Of PipeGroup) = dia_type_form.GridControl1.DataSource
            ' The cell is changed only on OK with a bound list; cancelling leaves the old text.
            If newDiaList IsNot Nothing Then
                ' 将用户修改后的dialist转换为适合显示在单元格中的形式
                data.PipeDiameterModel = PipeGroupsToString(newDiaList)

                ' 刷新数据并更新显示
                GridControl1.RefreshDataSource()
                SelectionCriteriaGrd.RefreshRow(rows(0))
            End If
        Else
            dia_type_form.Close()
        End If
        dia_type_form.Dispose()
    End Sub

    Public Function PipeGroupsToString(ByVal groups As List(Of PipeGroup)) As String
        Dim groupStrings As List(Of String) = New List(Of String)
        For Each group In groups
            groupStrings.Add(group.ToString())
        Next
        ' Each group's ToString is joined with "+". Example: groups giving "G1" and "G2" become
        ' "G1+G2", and an empty list gives "".
        Return String.Join("+", groupStrings)
    End Function

    '确定
    Private Sub supportCriBtnEdit_Click(sender As Object, e As EventArgs) Handles supportCriBtnEdit.Click
        Dim rows = SelectionCriteriaGrd.GetSelectedRows()
        Dim data As SelectionCriteriaGrdClass = SelectionCriteriaGrd.GetRow(rows(0))
        If data.SupportType Is Nothing Then
            Exit Sub
        End If
        Dim s = GetSizeData(_xmlSize, data.SupportType)
        Dim FormItem = New SupportSizeSettingForm(s.Item2)
        If FormItem.ShowDialog() = DialogResult.OK Then
            ' The focused row of the size dialog supplies sizeName, the same attribute GetSizeData
            ' copied from each item element.
            data.SupportSpecification = FormItem.FocusRowObj.sizeName
        End If
        FormItem.Dispose()
        GridControl1.RefreshDataSource()
    End Sub

    Private Function GetSizeData(xmlDoc As XElement, typeName As String) As (sizeString As String, sizeList As List(Of Object))
        Dim sizeList As New List(Of Object)
        ' The match is a substring test and the first hit wins. Example: a type named "AB-1"
        ' matches SupportType "AB" even if a type named exactly "AB" comes later.
        Dim typeItem = xmlDoc.Elements("type").FirstOrDefault(Function(t) t.Attribute("name").Value.Contains(typeName))
        If typeItem Is Nothing Then
            Return Nothing
        Else
            Dim defaultSizeName = typeItem.Attribute("defaultSizeName").Value
            Dim itemList = typeItem.Elements("item")
            For Each span In itemList
                ' Each item element becomes an anonymous object with six string attributes, typed
                ' as Object so the list can be handed to the size dialog.
                Dim f = CType(New With {.typeName = span.Attribute("typeName").Value, .sizeName = span.Attribute("sizeName").Value, .height = span.Attribute("height").Value, .width = span.Attribute("width").Value, .thick = span.Attribute("thick").Value, .middle = span.Attribute("middle").Value}, Object)
                sizeList.Add(f)
            Next
            ' The default size name comes back with the list, but the caller here uses only the
            ' list.
            Return (defaultSizeName, sizeList)
        End If
    End Function

    Private Sub SelectionCriteriaForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Commit is called only when the transaction is in the Started state; any other state is
        ' left unchanged.
        If Ts.GetStatus = TransactionStatus.Started Then
            Ts.Commit()
        End If
    End Sub
End Class
