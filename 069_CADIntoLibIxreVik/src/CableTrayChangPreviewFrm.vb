Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports CadLib
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports System.Text.RegularExpressions

''' <summary>
''' The preview of 桥架转化 (the tree lacked it; written from its callers, CableTrayChange and CableTrayChangeForm, after
''' the other preview windows of the conversions, DuctChangePreviewFrm first). One row per layer, colour and size of the
''' recognised trays; the user picks each row's tray type and offset (批量修改 for the selected rows), 转化 draws the
''' trays on the view's level and joins them, 返回 goes back to the conversion form, which keeps the rows' settings.
''' </summary>
Public Class CableTrayChangPreviewFrm
    Implements IModelChangeUpdata
    ''' <summary>The recognised trays: each key a run, its list the tray pieces of that run.</summary>
    Dim LinesDic As New Dictionary(Of Integer, List(Of CableTrayLineClass))
    '桥架类型字典
    Dim trayDic As New Dictionary(Of String, ElementId)
    '默认桥架类型
    Dim defaultType As String
    '当前楼层下一层楼层偏移量
    Dim offsetValue As Double
    Dim maxLength As Double
    Dim Aligning As String
    Dim isRedCloud As Boolean
    Dim form As CableTrayChangeForm

    Private ReadOnly Property TrayLines As List(Of CableTrayLineClass)
        Get
            Return LinesDic.Values.SelectMany(Function(x) x).ToList()
        End Get
    End Property

    ''' <summary>
    ''' Takes the trays and the conversion settings; the type list and the default offset (the storey height less 500,
    ''' as the duct preview) are read once, while the grid is empty (ClearDataGridView empties it).
    ''' </summary>
    Public Sub Init(ByVal LinesDic As Dictionary(Of Integer, List(Of CableTrayLineClass)), ByVal form As CableTrayChangeForm,
                    ByVal MaxLen As Double, ByVal Aligning As String, ByVal isRedCloud As Boolean)
        Me.form = form
        Me.maxLength = MaxLen
        Me.Aligning = Aligning
        Me.LinesDic = LinesDic
        Me.isRedCloud = isRedCloud
        If TrayLines.Count = 0 Then Exit Sub
        If dgvChange.Rows IsNot Nothing AndAlso dgvChange.Rows.Count > 0 Then Exit Sub
        Dim tempLevel As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If tempLevel Is Nothing Then Exit Sub
        Dim upTempLevel As Level = RevitCPUClass.GetNextFloorLevel(m_doc, tempLevel)
        If upTempLevel Is Nothing OrElse upTempLevel.Elevation - tempLevel.Elevation = 0 Then
            offsetValue = 9.84251968503937
        Else
            offsetValue = (upTempLevel.Elevation - tempLevel.Elevation) - 500 / 304.8
        End If
        trayDic = New Dictionary(Of String, ElementId)
        For Each trayType As CableTrayType In New FilteredElementCollector(m_doc).OfClass(GetType(CableTrayType))
            If Not trayDic.ContainsKey(trayType.Name) Then trayDic.Add(trayType.Name, trayType.Id)
        Next
        linetype.Items.Clear()
        For Each key As String In trayDic.Keys
            linetype.Items.Add(key)
        Next
        ' The program's own tray type (AZFMCommMethod.typeCableNamelsit, made before the conversion) is the default.
        defaultType = AZFMCommMethod.typeCableNamelsit.FirstOrDefault(Function(x) trayDic.ContainsKey(x))
        If defaultType Is Nothing AndAlso trayDic.Count > 0 Then defaultType = trayDic.Keys.First
        linetype.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
    End Sub

    ''' <summary>
    ''' One row per layer, colour, width and height: its number of trays and their ids. isAdd True rebuilds the rows
    ''' from the trays (the rows are kept when they are already there and isAdd is False).
    ''' </summary>
    Public Sub SetTableData(ByVal isAdd As Boolean)
        If TrayLines.Count = 0 Then Exit Sub
        If Not isAdd AndAlso dgvChange.RowCount > 0 Then Exit Sub
        dgvChange.Rows.Clear()
        For Each trayLine As CableTrayLineClass In TrayLines
            Dim layername As String = trayLine.LayerName.Substring(trayLine.LayerName.IndexOf("-") + 1)
            Dim row As DataGridViewRow = dgvChange.Rows.Cast(Of DataGridViewRow)().FirstOrDefault(
                Function(r) CStr(r.Cells("layername").Value) = layername AndAlso trayLine.LayerColor.Equals(r.Cells("layercolor").Tag) AndAlso
                            CDbl(r.Cells("cwidth").Value) = trayLine.Width AndAlso CDbl(r.Cells("cheight").Value) = trayLine.Height)
            If row IsNot Nothing Then
                row.Cells("traynumber").Value = CInt(row.Cells("traynumber").Value) + 1
                row.Cells("trayid").Value = row.Cells("trayid").Value.ToString & "," & trayLine.Id
                Continue For
            End If
            Dim index As Integer = dgvChange.Rows.Add()
            row = dgvChange.Rows(index)
            row.Cells("AllIn").Value = True
            row.Cells("layername").Value = layername
            row.Cells("layercolor").Tag = trayLine.LayerColor
            If trayLine.LayerColor IsNot Nothing AndAlso trayLine.LayerColor.IsValid Then
                row.Cells("layercolor").Style.BackColor = System.Drawing.Color.FromArgb(trayLine.LayerColor.Red, trayLine.LayerColor.Green, trayLine.LayerColor.Blue)
            End If
            If defaultType IsNot Nothing Then row.Cells("linetype").Value = defaultType
            row.Cells("offset").Value = CInt(offsetValue * 304.8)
            row.Cells("traynumber").Value = 1
            row.Cells("cwidth").Value = trayLine.Width
            row.Cells("cheight").Value = trayLine.Height
            row.Cells("trayid").Value = CStr(trayLine.Id)
        Next
        Dim number As Integer = dgvChange.Rows.Cast(Of DataGridViewRow)().Sum(Function(r) CInt(r.Cells("traynumber").Value))
        Label1.Text = Regex.Replace(Label1.Text, "[0-9]+", "").Replace("个", "") & number & "个"
    End Sub

    ''' <summary>Empties the grid and the type list, so that Init and SetTableData fill them again.</summary>
    Public Sub ClearDataGridView()
        If dgvChange.Rows IsNot Nothing Then
            dgvChange.Rows.Clear()
            linetype.Items.Clear()
        End If
    End Sub

    ''' <summary>Keeps the rows' settings in the conversion form (by width and height), for GetChangeData.</summary>
    Private Sub SaveData()
        form.changeDataList.Clear()
        For Each row As DataGridViewRow In dgvChange.Rows
            form.changeDataList.Add(New PreviewDataClass With {
                .Identification = CStr(row.Cells("cwidth").Value) & CStr(row.Cells("cheight").Value),
                .Offset = CInt(row.Cells("offset").Value),
                .LineType = CType(row.Cells("linetype"), DataGridViewComboBoxCell).FormattedValue.ToString})
        Next
    End Sub

    ''' <summary>Gives the rows back the settings the conversion form kept for their width and height.</summary>
    Public Sub GetChangeData()
        If form.changeDataList.Count = 0 Then Exit Sub
        For Each row As DataGridViewRow In dgvChange.Rows
            Dim identification As String = CStr(row.Cells("cwidth").Value) & CStr(row.Cells("cheight").Value)
            Dim saved As PreviewDataClass = form.changeDataList.FirstOrDefault(Function(x) x.Identification = identification)
            If saved Is Nothing Then Continue For
            row.Cells("offset").Value = saved.Offset
            If linetype.Items.Contains(saved.LineType) Then CType(row.Cells("linetype"), DataGridViewComboBoxCell).Value = saved.LineType
        Next
    End Sub

    Private Sub btnBatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBatch.Click
        Dim rows As List(Of DataGridViewRow) = dgvChange.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Selected).ToList()
        If rows.Count = 0 Then
            MessageBox.Show("请选择需要修改的行。")
            Exit Sub
        End If
        Dim offsets = rows.Select(Function(r) CStr(r.Cells("offset").Value)).Distinct().ToList()
        Dim types = rows.Select(Function(r) CType(r.Cells("linetype"), DataGridViewComboBoxCell).FormattedValue.ToString).Distinct().ToList()
        Dim batch As New CableTrayBacthForm
        batch.Init(New Dictionary(Of String, ElementId)(trayDic), If(offsets.Count = 1, offsets(0), "不进行替换"), If(types.Count = 1, types(0), "不进行替换"))
        If batch.ShowDialog() <> DialogResult.OK Then Exit Sub
        For Each row In rows
            If batch.lineType <> "不进行替换" AndAlso linetype.Items.Contains(batch.lineType) Then CType(row.Cells("linetype"), DataGridViewComboBoxCell).Value = batch.lineType
            If Not String.IsNullOrEmpty(batch.newOffsetValue) AndAlso batch.newOffsetValue <> "不进行替换" Then row.Cells("offset").Value = batch.newOffsetValue
        Next
    End Sub

    '返回上一级
    Private Sub BtnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBack.Click
        SaveData()
        Me.Visible = False
        form.isNewForm = False
        form.Visible = True
    End Sub

    Private Sub BtnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChange.Click
        AnalogButton.AnalogButton.SetOk()
        ' The model work is done in ChangeModel, which the handler calls.
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)
    End Sub

    ''' <summary>
    ''' 转化: each tray takes its row's type and offset (the row's edge or centre at the offset, as Aligning says) and is
    ''' drawn along its line on the view's level, at its width and height; the trays are joined where they meet.
    ''' </summary>
    Public Sub ChangeModel(ByVal obj As Object) Implements IModelChangeUpdata.ChangeModel
        Dim time_0 As DateTime = DateTime.Now
        Dim currentLevel As Level = RevitCPUClass.GetFloorLevel(PubModule.m_doc, PubModule.m_doc.ActiveView.GenLevel)
        If currentLevel Is Nothing Then Exit Sub
        Dim lines As List(Of CableTrayLineClass) = TrayLines
        For Each row As DataGridViewRow In dgvChange.Rows
            Dim typeName As String = CType(row.Cells("linetype"), DataGridViewComboBoxCell).FormattedValue.ToString
            For Each id As String In row.Cells("trayid").Value.ToString.Split(","c)
                For Each trayLine In lines.Where(Function(x) x.Id = CInt(id))
                    If trayDic.ContainsKey(typeName) Then trayLine.lineType = trayDic(typeName)
                    Dim offset As Double = CDbl(row.Cells("offset").Value) / 304.8
                    Select Case Aligning
                        Case "底部对齐"
                            offset += trayLine.Height / 2 / 304.8
                        Case "顶部对齐"
                            offset -= trayLine.Height / 2 / 304.8
                    End Select
                    trayLine.Offset = currentLevel.Elevation + offset
                Next
            Next
        Next
        Dim trayList As New List(Of MEPCurve)
        Dim okTrans As New Transaction(PubModule.m_doc, "Recognition CableTray")
        Try
            okTrans.Start()
            For Each trayLine In lines
                If Not TypeOf trayLine.CableTrayLine Is PolyLineBlock OrElse trayLine.lineType Is Nothing Then Continue For
                Dim ps() As PointDouble = CType(trayLine.CableTrayLine, PolyLineBlock).ps
                Dim tray As CableTray = CableTray.Create(PubModule.m_doc, trayLine.lineType,
                                                         New XYZ(ps(0).X / 304.8, ps(0).Y / 304.8, trayLine.Offset),
                                                         New XYZ(ps(1).X / 304.8, ps(1).Y / 304.8, trayLine.Offset), currentLevel.Id)
                tray.Parameter(BuiltInParameter.RBS_CABLETRAY_WIDTH_PARAM).Set(trayLine.Width / 304.8)
                tray.Parameter(BuiltInParameter.RBS_CABLETRAY_HEIGHT_PARAM).Set(trayLine.Height / 304.8)
                trayList.Add(tray)
            Next
        Catch ex As Exception
            okTrans.RollBack()
            AnalogButton.AnalogButton.SetOk()
            MessageBox.Show("转化失败：" & ex.Message, "提示")
            Exit Sub
        Finally
            If okTrans.GetStatus() = TransactionStatus.Started Then okTrans.Commit()
        End Try
        If trayList.Count > 0 Then
            Try
                AZFMRevit.FMPublicBLL.ConnectPipesByClassify(PubModule.m_doc, trayList)
            Catch ex As Exception
                AnalogButton.AnalogButton.SetOk()
                MessageBox.Show(ex.Message, "提示")
                Exit Sub
            End Try
            If isRedCloud Then AZFMCommMethod.CreateRedCloud(trayList, maxLength, "2")
        End If
        Dim time_r As TimeSpan = DateTime.Now.Subtract(time_0)
        MessageBox.Show("转化成功" & trayList.Count.ToString & "个桥架实例" & vbCrLf & "时间：" & time_r.Hours & "时" & time_r.Minutes & "分" & time_r.Seconds & "秒", "提示")
        AnalogButton.AnalogButton.SetOk()
        ' In pick-box mode the conversion form is shown again for another pick; otherwise both close.
        If form.isPickBox Then
            Me.Visible = False
            form.Visible = True
        Else
            Me.Close()
            form.Close()
        End If
    End Sub

    Private Sub CableTrayChangPreviewFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If Not form.isPickBox Then AnalogButton.AnalogButton.SetOk()
        If Me.Visible Then
            form.isClose = True
            form.Visible = True
        End If
    End Sub
End Class
