' Builds a preview grid of duct lines recognised from CAD layers and turns them into Revit ducts.
' Init fills the type dictionaries, the default floor offset and the first row; SetTableData
' merges the remaining lines into rows keyed by layer name, layer colour, width and height,
' keeping a count and a comma list of line Ids per row. The user sets system type, duct type and
' offset per row or in batch, and SaveData and GetChangeData carry those choices through the
' parent DuctChangeForm across going back and returning. ChangeModel writes each row's choices
' onto its DuctLineClass objects, creates the ducts inside one reused Transaction, removes
' intersecting instances, connects the ducts, optionally adds revision clouds and adjusts the view
' plan. The CellValueChanged handler is detached whenever code fills the grid, so only user edits
' are validated.
Imports Autodesk.Revit.DB.Mechanical
Imports CadLib
Imports AZFMRevit
Imports Autodesk.Revit.DB
Imports RebarChange
Imports Autodesk.Revit.UI
Imports AZFMLib
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports FuncIxreVik
Imports RevitFloorLineAndBeam
Imports AzRevitBase
Imports LockClassGJ
Imports RevitLibIxreVik
Public Class DuctChangePreviewFrm
    Implements IModelChangeUpdata
    ''' <summary>
    ''' Recognised lines behind the grid; ChangeModel finds each one by Id from the comma list in a
    ''' row's id cell and writes that row's types and offset back onto it.
    ''' </summary>
    Dim DuctLineList As New List(Of DuctLineClass)
    '系统类型字典
    Dim systemsTypeDic As New Dictionary(Of String, ElementId)
    '风管类型字典
    Dim ductDic As New Dictionary(Of String, ElementId)


    '当前楼层下一层楼层偏移量
    Dim offsetValue As Double
    '最大矩形长度
    Dim maxLength As Double
    ''' <summary>
    ''' One of 底部对齐, 顶部对齐 or 中心对齐; it decides how a row offset becomes the duct centre elevation in
    ''' ChangeModel and which alignment code RecognitionDuct passes to AddParameter3.
    ''' </summary>
    Dim Aligning As String
    ''' <summary>
    ''' When True, ChangeModel draws revision clouds around the created ducts, limited by maxLength.
    ''' </summary>
    Dim isRedCloud As Boolean
    ''' <summary>
    ''' Parent form, shown again on Back or after conversion; holds changeDataList, isPickBox,
    ''' isNewForm and isClose used here.
    ''' </summary>
    Dim form As DuctChangeForm
    '是否需要关闭
    Dim isFormClose As Boolean = True
    ''' <summary>
    ''' Returns early on an empty list or when rows already exist, so ClearDataGridView must run
    ''' before the grid can be rebuilt; only DuctLineList(0) gets a row here and SetTableData adds
    ''' the rest.
    ''' </summary>
    Public Sub Init(ByVal DuctLineList As List(Of DuctLineClass), ByVal form As DuctChangeForm, _
                    ByVal MaxLen As Double, ByVal Aligning As String, ByVal isRedCloud As Boolean)
        Me.form = form
        Me.maxLength = MaxLen
        Me.Aligning = Aligning
        Me.DuctLineList = DuctLineList
        Me.isRedCloud = isRedCloud

        If DuctLineList.Count = 0 Then
            Exit Sub
        End If
        If dgvChange.Rows IsNot Nothing AndAlso dgvChange.Rows.Count > 0 Then
            Exit Sub
        End If
        Dim collector As FilteredElementCollector = New FilteredElementCollector(m_doc)
        collector.OfClass(GetType(MechanicalSystemType))


        Dim systemslist As List(Of Element) = collector.ToList
        ' The first mechanical system type becomes the default shown in unset system-type cells;
        ' First throws when the document has none.
        Dim defaultsystemType As MechanicalSystemType = TryCast(collector.ToList.First, MechanicalSystemType)
        Dim collectorDuct As FilteredElementCollector = New FilteredElementCollector(m_doc)
        collectorDuct.OfClass(GetType(DuctType))
        Dim extList As New List(Of DuctType)
        For Each ductType As DuctType In collectorDuct
            ' Only duct types of the 矩形风管 family are offered in the duct-type column.
            If ductType.FamilyName = "矩形风管" Then
                extList.Add(ductType)
            End If
        Next
        ' The default duct type is the first whose name contains CX, else the first in the list,
        ' which throws if no 矩形风管 type exists.
        Dim defaultductType As DuctType = extList.Where(Function(x) x.Name.Contains("CX")).FirstOrDefault
        Dim defaultductType2 As DuctType = Nothing
        If defaultductType IsNot Nothing Then
            defaultductType2 = defaultductType
        Else
            defaultductType2 = extList.First
        End If
        Dim tempLevel As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If tempLevel Is Nothing Then Exit Sub
        Dim upTempLevel As Level = RevitCPUClass.GetNextFloorLevel(m_doc, tempLevel)
        ' offsetValue is in feet above the current level: the next level's height minus 500 mm.
        ' Levels 3000 mm apart give 9.8425 − 1.6404 = 8.2021 ft, shown as CInt(8.2021 × 304.8) =
        ' 2500. With no next level or zero spacing the fallback 9.84251968503937 ft is shown as
        ' 3000.
        If upTempLevel Is Nothing Then
            offsetValue = 9.84251968503937
        Else
            If (upTempLevel.Elevation - tempLevel.Elevation) = 0 Then
                offsetValue = 9.84251968503937
            Else
                offsetValue = (upTempLevel.Elevation - tempLevel.Elevation) - 500 / 304.8
            End If
        End If
        systemsTypeDic = New Dictionary(Of String, ElementId)
        For Each elm As Element In systemslist
            ' Dictionary.Add throws if two system types share a name; duct types below instead
            ' keep the first Id for a repeated name.
            systemsTypeDic.Add(elm.Name, elm.Id)
        Next
        ductDic = New Dictionary(Of String, ElementId)
        For Each ductType As DuctType In extList
            If ductDic.ContainsKey(ductType.Name) Then

            Else
                ductDic.Add(ductType.Name, ductType.Id)
            End If
        Next

        '取消监视更改事件
        RemoveHandler dgvChange.CellValueChanged, AddressOf dgvChange_CellValueChanged
        '插入
        Dim index As Integer = 0
        Dim _index As Integer = 1
        Dim ductLineClass As DuctLineClass = DuctLineList(0)
        Dim isTrue As Boolean = False

        If dgvChange.Rows Is Nothing OrElse dgvChange.Rows.Count = 0 Then
            dgvChange.Rows.Insert(index)
            '插入图层名称
            Dim _index1 As Integer = ductLineClass.LayerName.IndexOf("-")
            ' IndexOf returns −1 when the name has no '-', so Substring(0) keeps the whole name;
            ' otherwise only the text after the first '-' is shown, e.g. 'A-B' becomes 'B'.
            dgvChange.Rows(index).Cells("layername").Value = ductLineClass.LayerName.Substring(_index1 + 1)
            '图层颜色
            dgvChange.Rows(index).Cells("layercolor").Tag = ductLineClass.LayerColor
            ' The colour object in Tag is used for matching and sorting; the back colour displays
            ' it, and CellPainting keeps that colour visible on selected rows.
            Dim layerColorCell As DataGridViewTextBoxCell = dgvChange.Rows(index).Cells(2)
            layerColorCell.Style.BackColor = System.Drawing.Color.FromArgb(CType(ductLineClass.LayerColor.Red, Integer), CType(ductLineClass.LayerColor.Green, Integer), CType(ductLineClass.LayerColor.Blue, Integer))
            '系统类型
            Dim systemtype As DataGridViewComboBoxColumn = dgvChange.Columns("systemtype")
            systemtype.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
            For Each key As String In systemsTypeDic.Keys
                systemtype.Items.Add(key)
            Next
            ' NullValue is what an unchosen combo cell displays and returns as FormattedValue, so
            ' ChangeModel, SaveData and the batch dialog read this default when the user picks
            ' nothing.
            systemtype.DefaultCellStyle.NullValue = defaultsystemType.Name
            '风管类型
            Dim linetype As DataGridViewComboBoxColumn = dgvChange.Columns("linetype")
            linetype.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
            For Each key As String In ductDic.Keys
                linetype.Items.Add(key)
            Next
            linetype.DefaultCellStyle.NullValue = defaultductType2.Name
            '楼层偏移量
            dgvChange.Rows(index).Cells("offset").Value = CInt(offsetValue * 304.8)
            '管段数量 
            dgvChange.Rows(index).Cells("ductnumber").Value = _index
            '识别物体Id 
            dgvChange.Rows(index).Cells("ductid").Value = ductLineClass.Id
            '宽度
            dgvChange.Rows(index).Cells("cwidth").Value = ductLineClass.Width
            '高度
            dgvChange.Rows(index).Cells("cheight").Value = ductLineClass.Height
            '累加数量 
            _index = _index + 1

        End If
        ' Re-attached only after filling, so values set by code skip the offset validation.
        AddHandler dgvChange.CellValueChanged, AddressOf dgvChange_CellValueChanged
    End Sub
    ''' <summary>
    ''' Merges lines into rows. With isAdd False it starts at 1, skipping DuctLineList(0), which
    ''' Init already placed in a row; with True it starts at 0. A line joins the first row with the
    ''' same layer name, layer colour (Equals on the Tag), width and height; otherwise a new row is
    ''' appended with count 1.
    ''' </summary>
    Public Sub SetTableData(ByVal isAdd As Boolean)
        If DuctLineList.Count = 0 Then
            Exit Sub
        End If
        '取消监视更改事件
        RemoveHandler dgvChange.CellValueChanged, AddressOf dgvChange_CellValueChanged
        Dim index As Integer = 0
        If isAdd Then
            index = 0
        Else
            index = 1
        End If
        For i As Integer = index To DuctLineList.Count - 1
            Dim ductLineClass As DuctLineClass = DuctLineList(i)
            Dim isTrue As Boolean = False
            Dim i1 As Integer = 0
            Dim aRow As Integer = dgvChange.RowCount

            Dim _index1 As Integer = ductLineClass.LayerName.IndexOf("-")
            Dim layername As String = ductLineClass.LayerName.Substring(_index1 + 1)
            '图层颜色
            For i2 As Integer = 0 To dgvChange.RowCount - 1
                ' i1 counts rows passed before the match, so after the loop it is the matching row
                ' index.
                If layername = dgvChange.Rows(i2).Cells("layername").Value.ToString Then
                    '图层颜色
                    If ductLineClass.LayerColor.Equals(dgvChange.Rows(i2).Cells("layercolor").Tag) Then
                        If ductLineClass.Width = CDbl(dgvChange.Rows(i2).Cells("cwidth").Value) AndAlso ductLineClass.Height = CDbl(dgvChange.Rows(i2).Cells("cheight").Value) Then
                            '矩形判断宽度高度
                            isTrue = True
                        End If
                    End If
                End If
                If isTrue Then
                    Exit For
                End If
                i1 += 1
            Next
            ' On a match the count goes up by one and the Id is put in front of the comma list,
            ' e.g. '7' becomes '12,7'; ChangeModel splits this list to find the lines.
            If isTrue Then
                '累加数量
                dgvChange.Rows(i1).Cells("ductnumber").Value = CInt(dgvChange.Rows(i1).Cells("ductnumber").Value.ToString) + 1
                '识别物体Id
                dgvChange.Rows(i1).Cells("ductid").Value = ductLineClass.Id & "," & dgvChange.Rows(i1).Cells("ductid").Value.ToString
            Else
                '插入
                dgvChange.Rows.Insert(aRow)
                '插入图层名称
                dgvChange.Rows(aRow).Cells("layername").Value = ductLineClass.LayerName.Substring(_index1 + 1)
                '图层颜色
                dgvChange.Rows(aRow).Cells("layercolor").Tag = ductLineClass.LayerColor
                Dim layerColorCell As DataGridViewTextBoxCell = dgvChange.Rows(aRow).Cells(2)
                layerColorCell.Style.BackColor = System.Drawing.Color.FromArgb(CType(ductLineClass.LayerColor.Red, Integer), CType(ductLineClass.LayerColor.Green, Integer), CType(ductLineClass.LayerColor.Blue, Integer))

                '楼层偏移量
                dgvChange.Rows(aRow).Cells("offset").Value = CInt(offsetValue * 304.8)
                '管段数量 
                dgvChange.Rows(aRow).Cells("ductnumber").Value = "1"
                '宽度
                dgvChange.Rows(aRow).Cells("cwidth").Value = ductLineClass.Width
                '高度
                dgvChange.Rows(aRow).Cells("cheight").Value = ductLineClass.Height
                '识别物体Id 
                dgvChange.Rows(aRow).Cells("ductid").Value = ductLineClass.Id

                aRow = aRow + 1
            End If
        Next
        ' Two sort passes: first by packed RGB colour, then ordinally by the shown layer name.
        dgvChange.Sort(New SortDuctCompare())
        dgvChange.Sort(New SortDuctCompare2())

        ' Code elsewhere reads cells by index (3 system type, 4 duct type, 5 offset, 9 Id list),
        ' so the designer's column order must stay as it is.
        dgvChange.Columns(1).ReadOnly = True
        dgvChange.Columns(2).ReadOnly = True
        dgvChange.Columns(6).ReadOnly = True
        ' Column 0 check boxes start ticked for every row.
        For j As Integer = 0 To dgvChange.RowCount - 1
            Dim allinCell As DataGridViewCheckBoxCell = dgvChange.Rows(j).Cells(0)
            allinCell.Value = True
        Next

        ' The label is rebuilt from the total count: digits and 个 are stripped and the new sum
        ' appended, e.g. '共12个' with rows counting 10 and 5 becomes '共15个'.
        Dim tempStr As String = Regex.Replace(Me.Label1.Text, "[0-9]+", "")
        tempStr = tempStr.Replace("个", "")
        Dim number As Integer = 0
        For j As Integer = 0 To dgvChange.RowCount - 1
            number = number + CType(dgvChange.Rows(j).Cells("ductnumber").Value, Integer)
        Next
        Me.Label1.Text = tempStr & number & "个"

        AddHandler dgvChange.CellValueChanged, AddressOf dgvChange_CellValueChanged
    End Sub

    ''' <summary>
    ''' Orders rows by layer colour packed into one integer as R×65536 + G×256 + B.
    ''' </summary>
    Private Class SortDuctCompare
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim datagridViewRow1 As DataGridViewRow = CType(x, DataGridViewRow)
            Dim datagridViewRow2 As DataGridViewRow = CType(y, DataGridViewRow)
            '图层颜色
            Dim c1 As Autodesk.Revit.DB.Color = CType(datagridViewRow1.Cells("layercolor").Tag, Autodesk.Revit.DB.Color)
            Dim c2 As Autodesk.Revit.DB.Color = CType(datagridViewRow2.Cells("layercolor").Tag, Autodesk.Revit.DB.Color)
            ' Blue (0,0,255) packs to 255 and red (255,0,0) to 16711680, so blue sorts before red.
            Return (CInt(c1.Red) * 65536 + CInt(c1.Green) * 256 + CInt(c1.Blue)).CompareTo(CInt(c2.Red) * 65536 + CInt(c2.Green) * 256 + CInt(c2.Blue))
        End Function
    End Class
    ''' <summary>
    ''' Orders rows by layer name using ordinal character codes, not culture rules.
    ''' </summary>
    Private Class SortDuctCompare2
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim datagridViewRow1 As DataGridViewRow = CType(x, DataGridViewRow)
            Dim datagridViewRow2 As DataGridViewRow = CType(y, DataGridViewRow)
            '图层名称
            Return String.CompareOrdinal(datagridViewRow1.Cells("layername").Value.ToString, datagridViewRow2.Cells("layername").Value.ToString)
        End Function
    End Class
    '批量更改
    Private Sub btnBatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBatch.Click
        ' Works on selected rows, not on ticked check boxes; their indexes are gathered into an
        ' array grown one slot at a time.
        If dgvChange.ColumnCount <= 0 Or dgvChange.RowCount <= 0 Then
            Exit Sub
        End If
        Dim indexList As Integer() = Nothing
        For i As Integer = 0 To dgvChange.Rows.Count - 1
            Dim selectRow As Boolean = CType(dgvChange.Rows(i), DataGridViewRow).Selected
            If selectRow Then
                If indexList Is Nothing Then
                    ReDim indexList(0)
                Else
                    ReDim Preserve indexList(indexList.Length)
                End If
                indexList(indexList.Length - 1) = i
            End If
        Next
        If indexList IsNot Nothing Then
            Dim offsetList As New List(Of String)
            Dim systemtypeList As New List(Of String)
            Dim linetypeList As New List(Of String)
            For Each i As Integer In indexList
                Dim v4 As Object = dgvChange.Rows(i).Cells("offset").Value
                Dim systemtype As DataGridViewComboBoxCell = CType(dgvChange.Rows(i).Cells("systemtype"), DataGridViewComboBoxCell)
                Dim v2 As Object = systemtype.FormattedValue
                Dim linetype As DataGridViewComboBoxCell = CType(dgvChange.Rows(i).Cells("linetype"), DataGridViewComboBoxCell)
                Dim v3 As Object = linetype.FormattedValue

                '偏移量
                If v4 IsNot Nothing Then
                    offsetList.Add(v4.ToString)
                End If
                '系统类型
                If v2 IsNot Nothing Then
                    systemtypeList.Add(v2.ToString)
                End If
                '风管类型
                If v3 IsNot Nothing Then
                    linetypeList.Add(v3.ToString)
                End If
            Next
            ' A value is prefilled in the batch dialog only when all selected rows share it; the
            ' Count > 0 filter keeps every group, so the test is one distinct value, otherwise the
            ' text 不进行替换 is passed and means no replacement.
            Dim offsetValue As String = IIf(offsetList.GroupBy(Function(x) x).Where(Function(x) x.Count > 0).Count = 1, offsetList.First, "不进行替换").ToString
            Dim systemtypeValue As String = IIf(systemtypeList.GroupBy(Function(x) x).Where(Function(x) x.Count > 0).Count = 1, systemtypeList.First, "不进行替换").ToString
            Dim linetypeValue As String = IIf(linetypeList.GroupBy(Function(x) x).Where(Function(x) x.Count > 0).Count = 1, linetypeList.First, "不进行替换").ToString

            Dim ductBacthForm As New DuctBacthForm
            ductBacthForm.Init(systemsTypeDic, ductDic, offsetValue, systemtypeValue, linetypeValue)
            ' On OK each selected row gets the dialog's values, except those still 不进行替换; an empty
            ' offset also leaves the cell as it is. Writing cell 5 raises CellValueChanged, so a
            ' batch offset is validated like a typed one.
            If ductBacthForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                For Each i As Integer In indexList
                    Dim systemtype As DataGridViewComboBoxCell = CType(dgvChange.Rows(i).Cells(3), DataGridViewComboBoxCell)
                    If ductBacthForm.systemType <> "不进行替换" Then
                        systemtype.Value = ductBacthForm.systemType
                    End If
                    Dim linetype As DataGridViewComboBoxCell = CType(dgvChange.Rows(i).Cells(4), DataGridViewComboBoxCell)
                    If ductBacthForm.lineType <> "不进行替换" Then
                        linetype.Value = ductBacthForm.lineType
                    End If

                    If Not String.IsNullOrEmpty(ductBacthForm.newOffsetValue) Then
                        If ductBacthForm.newOffsetValue <> "不进行替换" Then
                            dgvChange.Rows(i).Cells(5).Value = ductBacthForm.newOffsetValue
                        End If
                    End If

                Next
            End If
        Else
            MessageBox.Show("请选择需要修改的行。")
        End If

    End Sub
    '返回上一级
    Private Sub BtnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBack.Click
        ' Saves the grid choices into the parent before hiding, so GetChangeData can restore them
        ' when this form is filled again.
        isFormClose = False
        SaveData()
        Me.Visible = False
        form.isNewForm = False
        form.Visible = True
    End Sub
    Private Sub BtnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChange.Click
        ' Hands this form to m_RevitHandler as mIObj and raises event 1; this form's ChangeModel
        ' implements IModelChangeUpdata.
        AnalogButton.AnalogButton.SetOk()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)

    End Sub
    '解析风管
    Public Function RecognitionDuct(ByVal DuctLineList As List(Of DuctLineClass)) As List(Of MEPCurve)
        ' Creates one duct per line whose DuctLine is a PolyLineBlock, from its first two points;
        ' Nothing and other block types are skipped, so the result can be shorter than the input.
        ' Duct.Create needs a started transaction, which ChangeModel opens.
        Dim ductList As New List(Of MEPCurve)
        For i As Integer = 0 To DuctLineList.Count - 1
            Dim ductLineClass As DuctLineClass = DuctLineList(i)
            Dim polyline As GraphicsBlock = ductLineClass.DuctLine
            Dim curve As Curve = Nothing
            If polyline Is Nothing Then
                Continue For
            End If
            If TypeOf polyline Is PolyLineBlock Then
                Dim a1 As PointDouble = CType(polyline, PolyLineBlock).ps(0)
                Dim a2 As PointDouble = CType(polyline, PolyLineBlock).ps(1)
                ' Plan coordinates in millimetres are divided by 304.8 into feet; Z is Offset,
                ' which ChangeModel has already set to an absolute centre elevation in feet.
                Dim p1 As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(a1.X / 304.8, a1.Y / 304.8, ductLineClass.Offset)
                Dim p2 As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(a2.X / 304.8, a2.Y / 304.8, ductLineClass.Offset)
                curve = Line.CreateBound(p1, p2)
                Dim newValue As Integer = 0
                ' Alignment codes for AddParameter3: bottom 1, top 2, centre 0; any other text
                ' leaves 0.
                Select Case Aligning
                    Case "底部对齐"
                        newValue = 1
                    Case "顶部对齐"
                        newValue = 2
                    Case "中心对齐"
                        newValue = 0
                End Select
                ductList.Add(DrawDuct(PubModule.m_doc, curve, ductLineClass.SystemType, ductLineClass.DuctType).AddParameter3(CStr(ductLineClass.Width), CStr(ductLineClass.Height), newValue))
            End If
        Next
        Return ductList
    End Function
    '绘制风管实例
    Private Function DrawDuct(ByVal m_doc As Document, ByVal curve As Curve, _
                                ByVal ductsystemTypeId As ElementId, ByVal typeId As ElementId) As Duct
        ' The level is looked up from the active view on every call rather than passed in.
        Dim tmplevel As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim duct1 As Duct = Duct.Create(m_doc, ductsystemTypeId, typeId, tmplevel.Id, _
                                curve.GetEndPoint(0), _
                                curve.GetEndPoint(1))
        Return duct1
    End Function
    Private Sub btnAllin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllin.Click
        For j As Integer = 0 To dgvChange.RowCount - 1
            dgvChange.Rows(j).Selected = True
        Next
    End Sub
    '表格中文本修改
    Private Sub dgvChange_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvChange.CellValueChanged
        ' Only edits of the offset column (index 5) are checked; a value failing NumberMatch is
        ' replaced by the default offset in millimetres, which raises this event once more.
        If e.RowIndex = -1 OrElse e.ColumnIndex = -1 Then
            Return
        End If
        ' 偏移值
        If e.ColumnIndex <> 5 Then
            Return
        End If
        If Not InputTextDecideClass.NumberMatch(CStr(dgvChange.Rows(e.RowIndex).Cells("offset").Value), 4, True, True) Then
            dgvChange.Rows(e.RowIndex).Cells("offset").Value = CStr(offsetValue * 304.8)
            Exit Sub
        End If


    End Sub

    Private Sub btnOnAllin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnAllin.Click
        For j As Integer = 0 To dgvChange.RowCount - 1
            dgvChange.Rows(j).Selected = False
        Next

    End Sub
    ''' <summary>
    ''' Paints the layer-colour cell itself: fills it with its back colour and draws the bottom and
    ''' right grid lines; Handled = True skips default painting, so the selection highlight does not
    ''' cover the colour.
    ''' </summary>
    Private Sub dgvChange_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvChange.CellPainting
        '图层颜色
        If e.ColumnIndex = Me.dgvChange.Columns.Item("layercolor").Index AndAlso e.RowIndex >= 0 Then
            Dim colorBrush, gridBrush As Brush
            colorBrush = New SolidBrush(Me.dgvChange.GridColor)
            gridBrush = Nothing
            gridBrush = New SolidBrush(e.CellStyle.BackColor)
            Dim gridPen As New System.Drawing.Pen(colorBrush)
            e.Graphics.FillRectangle(gridBrush, e.CellBounds)
            e.Graphics.DrawLine(gridPen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
            e.Graphics.DrawLine(gridPen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)
            gridPen.Dispose()
            colorBrush.Dispose()
            gridBrush.Dispose()
            e.Handled = True
        End If
    End Sub

    Private Sub DuctChangePreviewFrm_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Enforces a minimum size of 740 × 318 once a resize ends.
        If Me.Width <= 740 Then
            Me.Width = 740
        End If

        If Me.Height <= 318 Then
            Me.Height = 318
        End If
    End Sub
    ''' <summary>
    ''' Each transaction block commits on its own, so results of earlier blocks stay in the model
    ''' when a later step stops the run.
    ''' </summary>
    Public Sub ChangeModel(ByVal obj As Object) Implements FuncIxreVik.IModelChangeUpdata.ChangeModel
        Dim pgrs As New MarqueeProgressClass
        pgrs.StartProgress("正在生成构件，请稍等。")
        Dim time_0 As DateTime = DateTime.Now
        ' One Transaction object is started and committed several times. If loading the families
        ' or creating the ducts throws, that block is rolled back and the run stops; the other
        ' blocks commit in Finally even after an exception, so work done before a failure is kept.
        Dim okTrans As New Transaction(PubModule.m_doc, "Recognition Duct")
        Try
            okTrans.Start()
            Dim prjFamilys As List(Of String) = RevitCPUClass.GetPojectFamily()
            RevitCPUClass.LoadFamily(prjFamilys, AZFMCommMethod.loadDuctFamily, "风管配件")
        Catch ex As Exception
            okTrans.RollBack()
            pgrs.EndProgress()
            AnalogButton.AnalogButton.SetOk()
            MessageBox.Show("转化失败：" & ex.Message, "提示")
            Exit Sub
        Finally
            If okTrans.GetStatus() = TransactionStatus.Started Then
                okTrans.Commit()
            End If
        End Try
        '族参数
        Try
            okTrans.Start()
            ' Errors from PreferenceManager are swallowed and the block still commits.
            PreferenceManager()
        Catch ex As Exception
        Finally
            okTrans.Commit()
        End Try
        ' Without a floor level for the active view nothing is created.
        Dim currentLavel As Level = RevitCPUClass.GetFloorLevel(PubModule.m_doc, PubModule.m_doc.ActiveView.GenLevel)
        If currentLavel Is Nothing Then
            pgrs.EndProgress()
            AnalogButton.AnalogButton.SetOk()
            Exit Sub
        End If
        Dim cloudH As Double = Double.MinValue
        For i As Integer = 0 To Me.dgvChange.RowCount - 1
            ' Cell 9 holds the comma list of line Ids built by SetTableData; each Id is matched
            ' back to DuctLineList.
            Dim offsetObj As String() = dgvChange.Rows(i).Cells(9).Value.ToString.Split(","c)
            For j As Integer = 0 To offsetObj.Length - 1

                Dim DuctLineList2 As List(Of DuctLineClass) = DuctLineList.Where(Function(x) x.Id = CInt(offsetObj(j))).ToList

                For k As Integer = 0 To DuctLineList2.Count - 1
                    '获取系统类型 
                    Dim systemtype As DataGridViewComboBoxCell = CType(dgvChange.Rows(i).Cells(3), DataGridViewComboBoxCell)
                    ' Types are looked up by the displayed combo text, which is the column default
                    ' when unchosen; a name missing from the dictionaries throws
                    ' KeyNotFoundException.
                    DuctLineList2(k).SystemType = Me.systemsTypeDic(systemtype.FormattedValue.ToString)
                    '获取风管类型id 
                    Dim linetype As DataGridViewComboBoxCell = CType(dgvChange.Rows(i).Cells(4), DataGridViewComboBoxCell)
                    DuctLineList2(k).DuctType = Me.ductDic(linetype.FormattedValue.ToString)
                    '设置转化成风管的类型
                    If dgvChange.Rows(i).Cells(5).Value Is Nothing OrElse String.IsNullOrEmpty(dgvChange.Rows(i).Cells(5).Value.ToString) Then
                        ' An empty offset cell places the duct centre at the level elevation plus
                        ' the default offsetValue.
                        DuctLineList2(k).Offset = currentLavel.Elevation + offsetValue
                    Else
                        Dim offsetvalue1 As Double
                        ' The millimetre offset becomes the duct centre in feet: bottom alignment
                        ' adds half the height, top subtracts it. Offset 2500 and height 400 with
                        ' bottom alignment give (200 + 2500) / 304.8 ≈ 8.858 ft above the level.
                        Select Case Aligning
                            Case "底部对齐"
                                offsetvalue1 = DuctLineList2(k).Height / 2 / 304.8 + CType(dgvChange.Rows(i).Cells(5).Value, Double) / 304.8
                            Case "顶部对齐"
                                offsetvalue1 = CType(dgvChange.Rows(i).Cells(5).Value, Double) / 304.8 - DuctLineList2(k).Height / 2 / 304.8
                            Case "中心对齐"
                                offsetvalue1 = CType(dgvChange.Rows(i).Cells(5).Value, Double) / 304.8
                        End Select
                        DuctLineList2(k).Offset = currentLavel.Elevation + offsetvalue1
                        ' cloudH keeps the highest offset plus full height, in feet, over rows
                        ' that have an offset; it stays Double.MinValue when none has one and is
                        ' passed to SetViewPlan.
                        If cloudH < DuctLineList2(k).Height / 304.8 + CType(dgvChange.Rows(i).Cells(5).Value, Double) / 304.8 Then
                            cloudH = DuctLineList2(k).Height / 304.8 + CType(dgvChange.Rows(i).Cells(5).Value, Double) / 304.8
                        End If
                    End If

                Next
            Next
        Next

        Dim ducts As FilteredElementCollector = (New FilteredElementCollector(m_doc)).OfClass(GetType(Autodesk.Revit.DB.Mechanical.Duct)).OfCategory(BuiltInCategory.OST_DuctCurves)


        Dim ll As FilteredElementCollector = (New FilteredElementCollector(m_doc))   '层
        Dim currMeps As New List(Of Autodesk.Revit.DB.MEPCurve)
        Dim levels As List(Of Element) = ll.OfClass(GetType(Level)).ToElements.ToList
        For Each elm As Element In ducts
            Dim el As Element = RevitFloorClass.GetElemFloorLevel(PubModule.m_doc, elm, levels)
            If el Is Nothing OrElse Not el.Id.IntegerValue = currentLavel.Id.IntegerValue Then Continue For
            currMeps.Add(elm)
        Next
        Dim DuctList As New List(Of Autodesk.Revit.DB.MEPCurve)
        Try
            okTrans.Start()
            ' A failure rolls back the whole creation block and stops; only the family and
            ' preference blocks stay committed.
            DuctList = RecognitionDuct(DuctLineList)
        Catch ex As Exception
            okTrans.RollBack()
            pgrs.EndProgress()
            AnalogButton.AnalogButton.SetOk()
            MessageBox.Show("转化失败：" & ex.Message, "提示")
            Exit Sub
        Finally
            If okTrans.GetStatus() = TransactionStatus.Started Then
                okTrans.Commit()
            End If
        End Try
        If DuctList.Count > 0 Then
            ' A temporary 3D view is passed to DeleteAZInstanceByIntersects with the value
            ' 0.164042, and is deleted in Finally inside the same transaction even when that call
            ' fails.
            Dim v3d As Autodesk.Revit.DB.View3D = RevitClass.Create3DView(PubModule.m_doc, "临时三维视图")
            If v3d IsNot Nothing Then
                Try
                    okTrans.Start()
                    RevitCPUClass.DeleteAZInstanceByIntersects(PubModule.m_doc, DuctList, v3d, 0.164042)
                Catch ex As Exception

                Finally
                    PubModule.m_doc.Delete(v3d.Id)
                    okTrans.Commit()
                End Try
            End If
        End If
        If DuctList IsNot Nothing AndAlso DuctList.Count > 0 Then
            Try
                ' Connecting runs outside okTrans; an error here ends the run after the ducts are
                ' already committed.
                AZFMRevit.FMPublicBLL.ConnectPipesByClassify(PubModule.m_doc, DuctList)
            Catch ex As Exception
                pgrs.EndProgress()
                AnalogButton.AnalogButton.SetOk()
                MessageBox.Show(ex.Message, "提示")
                Exit Sub
            Finally

            End Try

        End If
        Dim redCloudList As New List(Of Autodesk.Revit.DB.RevisionCloud)
        If isRedCloud Then
            Dim cloudMepList As New List(Of Autodesk.Revit.DB.MEPCurve)
            ' Only ducts whose Location is a LocationCurve get clouds; errors while reading
            ' Location are ignored.
            For i As Integer = DuctList.Count - 1 To 0 Step -1
                Dim meps As Autodesk.Revit.DB.MEPCurve = DuctList(i)
                Dim mepLocationCurve As Autodesk.Revit.DB.LocationCurve = Nothing
                Try
                    mepLocationCurve = TryCast(meps.Location, Autodesk.Revit.DB.LocationCurve)
                Catch ex As Exception

                End Try
                If mepLocationCurve Is Nothing Then
                    Continue For
                End If
                cloudMepList.Add(meps)
            Next
            ' Cloud segments are limited by the maxLength given to Init.
            redCloudList = AZFMCommMethod.CreateRedCloud(cloudMepList, maxLength, "2")
        End If
        Try
            okTrans.Start()
            RevitCPUClass.SetViewPlan(4, cloudH, 0)
        Catch ex As Exception
        Finally
            okTrans.Commit()
        End Try

        pgrs.EndProgress()
        Dim time_1 As DateTime = DateTime.Now
        Dim time_r As TimeSpan = time_1.Subtract(time_0)
        ' Reports the number of created ducts and the elapsed time in hours, minutes and seconds.
        MessageBox.Show("转化成功" & DuctList.Count.ToString & "个风管实例" & vbCrLf & "时间：" & time_r.Hours & "时" & time_r.Minutes & "分" & time_r.Seconds & "秒", "提示")
        AnalogButton.AnalogButton.SetOk()
        ' In pick-box mode this form hides and the parent reappears for another pick; otherwise
        ' both forms close.
        If form.isPickBox = True Then
            Me.Visible = False
            form.Visible = True
        Else
            Me.Close()
            form.Close()
        End If
    End Sub
    '设置自动连接选项
    Private Sub PreferenceManager()
        ' Collects distinct duct type Ids whose displayed name contains CX标准风管 and calls
        ' SetPreferenceManager once for each; ChangeModel runs this inside a transaction and
        ' ignores its errors, including a name missing from ductDic.
        Dim dic As New Dictionary(Of ElementId, String)
        For i As Integer = 0 To dgvChange.RowCount - 1
            Dim linetype As DataGridViewComboBoxCell = CType(dgvChange.Rows(i).Cells("linetype"), DataGridViewComboBoxCell)
            If dic.ContainsKey(ductDic(linetype.FormattedValue.ToString)) = False Then
                If linetype.FormattedValue.ToString.Contains("CX标准风管") Then
                    dic.Add(ductDic(linetype.FormattedValue.ToString), "CX标准风管")
                End If
            End If
        Next
        For Each elemTypeId As ElementId In dic.Keys
            AZFMCommMethod.SetPreferenceManager(elemTypeId, dic(elemTypeId))
        Next



    End Sub
    Private Sub DuctChangePreviewFrm_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        BtnChange.Select()
    End Sub

    ''' <summary>
    ''' Outside pick-box mode the button state is reset. A form still visible was closed directly,
    ''' not hidden by Back or conversion, so the parent is flagged isClose and shown.
    ''' </summary>
    Private Sub DuctChangePreviewFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If form.isPickBox = False Then
            AnalogButton.AnalogButton.SetOk()
        End If
        If Me.Visible = True Then
            form.isClose = True
            form.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Empties the rows and both combo item lists, so the next Init, which returns when rows exist,
    ''' rebuilds the grid.
    ''' </summary>
    Public Sub ClearDataGridView()
        If dgvChange.Rows IsNot Nothing Then
            dgvChange.Rows.Clear()
            CType(dgvChange.Columns("systemtype"), DataGridViewComboBoxColumn).Items.Clear()
            CType(dgvChange.Columns("linetype"), DataGridViewComboBoxColumn).Items.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Replaces the parent's changeDataList with one entry per row, keyed by width and height text
    ''' joined, e.g. 400 and 200 give '400200'; layer and colour are not part of the key.
    ''' </summary>
    Private Sub SaveData()
        If dgvChange.Rows Is Nothing Then
            Exit Sub
        Else
            form.changeDataList.Clear()
            For i As Integer = 0 To dgvChange.RowCount - 1
                Dim previewDataClass As New PreviewDataClass
                previewDataClass.Identification = CStr(dgvChange.Rows(i).Cells("cwidth").Value) & CStr(dgvChange.Rows(i).Cells("cheight").Value)
                previewDataClass.Offset = CInt(dgvChange.Rows(i).Cells("offset").Value)
                previewDataClass.SystemType = CType(dgvChange.Rows(i).Cells("systemtype"), DataGridViewComboBoxCell).FormattedValue.ToString
                previewDataClass.LineType = CType(dgvChange.Rows(i).Cells("linetype"), DataGridViewComboBoxCell).FormattedValue.ToString
                form.changeDataList.Add(previewDataClass)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reapplies saved offset, system type and duct type to each row whose width-height key
    ''' matches; when several saved entries share a key, the first wins. The handler is detached so
    ''' restored offsets skip validation.
    ''' </summary>
    Public Sub GetChangeData()
        If dgvChange.Rows Is Nothing Then
            Exit Sub
        End If
        If form.changeDataList.Count = 0 Then
            Exit Sub
        End If
        '取消监视更改事件
        RemoveHandler dgvChange.CellValueChanged, AddressOf dgvChange_CellValueChanged
        For i As Integer = 0 To dgvChange.RowCount - 1
            Dim identification As String = CStr(dgvChange.Rows(i).Cells("cwidth").Value) & CStr(dgvChange.Rows(i).Cells("cheight").Value)
            Dim previewDataList As IEnumerable(Of PreviewDataClass) = form.changeDataList.Where(Function(x) x.Identification = identification)
            If previewDataList IsNot Nothing AndAlso previewDataList.Count > 0 Then
                Dim RTrackingDataClass As PreviewDataClass = previewDataList.First
                '楼层偏移量
                dgvChange.Rows(i).Cells("offset").Value = RTrackingDataClass.Offset
                '系统类型
                CType(dgvChange.Rows(i).Cells("systemtype"), DataGridViewComboBoxCell).Value = RTrackingDataClass.SystemType
                '风管类型
                CType(dgvChange.Rows(i).Cells("linetype"), DataGridViewComboBoxCell).Value = RTrackingDataClass.LineType
            End If
        Next
        AddHandler dgvChange.CellValueChanged, AddressOf dgvChange_CellValueChanged

    End Sub

End Class
