' Provides a WinForms dialog for setting a fill pattern and colour for each floor offset value or
' floor name, and passes that setup to Revit through an external event. On load, the form reads
' the shared dictionary from document data storage, falling back to an XML file beside the
' assembly. It then binds the grid to one of two lists, keyed "名称" (names) or "偏移值" (offsets), and
' the radio group chooses which list is shown. Grid edits, the pick-from-view button and the
' delete, create and save buttons change that dictionary. They then set flags on m_Handler and
' call m_ExEvent.Raise, so the model work is done by FloorFilleventHandler.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Menu
Imports System.Drawing
Imports System.Xml
Imports System.Reflection
Imports ProjectXmlAndImge
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Imports System.Linq
Imports DevExpress.XtraTreeList.Nodes

Public Class FloorBanFill
    Public doc As Document
    ''' <summary>
    ''' Prefix joined to a row's Offset to build the filter name passed to the handler on delete.
    ''' For example, an offset "20" gives "楼板偏移填充# 20".
    ''' </summary>
    Private Const CommonName As String = "楼板偏移填充# "
    Public m_Handler As FloorFilleventHandler
    Public m_ExEvent As ExternalEvent

    ''' <summary>
    ''' Reads and writes the string stored under "楼板填充设置" in the document, which holds the
    ''' serialized dic.
    ''' </summary>
    Private m_data As RevitLibIxreVik.DataSaveInDataStorage

    ''' <summary>
    ''' Shared, so it outlives each form instance. Every Load replaces its contents from the
    ''' document before the grid binds to it.
    ''' </summary>
    Public Shared dic As New Dictionary(Of String, List(Of FloorClass))
    ''' <summary>
    ''' Offset of the focused row, captured when its editor is built, so a rejected edit can be
    ''' rolled back.
    ''' </summary>
    Public beforeValue As String = ""
    ''' <summary>
    ''' Snapshot of every row's Offset, taken when the edit starts and checked for duplicates after
    ''' the edit.
    ''' </summary>
    Public listOffset As New List(Of String)
    ''' <summary>
    ''' The order matters: the fill combo is filled first, then the data is loaded, then the
    ''' external event is made before any button can raise it.
    ''' </summary>
    Private Sub FloorBanFill_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_data = New RevitLibIxreVik.DataSaveInDataStorage(doc)

        Dim list As New List(Of FloorClass)
        Dim listFillstyle As New List(Of String)

        Dim fillColl As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FillPatternElement)).ToElements()
        For Each fillE As Element In fillColl
            ' Only model fill patterns are offered; patterns with any other target are skipped.
            Dim isModel As Boolean = CType(fillE, FillPatternElement).GetFillPattern().Target = FillPatternTarget.Model
            If Not isModel Then Continue For
            Dim name As String = fillE.Name
            listFillstyle.Add(name)
        Next

        listFillstyle.Sort()
        ' Appended after sorting so the no-override choice is always the last item. New rows use
        ' it as their default Fillstyle.
        listFillstyle.Add("<无替换>")
        For i As Integer = 0 To listFillstyle.Count - 1
            Me.ComboBox.Items.Add(listFillstyle(i))
        Next

        '加载数据库数据
        LoadSqlData()
        '加载数据库数据，实现字典初始化赋值
        If dic Is Nothing OrElse dic.Count = 0 Then
            loadXmlData()
        End If

        m_Handler = New FloorFilleventHandler
        m_ExEvent = ExternalEvent.Create(m_Handler)

        BanCon.DataSource = dic("偏移值")
    End Sub

    Private Sub LoadSqlData()
        ' Clearing first means a failed or empty read leaves dic empty, which triggers the XML
        ' fallback in Load.
        dic.Clear()
        Dim Str As String = m_data.GetProperValue("楼板填充设置")
        Try
            If Str <> "" Then
                dic = JsonConvert.DeserializeObject(Of Dictionary(Of String, List(Of FloorClass)))(Str)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub loadXmlData()
        Dim docX As New docConfigLib
        ' Assembly.Location is the DLL's file path, so "\.." steps up to its folder. The file is
        ' read from a PropertyConfig folder placed beside the DLL.
        Dim path As String = Assembly.GetExecutingAssembly.Location + "\..\PropertyConfig\FloorBanFill.xml"
        Dim doc As XmlDocument = docX.loadXml(path)

        Dim root As XmlNode = doc.SelectSingleNode("root")
        ' Each child element of root with a colname attribute becomes a dictionary key. Its own
        ' children become the rows of that key's list.
        For Each xe As XmlElement In root
            If xe.HasAttribute("colname") Then
                If Not dic.ContainsKey(xe.GetAttribute("colname").ToString) Then
                    dic.Add(xe.GetAttribute("colname").ToString, New List(Of FloorClass))
                End If

                For Each xe0 As XmlElement In xe.ChildNodes
                    Dim Fcl As New FloorClass
                    Fcl.Offset = xe0.GetAttribute("Offset").ToString
                    Fcl.Fillstyle = xe0.GetAttribute("Fillstyle").ToString

                    Dim Fillcolor As String = xe0.GetAttribute("Fillcolor")

                    ' A missing colour gives the default empty Color. Otherwise the text is split
                    ' as "r,g,b", for example "255,0,0", into the three FromArgb parts.
                    If Fillcolor = "" Then
                        Fcl.Fillcolor = New System.Drawing.Color
                    Else
                        Dim str As String() = Fillcolor.Split(",")
                        Fcl.Fillcolor = System.Drawing.Color.FromArgb(str(0), str(1), str(2))
                    End If

                    dic.Item(xe.GetAttribute("colname").ToString).Add(Fcl)
                Next
            End If
        Next
    End Sub

    Private Sub AddBtn_Click(sender As Object, e As EventArgs) Handles AddBtn.Click
        Dim fcl As New FloorClass
        fcl.Offset = ""
        fcl.Fillcolor = New System.Drawing.Color
        fcl.Fillstyle = "<无替换>"
        ' The grid's list is extended in place, so the row lands in the same list object dic holds
        ' for the current mode.
        Dim listClass As List(Of FloorClass) = BanCon.DataSource

        If listClass Is Nothing Then
            listClass = New List(Of FloorClass)()
        End If
        listClass.Add(fcl)
        BanCon.DataSource = listClass
        BanCon.RefreshDataSource()
        ' Focus moves to the new last row so the user can type its value at once.
        BanView.FocusedRowHandle = listClass.Count - 1
    End Sub

    Private Sub DelBtn_Click(sender As Object, e As EventArgs) Handles DelBtn.Click
        If BanView.GetFocusedRow Is Nothing Then
            MsgBox("未选中任何项", MsgBoxStyle.Information, "提示")
        Else
            Dim fcl As FloorClass = BanView.GetFocusedRow

            Dim rowIndex As Integer = BanView.FocusedRowHandle
            Dim rowCount As Integer = CType(BanCon.DataSource, List(Of FloorClass)).Count
            CType(BanCon.DataSource, List(Of FloorClass)).Remove(fcl)

            ' If the last row was removed, focus goes to the new last row. For example, with 3
            ' rows, deleting handle 2 focuses handle 1. Otherwise the handle stays the same and
            ' now points at the row that followed.
            If rowIndex = rowCount - 1 Then
                BanView.FocusedRowHandle = rowCount - 2
            Else
                BanView.FocusedRowHandle = rowIndex
            End If

            BanCon.RefreshDataSource()

            Dim floorName As String = CommonName & fcl.Offset

            ' The handler receives the document, the delete flag, the mode and the filter name.
            ' Raise then queues the work for Revit to run outside this click handler.
            m_Handler.doc = doc
            m_Handler.isDelete = True  ' 标记删除
            Select Case RadioGroup1.SelectedIndex
                Case 0
                    m_Handler.nodeName = "名称"
                Case 1
                    m_Handler.nodeName = "偏移"
            End Select

            m_Handler.fiterName = floorName
            m_ExEvent.Raise()
        End If
    End Sub

    Private Sub SaveExit_Click(sender As Object, e As EventArgs) Handles SaveExit.Click
        Dim list As New List(Of FloorClass)

        If BanCon.DataSource IsNot Nothing Then
            list = CType(BanCon.DataSource, List(Of FloorClass))
        End If

        ' The grid list is stored under the current mode's key before the save flag is raised, so
        ' the handler sees the latest rows.
        Select Case RadioGroup1.SelectedIndex
            Case 0
                If dic.ContainsKey("名称") Then
                    dic("名称") = list
                Else
                    dic.Add("名称", list)
                End If
            Case 1
                If dic.ContainsKey("偏移值") Then
                    dic("偏移值") = list
                Else
                    dic.Add("偏移值", list)
                End If
        End Select
        ' The handler receives the form itself, which gives it access to public members such as
        ' SaveSqlData and dic.
        m_Handler.pForm = Me
        m_Handler.IsSave = True
        m_ExEvent.Raise()
        Me.Close()
    End Sub

    Private Sub GetOffset_Click(sender As Object, e As EventArgs) Handles GetOffset.Click
        Dim view As Element = doc.ActiveView
        ' Only floor instances visible in the active view are read; floor types are excluded.
        Dim elists As List(Of Element) = New FilteredElementCollector(doc, view.Id).OfCategory(BuiltInCategory.OST_Floors).WhereElementIsNotElementType().ToList()
        Dim floors As List(Of ElementId) = elists.Select(Of ElementId)(Function(x) x.Id).ToList

        '获取楼板偏移值\或者名称
        Dim type As String = ""
        Select Case RadioGroup1.SelectedIndex
            Case 0
                type = "名称"
            Case 1
                type = "自标高的高度偏移"
        End Select

        '去重
        Dim listOffset As New List(Of String)

        Dim list As New List(Of FloorClass)
        If BanCon.DataSource IsNot Nothing Then
            list = CType(BanCon.DataSource, List(Of FloorClass))
            For Each item As FloorClass In BanCon.DataSource
                If Not listOffset.Contains(item.Offset) Then
                    listOffset.Add(item.Offset)
                End If
            Next
        End If

        For Each elid As ElementId In floors
            Dim floorOffsetStr As String = ""
            Dim floorE As Element = doc.GetElement(elid)

            If type = "名称" Then
                floorOffsetStr = floorE.Name
            Else
                ' The height-offset parameter is looked up by name, and its display string is
                ' used. Floors whose offset value equals zero are skipped. A floor without the
                ' parameter gives an empty string, which is added at most once.
                If floorE.GetParameters(type).Count > 0 Then
                    floorOffsetStr = floorE.GetParameters(type).Item(0).AsValueString
                    If floorOffsetStr = 0 Then
                        Continue For
                    End If
                End If
            End If

            If Not listOffset.Contains(floorOffsetStr) Then '去重
                listOffset.Add(floorOffsetStr)

                ' Picked-up values get no colour and the no-override fill style until the user
                ' edits them.
                Dim fcm As New FloorClass
                fcm.Offset = floorOffsetStr
                fcm.Fillcolor = New System.Drawing.Color
                fcm.Fillstyle = "<无替换>"
                list.Add(fcm)

            End If
        Next

        ' The collected list is bound and also written to dic, so switching modes or saving keeps
        ' these rows.
        BanCon.DataSource = list

        Select Case RadioGroup1.SelectedIndex
            Case 0
                If dic.ContainsKey("名称") Then
                    dic("名称") = list
                Else
                    dic.Add("名称", list)
                End If
            Case 1
                If dic.ContainsKey("偏移值") Then
                    dic("偏移值") = list
                Else
                    dic.Add("偏移值", list)
                End If
        End Select

        BanCon.RefreshDataSource()

    End Sub

    Private Sub BanView_KeyDown(sender As Object, e As KeyEventArgs) Handles BanView.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.AddBtn.Focus()
        End If
    End Sub

    Private Sub BanView_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles BanView.CellValueChanged
        ' The cell only changes when the column caption is the offset caption. The caption is
        ' switched to "楼板名称" in name mode, so names are never checked against this numeric
        ' pattern.
        If e.Column.Caption = "楼板偏移(mm)" Then
            Dim banClas As FloorClass = BanView.GetFocusedRow
            Dim regex As New Regex("^(\+|\-)?\d+(\.\d*)?$")  '小数
            Dim str As String = banClas.Offset

            If str = "" Then
                Exit Sub
            End If

            ' The value must be an optionally signed number with an optional decimal part, and
            ' must not equal zero. For example, "-20" passes, while "0" and "abc" are rejected and
            ' the value captured in CustomRowCellEdit is restored.
            If Not regex.IsMatch(str) OrElse str = 0 Then
                MsgBox("请输入正确格式！如：-20、20", MsgBoxStyle.Information, "提示")
                banClas.Offset = beforeValue
                Exit Sub
            End If

            If str.Contains("+") Then
                str = str.Replace("+", "")
            End If

            If Math.Abs(CDbl(str)) > 914400 Then
                MsgBox("请输入小于914400mm的值", MsgBoxStyle.Information, "提示")
                banClas.Offset = beforeValue
                Exit Sub
            Else
                ' The value is rounded to one decimal and stored back as text. For example,
                ' "+20.04" loses its sign to become "20.04", then rounds to 20 and is stored as
                ' "20". That normalized text is what the duplicate check compares.
                str = Math.Round(CDbl(str), 1)
            End If

            If listOffset.Contains(str) Then
                MsgBox("楼板偏移值重复，请重新输入！", MsgBoxStyle.Information, "提示")
                banClas.Offset = beforeValue
            Else
                banClas.Offset = str
            End If
        End If
    End Sub

    Private Sub BanView_CustomRowCellEdit(sender As Object, e As CustomRowCellEditEventArgs) Handles BanView.CustomRowCellEdit
        If e.Column.Caption = "楼板偏移(mm)" Then
            ' The old value and a snapshot of all offsets are taken here, before the edit, for
            ' CellValueChanged to use.
            Dim banClas As FloorClass = BanView.GetFocusedRow
            beforeValue = banClas.Offset

            Dim list As List(Of FloorClass) = BanCon.DataSource
            listOffset.Clear()
            For Each floorCls As FloorClass In list
                listOffset.Add(floorCls.Offset)
            Next
        End If
    End Sub

    Private Sub BanView_CustomColumnSort(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventArgs) Handles BanView.CustomColumnSort
        ' 确保事件处理程序只对特定列生效
        If e.Column IsNot Nothing AndAlso e.Value1 IsNot Nothing AndAlso e.Value2 IsNot Nothing Then

            ' 比较两个数值
            Dim value1 As String = e.Value1.ToString()
            Dim value2 As String = e.Value2.ToString()
            ' Both cells are compared as Decimal. Text that fails to parse counts as 0, and blanks
            ' or placeholders sort last whatever the sort direction.
            Dim result As Integer = Comparer(Of Decimal).Default.Compare(ConvertToDecimal(value1, e.SortOrder), ConvertToDecimal(value2, e.SortOrder))
            ' 返回比较结果
            e.Result = result
            e.Handled = True ' 表示事件已处理，不需要默认排序行为
        End If
    End Sub

    Private Function ConvertToDecimal(input As String, sortOrder As DevExpress.Data.ColumnSortOrder) As Decimal
        Dim result As Decimal = 0

        ' 根据升序或降序设定默认值
        If String.IsNullOrWhiteSpace(input) OrElse input.Equals("--") OrElse input.Equals("**") Then
            ' Blank, "--" and "**" sort last in both directions. Ascending gives them the largest
            ' Decimal and descending gives the smallest, so in ascending order 5, "", 10000 sorts as 5, 10000, "".
            result = If(sortOrder = DevExpress.Data.ColumnSortOrder.Ascending, Decimal.MaxValue, Decimal.MinValue)
        Else
            Decimal.TryParse(input, result)
        End If

        Return result
    End Function

    Private Sub MutiView_Click(sender As Object, e As EventArgs) Handles MutiView.Click
        ' Only the active view's id is sent. If the grid has no data source, the event is not
        ' raised.
        Dim list As New List(Of ElementId)
        list.Add(doc.ActiveView.Id)

        m_Handler.doc = doc  '标记创建
        m_Handler.isCreate = True
        Select Case RadioGroup1.SelectedIndex
            Case 0
                m_Handler.nodeName = "名称"
            Case 1
                m_Handler.nodeName = "偏移"
        End Select

        If BanCon.DataSource Is Nothing Then
            Exit Sub
        End If
        m_Handler.DataSoure = BanCon.DataSource
        m_Handler.listView = list
        m_ExEvent.Raise()
    End Sub

    Private Sub MutiViews_Click(sender As Object, e As EventArgs) Handles MutiViews.Click

        Dim sv As New SelectView
        Dim re As DialogResult = sv.ShowDialog()
        If re = DialogResult.OK Then
            Dim checkedNodes As List(Of TreeListNode) = sv.treeListView.GetAllCheckedNodes
            Dim list As New List(Of ElementId)
            For Each node As TreeListNode In checkedNodes
                ' Checked nodes at level 1 are skipped. The Tag of every other checked node is
                ' used as a view ElementId.
                If node.Level = 1 Then Continue For
                list.Add(node.Tag)
            Next

            m_Handler.doc = doc  '标记创建
            m_Handler.isCreate = True
            Select Case RadioGroup1.SelectedIndex
                Case 0
                    m_Handler.nodeName = "名称"
                Case 1
                    m_Handler.nodeName = "偏移"
            End Select
            m_Handler.DataSoure = BanCon.DataSource
            m_Handler.listView = list
            m_ExEvent.Raise()
        End If
    End Sub

    Public Sub SaveSqlData()
        Dim Str = ""
        If dic.Count > 0 Then
            Try
                Str = JsonConvert.SerializeObject(dic)
            Catch ex As Exception
            End Try
        End If

        ' The dictionary is written as JSON inside a transaction, and any error rolls the
        ' transaction back. An empty dic stores "", which Load treats as nothing saved.
        Dim trans As New Transaction(doc, "SaveData")
        Try
            trans.Start()
            m_data.SetPropertyValue("楼板填充设置", Str)
            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
        End Try
    End Sub

    Private Sub RadioGroup1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RadioGroup1.SelectedIndexChanged

        ' Before a switch, the outgoing list is stored under its key and then the incoming list is
        ' bound. This keeps edits in both modes within the shared dic. Index 0 shows names and
        ' index 1 shows offsets.
        Select Case RadioGroup1.SelectedIndex
            Case 0
                If dic.ContainsKey("偏移值") Then
                    dic("偏移值") = BanCon.DataSource
                Else
                    dic.Add("偏移值", BanCon.DataSource)
                End If

                If dic.ContainsKey("名称") Then
                    BanCon.DataSource = dic("名称")
                Else
                    BanCon.DataSource = Nothing
                End If

                Me.BanView.Columns(0).Caption = "楼板名称"

            Case 1
                If dic.ContainsKey("名称") Then
                    dic("名称") = BanCon.DataSource
                Else
                    dic.Add("名称", BanCon.DataSource)
                End If

                If dic.ContainsKey("偏移值") Then
                    BanCon.DataSource = dic("偏移值")
                Else
                    BanCon.DataSource = Nothing
                End If

                Me.BanView.Columns(0).Caption = "楼板偏移(mm)"

        End Select
    End Sub
End Class
