' A preview form that turns CAD drawing content into vertical Revit pipes. AnalysePickBox
' (graphics whose bounding box overlaps a picked box) or AnalyseZD (whole layers) fills the
' working lists: arcs from the ZL layers become pipe records, and text and other graphics from the
' ZF layers become annotations. ChangePipe() then matches them through VerticalPipeIdentify, and
' Load groups the records into grid rows with default types and levels. The rows can be edited in
' batch, renumbered or text-replaced. BtnChange raises an external event whose ChangeModel builds,
' cleans up and connects the pipes in separate transactions. Init and one Analyse call must come
' before ChangePipe(), and all of them before the form loads.
Imports FuncIxreVik
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports System.Text.RegularExpressions
Imports RebarChange
Imports ComponentFunctionLib
Imports CadLib
Imports GraphicsMathLib
Imports AZFMRevit
Imports RevitLibIxreVik
Imports BaseControlLib

Public Class VerticalPipePreviewFrm
    Implements FuncIxreVik.IModelChangeUpdata
    ''' <summary>
    ''' Layer names whose text and graphics are read by AnalyseZF, each used as a key into
    ''' allLayerCol.
    ''' </summary>
    Private ZFCol As Collection
    ''' <summary>
    ''' Layer names whose arcs are read by AnalyseZL as pipe positions, also keys into allLayerCol.
    ''' </summary>
    Private ZLCol As Collection
    ''' <summary>
    ''' Keyed by layer name; each value is a 1-based Collection of that layer's CAD elements.
    ''' </summary>
    Private allLayerCol As Collection
    Private frm As VerticaPipeChangeFrm
    ''' <summary>
    ''' Pipe records that the Analyse methods append to and ChangePipe() replaces with the
    ''' identified result; nothing clears them between calls.
    ''' </summary>
    Private pipeDatas As New List(Of AZFMDataClass)
    Private diameterTextList As New List(Of TextObjectBlock)
    Private numberTextList As New List(Of TextObjectBlock)
    Private bzLineList As New List(Of GraphicsBlock)
    ''' <summary>
    ''' Substrings that mark a text as a diameter label; because "D" and "d" are included, any text
    ''' with either letter is treated as a diameter.
    ''' </summary>
    Private bzKeys As List(Of String) = New List(Of String) From {"DN", "De", "φ", "D", "d"}
    Public Property PickedBox As PickedBox
    Private systemTypeDic As Dictionary(Of String, Autodesk.Revit.DB.ElementId)
    Private pipeTypeDic As Dictionary(Of String, Autodesk.Revit.DB.ElementId)
    Private VerPipePreviewDatas As List(Of VerticalPipePreviewDataClass)
    Private isUnlabeled As Boolean
    Private isUnnumbered As Boolean
    ''' <summary>
    ''' Shared between instances and rebuilt on every Load; each key is "floor name(elevation)" and
    ''' the value is that elevation, later read by ChangePipe when it builds pipes.
    ''' </summary>
    Public Shared elevationDic As New Dictionary(Of String, Double)
    Private Shared offsetValue As String = ""
    ''' <summary>
    ''' Only stores references; the Analyse methods and Load all depend on these values being set
    ''' first.
    ''' </summary>
    Friend Sub Init(zFCol As Collection, zLCol As Collection, allLayerCol As Collection, verticaPipeChangeFrm As VerticaPipeChangeFrm, isUnlabeled As Boolean, isUnnumbered As Boolean)
        Me.ZFCol = zFCol
        Me.ZLCol = zLCol
        Me.allLayerCol = allLayerCol
        frm = verticaPipeChangeFrm
        Me.isUnlabeled = isUnlabeled
        Me.isUnnumbered = isUnnumbered
    End Sub

    Friend Sub ChangePipe()
        ' Calls CreateNewType for every name in typeNamelsit before identification runs.
        For Each item In AZFMCommMethod.typeNamelsit
            AZFMCommMethod.CreateNewType(item)
        Next
        Dim diameter = 100.0
        ' TryParse writes 0 into diameter when parsing fails, so the default of 100 has to be
        ' assigned again; size is handled the same way with 300.
        If Not Double.TryParse(frm.txtDiameter.Text, diameter) Then diameter = 100.0
        Dim size = 300.0
        If Not Double.TryParse(frm.txtSize.Text, size) Then size = 300.0
        Dim devPipeClass = New VerticalPipeIdentify()
        ' The identifier is given all four collected lists plus the two numbers, and its result
        ' replaces pipeDatas completely.
        devPipeClass.Init(pipeDatas, diameterTextList, numberTextList, bzLineList, diameter, size)
        pipeDatas = devPipeClass.ComPipeIdentify()
        If isUnlabeled = False Then
            ' Goes from the end so that RemoveAt does not shift rows that have not been visited
            ' yet; when isUnlabeled is False, any record left without a serial number is dropped.
            For index = pipeDatas.Count - 1 To 0 Step -1
                Dim pipeData = pipeDatas(index)
                If String.IsNullOrEmpty(pipeData.SerialNumber) Then
                    pipeDatas.RemoveAt(index)
                End If
            Next
        End If
    End Sub

    Private Sub VerticalPipePreviewFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        ' With no level or no records the form shows an empty grid, and its combo boxes and
        ' dictionaries stay unfilled.
        If level Is Nothing OrElse pipeDatas.Count = 0 Then
            Exit Sub
        End If
        Dim collector = New FilteredElementCollector(m_doc)
        collector.OfClass(GetType(Plumbing.PipingSystemType))
        ' First throws on an empty list, so the document needs at least one piping system type and
        ' one pipe type.
        Dim systemitem = TryCast(collector.ToList().First, Plumbing.PipingSystemType)
        Dim collector1 = New FilteredElementCollector(m_doc)
        collector1.OfClass(GetType(Plumbing.PipeType))
        Dim pipeitem = TryCast(collector1.ToList().First, Plumbing.PipeType)
        systemTypeDic = New Dictionary(Of String, Autodesk.Revit.DB.ElementId)
        ' When several elements share a name, the first one's Id is kept, so each combo entry maps
        ' to exactly one key in its dictionary.
        For Each elem In collector
            If systemTypeDic.ContainsKey(elem.Name) Then
                Continue For
            End If
            systemTypeDic.Add(elem.Name, elem.Id)
            RepositoryItemComboBox1.Items.Add(elem.Name)
        Next
        pipeTypeDic = New Dictionary(Of String, Autodesk.Revit.DB.ElementId)
        For Each elem In collector1
            If pipeTypeDic.ContainsKey(elem.Name) Then
                Continue For
            End If
            pipeTypeDic.Add(elem.Name, elem.Id)
            RepositoryItemComboBox2.Items.Add(elem.Name)
        Next
        Dim FloorList As New List(Of FloorDefinition)
        FloorList = RevitDBOClass.GetRevitFloor(m_doc)
        elevationDic = New Dictionary(Of String, Double)
        For i = 0 To FloorList.Count - 1
            Dim curFloor = FloorList(i)
            ' For example, a floor named F2 at elevation 3.6 gives the key "F2(3.6)"; both level
            ' combos list the same keys in floor order.
            Dim key As String = curFloor.mName & "(" & curFloor.mElevation & ")"
            elevationDic.Add(key, curFloor.mElevation)
            RepositoryItemComboBox3.Items.Add(key)
            RepositoryItemComboBox4.Items.Add(key)
        Next
        ' The view level's elevation is converted from feet to metres and rounded to 3 decimals so
        ' it can be matched against the key text; with no exact match IndexOf returns -1.
        Dim curFloorIndex = elevationDic.Keys.ToList.IndexOf(level.Name & "(" & Math.Round(level.Elevation * 0.3048, 3) & ")")
        ' Traced with 3 floors: index 0 gives up = key 1 and down = key 0; index 1 gives up = key
        ' 2 and down = key 1; index 2 gives up = key 2 and down = key 1.
        Dim upLevelKey As String = If(curFloorIndex < elevationDic.Count - 1, elevationDic.Keys.ToList(curFloorIndex + 1), elevationDic.Keys.ToList(curFloorIndex))
        Dim downLevelKey As String = If(curFloorIndex >= elevationDic.Count - 1 AndAlso elevationDic.Count <> 1, elevationDic.Keys.ToList(curFloorIndex - 1), elevationDic.Keys.ToList(curFloorIndex))
        Dim upOffset As String = "0"
        ' With a single floor, the up and down keys are the same, so the top gets an offset of 100
        ' and the pipe still has length.
        upOffset = If(elevationDic.Count = 1, "100", "0")
        Dim downOffset As String = "0"
        ' Records that share layer, serial number, colour and diameter are merged into one row,
        ' and its Objs collects every arc they contain.
        Dim pipeDataDic As New Dictionary(Of (String, String, System.Drawing.Color, Double), VerticalPipePreviewDataClass)
        Dim Number = 1
        For Each pipeData In pipeDatas
            If isUnnumbered = False Then
                If String.IsNullOrEmpty(pipeData.SerialNumber) Then
                    ' When unnumbered records must stay separate, the synthetic "SerialNumber1",
                    ' "SerialNumber2"… key makes each one unique, while the row's own SerialNumber
                    ' stays empty.
                    Dim key = (pipeData.LayerName, "SerialNumber" & Number.ToString, pipeData.LayerColor, pipeData.Diameter)
                    pipeDataDic.Add(key, New VerticalPipePreviewDataClass(pipeData.Obj1, pipeData.LayerName, pipeData.LayerColor, pipeData.SerialNumber, CStr(pipeData.Diameter), systemTypeDic.Keys.First(), pipeTypeDic.Keys.First(), upOffset, downOffset, upLevelKey, downLevelKey))
                    Number += 1
                Else
                    Dim key = (pipeData.LayerName, pipeData.SerialNumber, pipeData.LayerColor, pipeData.Diameter)
                    If (pipeDataDic.ContainsKey(key)) Then
                        pipeDataDic(key).Objs.Add(pipeData.Obj1)
                    Else
                        pipeDataDic.Add(key, New VerticalPipePreviewDataClass(pipeData.Obj1, pipeData.LayerName, pipeData.LayerColor, pipeData.SerialNumber, CStr(pipeData.Diameter), systemTypeDic.Keys.First(), pipeTypeDic.Keys.First(), upOffset, downOffset, upLevelKey, downLevelKey))
                    End If
                End If
            Else
                Dim key = (pipeData.LayerName, pipeData.SerialNumber, pipeData.LayerColor, pipeData.Diameter)
                If (pipeDataDic.ContainsKey(key)) Then
                    pipeDataDic(key).Objs.Add(pipeData.Obj1)
                Else
                    pipeDataDic.Add(key, New VerticalPipePreviewDataClass(pipeData.Obj1, pipeData.LayerName, pipeData.LayerColor, pipeData.SerialNumber, CStr(pipeData.Diameter), systemTypeDic.Keys.First(), pipeTypeDic.Keys.First(), upOffset, downOffset, upLevelKey, downLevelKey))
                End If
            End If
        Next
        ' The count shown is identified arcs (pipeDatas), which can be more than the number of
        ' grid rows.
        Label1.Text = "成功识别立管" & pipeDatas.Count.ToString & "个"
        VerPipePreviewDatas = pipeDataDic.Values.ToList
        Dim sortIns As New SortVerPipeCompare
        ' Rows are ordered by SortVerPipeCompare before binding, so grid row indexes follow that
        ' order.
        VerPipePreviewDatas.Sort(sortIns)
        GridControl1.DataSource = VerPipePreviewDatas
        GridView1.RefreshData()
    End Sub

    ''' <summary>
    ''' Reached through the Revit event handler set up in BtnChange_Click. Each phase has its own
    ''' transaction, and the Finally blocks commit even after an exception, so every later phase
    ''' finds the transaction closed and can start it again.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        BaseControlLib.Progress.MarqueeProgress.Start()
        BaseControlLib.Progress.MarqueeProgress.SetTipInfo("正在生成构件，请稍等。")
        Dim startTime As Date = System.DateTime.Now
        Dim tx = New Transaction(m_doc, "Recognition Pipe")
        Try
            tx.Start()
            Dim loadFailSharelist = RevitCPUClass.GetPojectFamily()
            ' The list from GetPojectFamily is passed to LoadFamily together with
            ' AZFMCommMethod.loadFamily and a category-name literal.
            RevitCPUClass.LoadFamily(loadFailSharelist, AZFMCommMethod.loadFamily, "管道配件")
        Catch ex As Exception

        Finally
            tx.Commit()
        End Try

        Try
            tx.Start()
            ' Must run before pipes are created, because it reads the pipe types from the current
            ' grid rows.
            PreferenceManager()
        Catch ex As Exception

        Finally
            tx.Commit()
        End Try

        Dim floorLevel = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If floorLevel Is Nothing Then
            Progress.MarqueeProgress.close()
            Exit Sub
        End If
        ' A level above the active one is required; without it the method closes the progress bar
        ' and returns, but the family and preference phases have already been committed.
        Dim nextFloorLevel = RevitCPUClass.GetNextFloorLevel(m_doc, floorLevel)
        If nextFloorLevel Is Nothing Then
            Progress.MarqueeProgress.close()
            Exit Sub
        End If
        ' The storey height in Revit internal feet. ChangePipe receives it ByRef and raises it to
        ' the highest top-level elevation in feet; SetViewPlan then uses the result.
        Dim thick = nextFloorLevel.Elevation - floorLevel.Elevation
        Dim exitsPipeColl = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(Plumbing.Pipe)).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_PipeCurves)
        Dim exitsPipeList As New List(Of Element)
        Dim levelcollector = New FilteredElementCollector(m_doc)
        Dim llevels = levelcollector.OfClass(GetType(Level)).ToElements.ToList
        ' Keeps only the pipes in the active view whose resolved level has the same integer id as
        ' the view's level.
        For Each exitsElement In exitsPipeColl
            Dim findLevel = RevitLibIxreVik.RevitFloorClass.GetElemenetElevation(m_doc, exitsElement, llevels, Nothing)
            If findLevel.Id.IntegerValue = m_doc.ActiveView.GenLevel.Id.IntegerValue Then
                exitsPipeList.Add(exitsElement)
            End If
        Next
        Dim pipes As New List(Of MEPCurve)
        Try
            tx.Start()
            AZFMCommMethod.AddSharedParameter()
            ' If creation throws part way, ChangePipe still returns the pipes made so far, and the
            ' commit keeps them.
            pipes = ChangePipe(VerPipePreviewDatas, thick)
        Catch ex As Exception

        Finally
            tx.Commit()
        End Try
        Dim hisPipeList = AZFMCommMethod.GetVerticalPipe()
        ' Existing pipes on this level that are not in GetVerticalPipe's list are kept as
        ' connection candidates next to the new pipes.
        Dim delExitsItem = exitsPipeList.Where(Function(x) hisPipeList.Exists(Function(k) k.Id = x.Id) = False).ToList
        Dim conPipeList As New List(Of MEPCurve)
        conPipeList.AddRange(delExitsItem.Select(Function(x) CType(x, MEPCurve)))
        conPipeList.AddRange(pipes)
        ' Called after conPipeList has been built, with the new pipes and the earlier vertical
        ' pipes.
        AZFMCommMethod.DeleExistInstanceByOver(pipes, hisPipeList)
        Try
            ' Connection runs only when at least one pipe was created; any failure is ignored so
            ' the view step still runs.
            If (pipes IsNot Nothing AndAlso pipes.Count > 0) Then
                AZFMRevit.FMPublicBLL.ConnectPipesByClassify(m_doc, conPipeList)
            End If

        Catch ex As Exception

        End Try
        Try
            tx.Start()
            RevitCPUClass.SetViewPlan(4, thick, 0)
        Catch ex As Exception

        Finally
            tx.Commit()
        End Try
        Progress.MarqueeProgress.close()
        Dim endTime As Date = System.DateTime.Now
        Dim ts As TimeSpan = endTime.Subtract(startTime)
        ' Only the hour, minute and second fields are shown; for example, 75 seconds reads as 0, 1
        ' and 15.
        MessageBox.Show("转化成功" & pipes.Count.ToString & "个管道实例" & vbCrLf & "时间：" & ts.Hours & "时" & ts.Minutes & "分" & ts.Seconds & "秒", "提示")
        ' The parent is made visible before Close, so the FormClosing handler leaves it open.
        frm.Visible = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds one vertical pipe per arc in each row. Rows whose system or pipe type name is not in
    ''' the dictionaries are skipped. The outer Try means a throw (a level key that is missing, an
    ''' offset that is not numeric) ends the loop and returns the pipes built up to that point.
    ''' </summary>
    Private Function ChangePipe(PipeDatas As List(Of VerticalPipePreviewDataClass), ByRef maxOffset As Double) As List(Of MEPCurve)
        Dim resPipes As New List(Of MEPCurve)
        Try
        For index = 0 To PipeDatas.Count - 1
            Dim currPipeData = PipeDatas(index)
            Dim objs = currPipeData.Objs
            Dim PipingSystemTypeId As Autodesk.Revit.DB.ElementId = Nothing
            If systemTypeDic.TryGetValue(currPipeData.SystemType, PipingSystemTypeId) = False Then
                Continue For
            End If
            Dim PipeTypeId As Autodesk.Revit.DB.ElementId = Nothing
            If pipeTypeDic.TryGetValue(currPipeData.PipeType, PipeTypeId) = False Then
                Continue For
            End If
            For Each obj In objs
                If obj Is Nothing OrElse TypeOf (obj) IsNot ArcBlock Then
                    Continue For
                End If
                ' The pipe's plan position is the centre of the arc's bounding rectangle.
                Dim centerPt = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                Dim upLevelValue = elevationDic(currPipeData.UpLevel.ToString)
                ' Elevations below 1000 are taken as metres and scaled to millimetres; for
                ' example, 3.6 becomes 3600, and with UpOffset "100" it becomes 3700, which
                ' divided by 304.8 gives about 12.14 feet.
                If (upLevelValue < 1000) Then upLevelValue = upLevelValue * 1000
                ' maxOffset is compared before the offset is added, so it follows the level
                ' elevation only.
                If maxOffset < upLevelValue / 304.8 Then maxOffset = upLevelValue / 304.8
                upLevelValue = upLevelValue + CDbl(currPipeData.UpOffset)
                Dim downLevelValue = elevationDic(currPipeData.DownLevel.ToString)
                If (downLevelValue < 1000) Then downLevelValue = downLevelValue * 1000
                downLevelValue = downLevelValue + CDbl(currPipeData.DownOffset)
                Dim curve As Curve = Nothing
                Dim upPt = New XYZ(GraphicsMathLib.Unit.CovertToYC(centerPt.X), GraphicsMathLib.Unit.CovertToYC(centerPt.Y), upLevelValue / 304.8)
                Dim bottomPt = New XYZ(GraphicsMathLib.Unit.CovertToYC(centerPt.X), GraphicsMathLib.Unit.CovertToYC(centerPt.Y), downLevelValue / 304.8)
                ' The line runs from the top point down to the bottom point, both at the same
                ' converted XY.
                curve = Line.CreateBound(upPt, bottomPt)
                Dim newPipe = AZFMCommMethod.DrawPipe(m_doc, curve, PipingSystemTypeId, PipeTypeId)
                ' VerticaAddParameter receives the new pipe with the row's diameter text and
                ' serial number, and its return value goes into the result list.
                resPipes.Add(VerticaExtension.VerticaAddParameter(newPipe, currPipeData.Diameter, currPipeData.SerialNumber))

            Next

        Next
        Catch ex As Exception

        End Try
        Return resPipes
    End Function

    ''' <summary>
    ''' Maps each distinct pipe type id to the first keyword its name contains, tested in order PVC,
    ''' 标准, 镀锌钢. A type containing none of them gets no call, and an unknown type name throws from
    ''' the dictionary lookup.
    ''' </summary>
    Private Sub PreferenceManager()
        Dim dic As New Dictionary(Of Autodesk.Revit.DB.ElementId, String)
        For i = 0 To GridView1.RowCount - 1
            Dim pipeData = CType(GridView1.GetRow(i), VerticalPipePreviewDataClass)
            Dim pipeTypeName As String = pipeData.PipeType
            If dic.ContainsKey(pipeTypeDic(pipeTypeName)) = False Then
                If pipeTypeName.Contains("PVC") Then
                    dic.Add(pipeTypeDic(pipeTypeName), "PVC")
                ElseIf pipeTypeName.Contains("标准") Then
                    dic.Add(pipeTypeDic(pipeTypeName), "标准")
                ElseIf pipeTypeName.Contains("镀锌钢") Then
                    dic.Add(pipeTypeDic(pipeTypeName), "镀锌钢")
                End If
            End If
        Next
        For Each item In dic.Keys
            AZFMCommMethod.SetPreferenceManager(item, dic(item))
        Next
    End Sub

    Private Sub GridView1_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles GridView1.RowCellStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        If View Is Nothing Then Exit Sub
        If e.Column.FieldName = "LayerColor" Then
            Dim pipeData = CType(GridView1.GetRow(e.RowHandle), VerticalPipePreviewDataClass)
            Dim color As System.Drawing.Color = pipeData.LayerColor
            ' Setting the back and fore colours to the same value turns the colour cell into a
            ' solid swatch with no readable text.
            e.Appearance.BackColor = color
            e.Appearance.ForeColor = color
        End If
    End Sub

    Private Sub btnAllin_Click(sender As Object, e As EventArgs) Handles btnAllin.Click
        Me.GridView1.SelectAll()
    End Sub

    Private Sub btnNoAllin_Click(sender As Object, e As EventArgs) Handles btnNoAllin.Click
        For i As Integer = 0 To GridView1.RowCount - 1 Step +1
            Me.GridView1.UnselectRow(i)
        Next
    End Sub

    ''' <summary>
    ''' Shows a batch-edit dialog pre-filled with values shared by the selected rows; a field whose
    ''' values differ is pre-filled with the 不进行替换 sentinel.
    ''' </summary>
    Private Sub btnBatch_Click(sender As Object, e As EventArgs) Handles btnBatCh.Click
        If Me.GridView1.SelectedRowsCount <= 0 Then
            Exit Sub
        End If
        Dim frm As New VerticaBacthForm
        ' The dialog branch runs only when PublicMethod.IsFromOpen returns False for the new form.
        If Not PublicMethod.IsFromOpen(frm) Then
            Dim valueList = {New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String)}
            ' Each position in props matches the same position in valueList and resultList, so all
            ' three arrays must stay in the same order.
            Dim props = {"Diameter", "UpOffset", "DownOffset", "SystemType", "PipeType", "UpLevel", "DownLevel"}
            Dim selects = Me.GridView1.GetSelectedRows
            For Each index In selects
                For j = 0 To props.Length - 1 Step +1
                    Dim value = GridView1.GetRowCellValue(index, props(j))
                    If value Is Nothing Then Continue For
                    valueList(j).Add(value.ToString)
                Next

            Next
            Dim resultList As String() = {"diameterValue", "offsetUValue", "offsetDValue", "systemtypeValue", "pipetypeValue", "uplevelValue", "downlevelValue"}
            For j = 0 To resultList.Length - 1 Step +1
                ' For example, diameters "100" and "100" pre-fill "100", while "100" and "150"
                ' give the sentinel; when every value is Nothing, Distinct.Count is 0 and the
                ' sentinel is used too.
                resultList(j) = If(valueList(j).Distinct.Count = 1, valueList(j).First, "不进行替换")
            Next
            frm.Init(systemTypeDic, pipeTypeDic, resultList(0), resultList(1), resultList(2), resultList(3), resultList(4), resultList(5), resultList(6))
            If frm.ShowDialog() = DialogResult.OK Then
                For Each index In selects
                    Dim pipeData = CType(Me.GridView1.GetRow(index), VerticalPipePreviewDataClass)
                    If frm.systemType <> "不进行替换" Then
                        pipeData.SystemType = frm.systemType
                    End If
                    If frm.pipeType <> "不进行替换" Then
                        pipeData.PipeType = frm.pipeType
                    End If
                    If frm.newDiameterValue <> "不进行替换" Then
                        pipeData.Diameter = frm.newDiameterValue
                    End If
                    ' Offsets and levels also skip empty strings; system type, pipe type and
                    ' diameter are checked only against the sentinel.
                    If (Not String.IsNullOrEmpty(frm.upoffset)) AndAlso frm.upoffset <> "不进行替换" Then
                        pipeData.UpOffset = frm.upoffset
                    End If
                    If (Not String.IsNullOrEmpty(frm.bottomoffset)) AndAlso frm.bottomoffset <> "不进行替换" Then
                        pipeData.DownOffset = frm.bottomoffset
                    End If
                    If (Not String.IsNullOrEmpty(frm.uplevel)) AndAlso frm.uplevel <> "不进行替换" Then
                        pipeData.UpLevel = frm.uplevel
                    End If
                    If (Not String.IsNullOrEmpty(frm.bottomlevel)) AndAlso frm.bottomlevel <> "不进行替换" Then
                        pipeData.DownLevel = frm.bottomlevel
                    End If
                Next
            End If
        End If
        ' Rebinding the list makes the grid show the edited row objects.
        GridControl1.DataSource = VerPipePreviewDatas
        GridView1.RefreshData()
    End Sub

    Private Sub btnChangeText_Click(sender As Object, e As EventArgs) Handles btnChangeText.Click
        Dim selects = Me.GridView1.GetSelectedRows
        If selects.Length = 0 Then
            MessageBox.Show("请选择需要修改的行。")
            Exit Sub
        End If
        Dim numberfrm As New NumberChangeForm
        If numberfrm.ShowDialog = DialogResult.OK Then
            For Each index In selects
                Dim dtlParam = CType(Me.GridView1.GetRow(index), VerticalPipePreviewDataClass)
                If Not String.IsNullOrEmpty(dtlParam.SerialNumber) Then
                    ' The prefix and suffix wrap the existing number; for example, prefix "W" and
                    ' suffix "a" turn "J1" into "WJ1a". An empty number becomes just prefix plus
                    ' suffix.
                    dtlParam.SerialNumber = numberfrm.prefixStr & dtlParam.SerialNumber & numberfrm.suffixStr
                Else
                    dtlParam.SerialNumber = numberfrm.prefixStr & numberfrm.suffixStr
                End If
            Next
        End If
        GridView1.RefreshData()
    End Sub

    ''' <summary>
    ''' Applies to every row, not only the selected ones. An empty search text or a cancelled dialog
    ''' changes nothing.
    ''' </summary>
    Private Sub btnReplace_Click(sender As Object, e As EventArgs) Handles btnReplace.Click
        Dim frm As New ReplaceTextForm
        Dim res = frm.ShowDialog()
        If res <> DialogResult.OK OrElse String.IsNullOrEmpty(frm.Content) Then Exit Sub
        For Each singleItem In VerPipePreviewDatas
            '编号
            Dim SerialNumber = singleItem.SerialNumber
            If Not String.IsNullOrEmpty(SerialNumber) AndAlso SerialNumber.Contains(frm.Content) Then
                singleItem.SerialNumber = SerialNumber.Replace(frm.Content, frm.Replace)
            End If
            '直径
            Dim d = singleItem.Diameter
            If Not String.IsNullOrEmpty(d) AndAlso d.Contains(frm.Content) Then
                Dim new_diameter = d.Replace(frm.Content, frm.Replace)
                ' A diameter is replaced only when the result is a whole number of at most 4
                ' digits; for example, "100" becoming "200" is kept, while "10000" or "" is
                ' rejected.
                If StrValidity(new_diameter, 4) Then
                    singleItem.Diameter = new_diameter
                End If
            End If
        Next
        GridControl1.DataSource = VerPipePreviewDatas
        GridView1.RefreshData()
    End Sub

    ''' <summary>
    ''' Accepts integer text with at most MaxLen digits: "0" passes, "0123", "1.5", "+3" and "12-"
    ''' fail, and a leading minus as in "-5" passes.
    ''' </summary>
    Private Function StrValidity(ByVal text As String, ByVal MaxLen As Integer) As Boolean
        If text Is Nothing Then
            Return False
        End If
        If IsNumeric(text) = False OrElse text.Contains(".") OrElse text.Contains("+") OrElse (text.Length > 1 AndAlso text.First() = "0") OrElse text.Last() = "-" Then
            Return False
        End If
        ' The minus sign is removed before counting, so only digits count toward MaxLen.
        text = Regex.Replace(text, "[^0-9]+", "")
        If text.Length > MaxLen Then
            Return False
        End If

        Return True
    End Function

    Private Sub BtnBack_Click(sender As Object, e As EventArgs) Handles BtnBack.Click
        frm.Visible = True
        Me.Close()
    End Sub

    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        ' Registers this form as the handler's IModelChangeUpdata target and raises event 1, so
        ' the handler can call back into ChangeModel.
        PubModule.m_RevitHandler.mIObj = Me
        PubModule.m_RevitHandler.EventRaise(1)
    End Sub

    Private Sub PipePreviewFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing the preview while the parent is still hidden also closes the parent; the Back
        ' and convert paths show it first so that it stays open.
        If (Not frm.Visible) Then
            frm.Close()
        End If
    End Sub
    ''' <summary>
    ''' Only arcs become pipe records. The Revit colour is copied by its RGB components; when there
    ''' is none, colorValue stays the default System.Drawing.Color.
    ''' </summary>
    Private Sub AnalyseZL(obj As GraphicsBlock, layername As String, color As Color)
        If TypeOf obj IsNot ArcBlock Then Exit Sub
        Dim colorValue As System.Drawing.Color
        If color IsNot Nothing Then
            colorValue = System.Drawing.Color.FromArgb(color.Red, color.Green, color.Blue)
        End If
        Dim pipeData = New AZFMDataClass(obj, layername, colorValue)
        pipeDatas.Add(pipeData)
    End Sub
    Private Sub AnalyseZF(ByVal obj As GraphicsBlock)
        If obj Is Nothing Then Exit Sub
        If TypeOf obj Is TextObjectBlock Then
            Dim textObject = CType(obj, TextObjectBlock)
            If bzKeys.Exists(Function(x) textObject.TextStr.Contains(x)) Then
                diameterTextList.Add(textObject)
            ElseIf Not String.IsNullOrEmpty(Regex.Replace(textObject.TextStr, "[\u4e00-\u9fa5]", "")) Then
                ' Overwrites the CAD text block's own TextStr with the stripped text.
                textObject.TextStr = Regex.Replace(textObject.TextStr, "[\u4e00-\u9fa5]", "")
                numberTextList.Add(textObject)
            End If
        Else
            ' Every graphic that is not text, whatever its type, is kept as a line candidate for
            ' identification.
            bzLineList.Add(obj)
        End If
    End Sub

    ''' <summary>
    ''' Collects only elements whose bounding rectangle overlaps mbr, with the ZF layers first and
    ''' then ZL. The Collections are 1-based, and layers missing from allLayerCol or empty are
    ''' skipped.
    ''' </summary>
    Public Sub AnalysePickBox(mbr As MBRDoubleVar)
        If ZFCol IsNot Nothing Then
            For i = 1 To ZFCol.Count
                Dim keyStr = CStr(ZFCol.Item(i))
                If allLayerCol.Contains(keyStr) = False OrElse allLayerCol(keyStr) Is Nothing Then Continue For
                Dim curGrapCol = CType(allLayerCol(keyStr), Microsoft.VisualBasic.Collection)
                If curGrapCol Is Nothing OrElse curGrapCol.Count = 0 Then Continue For
                For j = 1 To curGrapCol.Count
                    Dim curGrapOfElem = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(curGrapCol(j))
                    If curGrapOfElem Is Nothing Then Continue For
                    Dim curGrapMbr = CADCommGraphyClass.GetGraphyMBR(curGrapOfElem)
                    If curGrapMbr Is Nothing Then Continue For
                    If OverlayClass.IsMbrOver(mbr, curGrapMbr) Then
                        AnalyseZF(curGrapOfElem)
                    End If
                Next
            Next
        End If
        If Me.ZLCol IsNot Nothing Then
            For i = 1 To ZLCol.Count
                Dim keyStr = CStr(ZLCol.Item(i))
                If allLayerCol.Contains(keyStr) = False OrElse allLayerCol(keyStr) Is Nothing Then Continue For
                Dim curGrapCol = CType(allLayerCol(keyStr), Microsoft.VisualBasic.Collection)
                If curGrapCol Is Nothing OrElse curGrapCol.Count = 0 Then Continue For
                Dim colorValue As Color = Nothing
                ' The colour is looked up once per layer; when the layer has no entry, colorValue
                ' stays Nothing and AnalyseZL uses the default colour.
                FuncIxreVik.RevitDwgClass.ColorDic.TryGetValue(keyStr, colorValue)
                For j = 1 To curGrapCol.Count
                    Dim curGrapOfElem = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(curGrapCol(j))
                    If curGrapOfElem Is Nothing Then Continue For
                    Dim curGrapMbr = CADCommGraphyClass.GetGraphyMBR(curGrapOfElem)
                    If curGrapMbr Is Nothing Then Continue For
                    If OverlayClass.IsMbrOver(mbr, curGrapMbr) Then
                        AnalyseZL(curGrapOfElem, keyStr, colorValue)
                    End If
                Next
            Next

        End If
    End Sub
    ''' <summary>
    ''' Same as AnalysePickBox but with no overlap test, so every element on the chosen layers is
    ''' collected. The order of the two layer groups does not affect the result, because they fill
    ''' separate lists.
    ''' </summary>
    Public Sub AnalyseZD()
        If ZLCol IsNot Nothing Then
            For i = 1 To ZLCol.Count
                Dim keyStr As String = CType(ZLCol.Item(i), String)
                If allLayerCol.Contains(keyStr) = False OrElse allLayerCol(keyStr) Is Nothing Then Continue For
                Dim curGrapCol = CType(allLayerCol(keyStr), Microsoft.VisualBasic.Collection)
                If curGrapCol Is Nothing OrElse curGrapCol.Count = 0 Then
                    Continue For
                End If
                Dim colorValue As Color = Nothing
                FuncIxreVik.RevitDwgClass.ColorDic.TryGetValue(keyStr, colorValue)
                For j = 1 To curGrapCol.Count
                    Dim curGrapOfElem = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(curGrapCol(j))
                    If curGrapOfElem Is Nothing Then Continue For
                    AnalyseZL(curGrapOfElem, keyStr, colorValue)
                Next
            Next
        End If
        If ZFCol IsNot Nothing Then
            For i = 1 To ZFCol.Count
                Dim keyStr As String = CType(ZFCol.Item(i), String)
                If allLayerCol.Contains(keyStr) = False OrElse allLayerCol(keyStr) Is Nothing Then Continue For
                Dim curGrapCol = CType(allLayerCol(keyStr), Microsoft.VisualBasic.Collection)
                If curGrapCol Is Nothing OrElse curGrapCol.Count = 0 Then Continue For
                For j = 1 To curGrapCol.Count
                    Dim curGrapOfElem = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(curGrapCol(j))
                    If curGrapOfElem Is Nothing Then Continue For
                    AnalyseZF(curGrapOfElem)
                Next
            Next
        End If
    End Sub

End Class
