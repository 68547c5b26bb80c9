' Turns CAD drawing entities into Revit horizontal pipes. The caller passes layer collections to
' Init, then fills the data lists with AnalysePickBox (entities whose bounding rectangle overlaps
' a picked box) or AnalyseZD (every entity on those layers), then calls ChangePipe, which hands
' the pipe segments, diameter texts and leader lines to PipeIdentify. On load the identified
' segments are grouped into grid rows by layer, color and diameter, each row with an editable
' system type, pipe type and offset. The Change button raises a Revit external event with this
' form as its target, and ChangeModel then loads fittings, sets routing preferences, draws the
' pipes in transactions and reconciles and connects them with the pipes already on the current
' level.
Imports Autodesk.Revit.UI
Imports CADIntoLibIxreVik.RevitTransCadGraphy
Imports CadLib
Imports FuncIxreVik
Imports GraphicsMathLib
Imports RebarChange
Imports System.Collections.Generic
Imports System.Linq
Imports AZFMRevit
Imports AZFMRevit.Model
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports BaseControlLib.Progress
Imports AZFMRevit.BLL
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Electrical

Public Class PipePreviewFrm
    Implements IModelChangeUpdata
    ''' <summary>
    ''' Names of the layers whose entities are read as diameter annotations; each name is looked up
    ''' in allLayerCol, which maps a layer name to a Collection of that layer's entities.
    ''' </summary>
    Dim ZFCol As Collection
    ''' <summary>
    ''' Names of the layers whose entities become pipe segments through AnalyseZL.
    ''' </summary>
    Dim ZLCol As Collection
    Dim allLayerCol As Collection
    Private frm As PipeChangeFrm
    Dim pipeDatas As New List(Of AZFMDataClass)
    Dim bzTextList As New List(Of TextObjectBlock)
    Dim bzLineList As New List(Of GraphicsBlock)
    ''' <summary>
    ''' A text is kept as an annotation when it contains any of these substrings; because "D" and
    ''' "d" are in the list, any text containing either letter qualifies.
    ''' </summary>
    Dim bzKeys As New List(Of String) From {
         "DN", "De", "φ", "D", "d"}
    Property PickedBox As Autodesk.Revit.UI.Selection.PickedBox
    Dim systemTypeDic As Dictionary(Of String, ElementId)
    Dim pipeTypeDic As Dictionary(Of String, ElementId)
    Dim previewDataList As List(Of PipePreviewDataClass)
    ''' <summary>
    ''' Shared by every instance of the form; set on load from the floor height and used as the
    ''' starting offset, in millimetres, of each new row.
    ''' </summary>
    Dim Shared offsetValue As String = ""
    Friend Sub Init(zfLayerCol As Collection, ZLCol As Collection, allLayerCol As Collection, pipeChangeFrm As PipeChangeFrm)
        Me.ZFCol = zfLayerCol
        Me.ZLCol = ZLCol
        Me.allLayerCol = allLayerCol
        Me.frm = pipeChangeFrm
    End Sub

    ''' <summary>
    ''' Runs after the Analyse calls have filled pipeDatas, bzTextList and bzLineList; the result of
    ''' PipeIdentify replaces pipeDatas, which the Load handler then groups.
    ''' </summary>
    Public Sub ChangePipe()
        For Each item As String In AZFMCommMethod.typeNamelsit
            AZFMCommMethod.CreateNewType(item)
        Next
        '判断图样比例
        Dim maxLen As Double = 1000
        ' TryParse writes 0 into its output on failure, so the default has to be restored
        ' explicitly; otherwise an empty or non-numeric box would pass 0 to PipeIdentify.
        If Not Double.TryParse(Me.frm.txtMaxLen.Text, maxLen) Then maxLen = 1000
        Dim duan As Double = 100
        If Not Double.TryParse(Me.frm.txtDiameter.Text, duan) Then duan = 100
        '获取所有竖直管
        Dim allPipeList = AZFMCommMethod.GetVerticalPipe()
        '转化成graphic  note 快分类需要传入汇总线
        Dim allLineList As New List(Of GraphicsBlock)
        ' Each vertical pipe's location curve is converted to a line or arc graphic and handed to
        ' PipeIdentify together with the drawing data.
        For Each item In allPipeList
            Dim baseCueve = CType(item.Location, LocationCurve).Curve
            allLineList.Add(GetLineOrArc_Curev(baseCueve))
        Next
        Dim pipeIdentify As New PipeIdentify
        pipeIdentify.Init(Me.pipeDatas, bzTextList, bzLineList, allLineList, maxLen, duan)
        pipeDatas = pipeIdentify.ComPipeIdentify()
    End Sub

    Private Sub PipePreviewFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With no identified segments the form opens with an empty grid and empty type lists.
        If pipeDatas.Count = 0 Then
            Return
        End If
        '获取排水系统类型
        Dim pipingFilter As New FilteredElementCollector(PubModule.m_doc)
        pipingFilter.OfClass(GetType(PipingSystemType))

        Dim pipingType = TryCast(pipingFilter.ToList().First(), PipingSystemType)
        '获取水管类型
        Dim pipeFilter As New FilteredElementCollector(PubModule.m_doc)
        pipeFilter.OfClass(GetType(PipeType))
        Dim firstPipeType = TryCast(pipeFilter.ToList().First(), PipeType)
        '获取层高
        Dim curLevel = RevitCPUClass.GetFloorLevel(PubModule.m_doc, PubModule.m_doc.ActiveView.GenLevel)
        If curLevel Is Nothing Then
            Return
        End If
        Dim nextLevel = RevitCPUClass.GetNextFloorLevel(PubModule.m_doc, curLevel)
        ' Offset example: if the next level is 3 m above the current one, the elevations differ by
        ' about 9.8425 ft; times 304.8 gives 3000 mm, minus 500 gives 2500. With no next level, or
        ' levels at the same height, the offset falls back to 3000 mm.
        If nextLevel Is Nothing Then
            offsetValue = 3000.ToString()
        Else
            If nextLevel.Elevation - curLevel.Elevation = 0 Then
                offsetValue = 3000.ToString()
            Else
                offsetValue = (CInt((nextLevel.Elevation - curLevel.Elevation) * 304.8) - 500).ToString()
            End If
        End If
        ' Type names are deduplicated: when two system types share a name, only the first one
        ' collected keeps its ElementId, and the name appears once in the grid's combo box.
        systemTypeDic = New Dictionary(Of String, ElementId)
        Dim PipePreviewDataDic As New Dictionary(Of (String, System.Drawing.Color, Double), PipePreviewDataClass)
        For Each item In pipingFilter
            If systemTypeDic.ContainsKey(item.Name) Then
                Continue For
            Else
                systemTypeDic.Add(item.Name, item.Id)
                Me.RepositoryItemComboBox1.Items.Add(item.Name)
            End If
        Next
        pipeTypeDic = New Dictionary(Of String, ElementId)
        For Each item In pipeFilter
            If pipeTypeDic.ContainsKey(item.Name) Then
                Continue For
            Else
                pipeTypeDic.Add(item.Name, item.Id)
                Me.RepositoryItemComboBox2.Items.Add(item.Name)
            End If
        Next
        ' Segments with the same layer, layer color and diameter share one row, whose Objs
        ' collects their graphics; a new row starts with the first system type name, the first
        ' pipe type name and the computed offset.
        For Each item In pipeDatas
            Dim key = (item.LayerName, item.LayerColor, item.Diameter)
            If PipePreviewDataDic.ContainsKey(key) Then
                PipePreviewDataDic(key).Objs.Add(item.Obj1)
            Else
                PipePreviewDataDic.Add(key, New PipePreviewDataClass(item.Obj1, item.LayerName, item.LayerColor, CStr(item.Diameter), systemTypeDic.Keys.First(), pipeTypeDic.Keys.First(), offsetValue))
            End If
        Next
        ' The count shown is of identified segments, not of grid rows.
        Me.Label1.Text = "成功识别管道系统构件" + pipeDatas.Count.ToString() + "个"
        previewDataList = PipePreviewDataDic.Values.ToList()
        ' The grid is bound to previewDataList itself, so edits made through the grid change the
        ' same row objects that ChangeModel later passes to RecognitionPipe.
        Dim sort = New SortPipeCompare
        previewDataList.Sort(sort)
        Me.GridControl1.DataSource = previewDataList
        Me.GridView1.RefreshData()
    End Sub

    Private Sub GridView1_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles GridView1.RowCellStyle
        Dim viewTemp = TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        If viewTemp IsNot Nothing Then
            If e.Column.FieldName = "LayerColor" Then
                Dim row = CType(Me.GridView1.GetRow(e.RowHandle), PipePreviewDataClass)
                Dim cellColor = row.LayerColor
                ' Back and fore colors are both set to the layer color, so the LayerColor cell
                ' shows a plain swatch instead of readable text.
                e.Appearance.BackColor = cellColor
                e.Appearance.ForeColor = cellColor
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts the Revit layer color to a System.Drawing color (Color.Empty when no color was
    ''' found), splits arcs into chords and records each piece as one segment.
    ''' </summary>
    Private Sub AnalyseZL(obj As GraphicsBlock, layername As String, layerColor As Autodesk.Revit.DB.Color)
        Dim C = System.Drawing.Color.Empty
        If layerColor IsNot Nothing Then
            C = System.Drawing.Color.FromArgb(layerColor.Red, layerColor.Green, layerColor.Blue)
        End If
        Dim compS = CutLineBySubsection(obj, CDbl(frm.txtSubsection.Text))
        For Each item In compS
            Dim dataObj = New AZFMDataClass(item, layername, C)
            pipeDatas.Add(dataObj)
        Next
    End Sub

    ''' <summary>
    ''' Only arcs are split; any other graphic, and an arc shorter than SubsectionValue, comes back
    ''' as a one-item list. Example: an arc 250 long with SubsectionValue 100 gives nCount = 3 and a
    ''' step of about 0.333; interior points are sampled at parameters 0.333 and 0.667, so the array
    ''' holds the two end points plus two interior points and yields three chords.
    ''' </summary>
    Private Function CutLineBySubsection(ByVal obj As GraphicsBlock, ByVal SubsectionValue As Double) As List(Of GraphicsBlock)

        If TryCast(obj, ArcBlock) Is Nothing Then
            Return New List(Of GraphicsBlock) From {
                obj
            }
        End If
        Dim newLine As New List(Of GraphicsBlock)
        Dim BegPoint As New PointDouble
        Dim EndPoint As New PointDouble
        obj.GetBegEndPoint(BegPoint, EndPoint)
        If obj.CalcLen() >= SubsectionValue Then
            Dim nCount As Integer = Math.Ceiling(obj.CalcLen() / SubsectionValue)

            If nCount <= 0 Then
                Return newLine
            End If
            Dim step1 As Double = 1.0 / nCount
            Dim ren1 As Double
            ' The begin and end points come first and interior points are appended after them;
            ' chords are then built between consecutive entries of the array as MinPointToX leaves
            ' it.
            Dim pointArr = New CadLib.PointDouble() {BegPoint, EndPoint}


            Dim stepVar As Double = step1

            Dim ren As Double = stepVar
            Dim test = ren >= 0.0

            ren1 = stepVar
            ' Stopping at 0.9999 instead of 1 means an accumulated step that drifts to just under
            ' 1 does not add a duplicate of the end point, which is already in the array.
            Do While If(test, ren1 <= 0.9999, ren1 >= 0.9999)

                Dim CP = GraphicsMathLib.ComponentMath.GetPointOnLineArc(obj, ren1)
                If pointArr Is Nothing Then
                    ReDim pointArr(0)
                Else
                    ReDim Preserve pointArr(pointArr.Length)
                End If
                pointArr(pointArr.Length - 1) = CP
                ren1 = ren1 + stepVar
            Loop
            GraphicsMathLib.ComponentMath.MinPointToX(pointArr)
            ' Each pair of consecutive points becomes one straight graphic, so n points give n - 1
            ' segments.
            For I As Integer = 1 To pointArr.Length - 1
                newLine.Add(LayerObjectClass.ConstructGraphy(pointArr(I - 1), pointArr(I)))
            Next
        Else
            newLine.Add(obj)
        End If
        Return newLine
    End Function

    ''' <summary>
    ''' Texts lacking every bzKeys substring are dropped; every non-text graphic, whatever its
    ''' shape, is kept as a possible leader line.
    ''' </summary>
    Private Sub AnalyseZF(obj As GraphicsBlock)
        If obj Is Nothing Then
            Exit Sub
        End If
        If TypeOf obj Is TextObjectBlock Then
            Dim box = CType(obj, TextObjectBlock)
            If bzKeys.Exists(Function(x) box.TextStr.Contains(x)) = False Then Exit Sub
            bzTextList.Add(box)
        Else
            bzLineList.Add(obj)
        End If
    End Sub

    ''' <summary>
    ''' Collects only entities whose bounding rectangle overlaps mbr; annotation layers feed
    ''' AnalyseZF and pipe layers feed AnalyseZL. Layers missing from allLayerCol or empty are
    ''' skipped, as are entities that fail conversion or have no bounding rectangle.
    ''' </summary>
    Public Sub AnalysePickBox(mbr As MBRDoubleVar)
        If Me.ZFCol IsNot Nothing Then
            ' VB Collection indexes start at 1, hence 1 To Count.
            For N As Integer = 1 To ZFCol.Count
                '找到相应图层中的实体集合列表
                Dim layerName As String = ZFCol(N)
                If allLayerCol.Contains(layerName) Then
                    If allLayerCol.Item(layerName) Is Nothing Then Continue For
                    Dim colObjs = CType(allLayerCol.Item(layerName), Collection)
                    If colObjs Is Nothing Then Continue For
                    If colObjs.Count = 0 Then Continue For
                    For I As Integer = 1 To colObjs.Count
                        Dim obj = CADConvertClass.GetGraphyByGJElem(colObjs(I))
                        If obj Is Nothing Then Continue For
                        Dim tmbr As MBRDoubleVar = CADCommGraphyClass.GetGraphyMBR(obj)
                        If tmbr Is Nothing Then Continue For
                        Dim inBox As Boolean = OverlayClass.IsMbrOver(mbr, tmbr)
                        If inBox Then
                            AnalyseZF(obj)
                        End If
                    Next
                End If
            Next
        End If

        If Me.ZLCol IsNot Nothing Then

            For N As Integer = 1 To ZLCol.Count
                '找到相应图层中的实体集合列表
                Dim layerName As String = ZLCol(N)
                If allLayerCol.Contains(layerName) Then
                    If allLayerCol.Item(layerName) Is Nothing Then Continue For
                    Dim colObjs = CType(allLayerCol.Item(layerName), Collection)
                    If colObjs Is Nothing Then Continue For
                    If colObjs.Count = 0 Then Continue For
                    Dim layerColor As Autodesk.Revit.DB.Color = Nothing
                    ' A layer with no ColorDic entry leaves layerColor as Nothing, which AnalyseZL
                    ' turns into Color.Empty.
                    RevitDwgClass.ColorDic.TryGetValue(layerName, layerColor)
                    For I As Integer = 1 To colObjs.Count
                        Dim obj = CADConvertClass.GetGraphyByGJElem(colObjs(I))
                        If obj Is Nothing Then Continue For
                        Dim tmbr As MBRDoubleVar = CADCommGraphyClass.GetGraphyMBR(obj)
                        If tmbr Is Nothing Then Continue For
                        Dim inBox As Boolean = OverlayClass.IsMbrOver(mbr, tmbr)
                        If inBox Then
                            AnalyseZL(obj, layerName, layerColor)
                        End If
                    Next
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Same as AnalysePickBox without the overlap test: every convertible entity on the pipe and
    ''' annotation layers is taken.
    ''' </summary>
    Public Sub AnalyseZD()
        If Me.ZLCol IsNot Nothing Then
            For N As Integer = 1 To ZLCol.Count
                '找到相应图层中的实体集合列表
                Dim layerName As String = ZLCol(N)
                If allLayerCol.Contains(layerName) = True Then
                    If allLayerCol.Item(layerName) Is Nothing Then Continue For
                    Dim colObjs = CType(allLayerCol.Item(layerName), Collection)
                    If colObjs Is Nothing Then Continue For
                    If colObjs.Count = 0 Then Continue For
                    Dim layerColor As Autodesk.Revit.DB.Color = Nothing
                    RevitDwgClass.ColorDic.TryGetValue(layerName, layerColor)
                    For I As Integer = 1 To colObjs.Count
                        Dim obj = CADConvertClass.GetGraphyByGJElem(colObjs(I))
                        If obj Is Nothing Then Continue For
                        AnalyseZL(obj, layerName, layerColor)
                    Next
                End If
            Next
        End If
        If Me.ZFCol IsNot Nothing Then

            For N As Integer = 1 To ZFCol.Count
                '找到相应图层中的实体集合列表
                Dim layerName As String = ZFCol(N)
                If allLayerCol.Contains(layerName) = True Then
                    If allLayerCol.Item(layerName) Is Nothing Then Continue For
                    Dim colObjs = CType(allLayerCol.Item(layerName), Collection)
                    If colObjs Is Nothing Then Continue For
                    If colObjs.Count = 0 Then Continue For
                    For I As Integer = 1 To colObjs.Count
                        Dim obj = CADConvertClass.GetGraphyByGJElem(colObjs(I))
                        If obj Is Nothing Then Continue For
                        AnalyseZF(obj)
                    Next
                End If
            Next
        End If
    End Sub

    Private Sub btnAllin_Click(sender As Object, e As EventArgs) Handles btnAllin.Click
        Me.GridView1.SelectAll()
    End Sub

    Private Sub btnNoAllin_Click(sender As Object, e As EventArgs) Handles btnNoAllin.Click
        For i = 0 To Me.GridView1.RowCount - 1
            Me.GridView1.UnselectRow(i)
        Next
    End Sub

    ''' <summary>
    ''' Builds the batch dialog's defaults from the selected rows: for each of Offset, SystemType
    ''' and PipeType, a value shared by all selected rows is offered, otherwise the no-replace
    ''' sentinel text. Example: offsets 2500 and 2500 prefill 2500; 2500 and 3000 prefill the
    ''' sentinel.
    ''' </summary>
    Private Sub btnBatch_Click(sender As Object, e As EventArgs) Handles btnBatch.Click
        If Me.GridView1.SelectedRowsCount <= 0 Then
            Return
        End If
        Dim batchFrm As New BacthForm
        If Not PublicMethod.IsFromOpen(batchFrm) Then

            '批量修改
            Dim strList = New List(Of List(Of String)) From {
                New List(Of String), New List(Of String), New List(Of String)}
            Dim toChangeList As String() = {"Offset", "SystemType", "PipeType"}
            For Each item In Me.GridView1.GetSelectedRows
                For index As Integer = 0 To toChangeList.Length - 1
                    Dim cellValue = GridView1.GetRowCellValue(item, toChangeList(index))
                    ' Null cells are skipped, so a column whose non-null values all agree still
                    ' counts as shared.
                    If cellValue Is Nothing Then Continue For
                    strList(index).Add(cellValue.ToString())
                Next
            Next
            Dim toChangeValueArr() As String = {"offsetValue", "systemtypeValue", "pipetypeValue"}
            For I = 0 To toChangeValueArr.Length - 1
                toChangeValueArr(I) = If(strList(I).Distinct.Count() = 1, strList(I).First, "不进行替换")
            Next

            batchFrm.Init(systemTypeDic, pipeTypeDic, toChangeValueArr(0), toChangeValueArr(1), toChangeValueArr(2))
            If batchFrm.ShowDialog() = DialogResult.OK Then
                ' Only fields the dialog returns as something other than the sentinel are written,
                ' and an empty offset is ignored too; rows are edited in place, and the rebinding
                ' below makes the grid show the new values.
                For Each item In Me.GridView1.GetSelectedRows
                    Dim row = CType(Me.GridView1.GetRow(item), PipePreviewDataClass)
                    If batchFrm.systemType <> "不进行替换" Then
                        row.SystemType = batchFrm.systemType
                    End If
                    If batchFrm.pipeType <> "不进行替换" Then
                        row.PipeType = batchFrm.pipeType
                    End If
                    If Not String.IsNullOrEmpty(batchFrm.newOffsetValue) AndAlso batchFrm.newOffsetValue <> "不进行替换" Then
                        row.Offset = batchFrm.newOffsetValue
                    End If
                Next
            End If
        End If
        Me.GridControl1.DataSource = previewDataList
        Me.GridView1.RefreshData()
    End Sub

    ''' <summary>
    ''' Makes PipeChangeFrm visible again before closing, which keeps FormClosing from closing it as
    ''' well.
    ''' </summary>
    Private Sub BtnBack_Click(sender As Object, e As EventArgs) Handles BtnBack.Click
        Me.frm.Visible = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Model edits go through the handler's external event: the handler is given this form as its
    ''' IModelChangeUpdata target and event 1 is raised.
    ''' </summary>
    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        PubModule.m_RevitHandler.mIObj = Me
        '启动外部事件
        PubModule.m_RevitHandler.EventRaise(1)
    End Sub

    Private Sub PipePreviewFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' A still-hidden parent means the preview is closing without Back or a finished
        ' conversion, so the parent is closed too instead of being left invisible.
        If Me.frm.Visible = False Then
            Me.frm.Close()
        End If
    End Sub

    Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        '获取层高
        Dim curLevel = RevitCPUClass.GetFloorLevel(PubModule.m_doc, PubModule.m_doc.ActiveView.GenLevel)
        ' Nothing is changed when the active view has no floor level.
        If curLevel Is Nothing Then
            Return
        End If
        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("正在生成构件，请稍等。")
        '获取开始时间
        Dim BegTime As DateTime = DateTime.Now
        ' One transaction object is started four times. If loading the families or creating the
        ' pipes throws, that step is rolled back and the run stops; the other steps commit in
        ' Finally, so whatever they finished before an exception is kept and the next step still runs.
        Dim tran As New Transaction(PubModule.m_doc, "Recognition Pipe")
        Try
            tran.Start()
            '生成前先加载包管道配件
            Dim nameList = RevitCPUClass.GetPojectFamily()
            RevitCPUClass.LoadFamily(nameList, AZFMCommMethod.loadFamily, "管道配件")
        Catch ex As Exception
            If tran.GetStatus() = TransactionStatus.Started Then tran.RollBack()
            MarqueeProgress.close()
            MessageBox.Show(ex.Message, "提示")
            Return
        Finally
            If tran.GetStatus() = TransactionStatus.Started Then tran.Commit()
        End Try
        ' Routing preferences: an exception from PreferenceManager is swallowed and the
        ' transaction is committed anyway.
        Try
            tran.Start()
            PreferenceManager()
        Catch ex As Exception

        Finally
            tran.Commit()
        End Try
        ' Starting at Double.MinValue lets the first row's offset always replace it; the highest
        ' row offset in millimetres is later passed to SetViewPlan. Every Offset must be numeric
        ' text, otherwise CDbl throws.
        Dim maxOffset As Double = Double.MinValue
        For i = 0 To Me.GridView1.RowCount - 1
            Dim row = CType(Me.GridView1.GetRow(i), PipePreviewDataClass)

            If CDbl(row.Offset) < maxOffset Then Continue For
            maxOffset = CDbl(row.Offset)
        Next
        Dim newPipeList = New List(Of Autodesk.Revit.DB.MEPCurve)
        Try
            tran.Start()
            ' If RecognitionPipe throws, pipes drawn before the exception are rolled back and the
            ' run stops.
            newPipeList = RecognitionPipe(previewDataList)
        Catch ex As Exception
            If tran.GetStatus() = TransactionStatus.Started Then tran.RollBack()
            MarqueeProgress.close()
            MessageBox.Show(ex.Message, "提示")
            Return
        Finally
            If tran.GetStatus() = TransactionStatus.Started Then tran.Commit()
        End Try
        ' The collector runs after the creation transaction has committed, so the pipes just drawn
        ' can be among those found; only pipes whose floor level is the current level are kept.
        Dim pipes = (New Autodesk.Revit.DB.FilteredElementCollector(PubModule.m_doc)).OfClass(GetType(Plumbing.Pipe)).OfCategory(BuiltInCategory.OST_PipeCurves)
        Dim vaPipes As New List(Of Element)
        '该层所有标高
        Dim lvlCollector As New FilteredElementCollector(PubModule.m_doc)
        Dim lvls As List(Of Element) = lvlCollector.OfClass(GetType(Level)).ToElements.ToList()
        '挑出当前层的管道
        For Each fitting In pipes
            Dim pipeLevel = RevitLibIxreVik.RevitFloorClass.GetElemFloorLevel(PubModule.m_doc, fitting, lvls)
            If pipeLevel Is Nothing Then Continue For
            If pipeLevel.Id.IntegerValue <> curLevel.Id.IntegerValue Then Continue For
            vaPipes.Add(fitting)
        Next

        Dim toDelePipes As New List(Of MEPCurve)
        Dim orginalList As New List(Of MEPCurve)
        ' Pipes whose ends differ in height by more than 0.1 ft (Revit internal units) are sloped
        ' or vertical and go to toDelePipes; the rest go to orginalList. An element that throws
        ' while being read is skipped.
        For i As Integer = vaPipes.Count - 1 To 0 Step -1
            Try
                Dim fittingPipe = vaPipes(i)
                Dim locCurve = TryCast(fittingPipe.Location, LocationCurve)
                If locCurve Is Nothing Then
                    Continue For
                End If
                Dim pipeCurve As Curve = locCurve.Curve
                Dim startPoint = pipeCurve.GetEndPoint(0)
                Dim endPoint = pipeCurve.GetEndPoint(1)
                If Math.Abs(startPoint.Z - endPoint.Z) > 0.1 Then
                    toDelePipes.Add(CType(fittingPipe, MEPCurve))
                Else
                    orginalList.Add(CType(fittingPipe, MEPCurve))
                End If

            Catch ex As Exception
            End Try
        Next


        ' The new pipes and the level-running pipes of this level are passed to
        ' DeleExistInstanceByOver; afterwards the new pipes join the sloped and vertical ones as
        ' the set handed to ConnectPipesByClassify.
        AZFMCommMethod.DeleExistInstanceByOver(newPipeList, orginalList)
        toDelePipes.AddRange(newPipeList.ToList())
        Dim modifyList As New List(Of FailureData)
        Dim redCloundList As New List(Of RevisionCloud)
        ' Connecting and red clouds run only when something was created; a failure while
        ' connecting closes the progress and ends the run with the message, leaving this form
        ' open.
        If newPipeList IsNot Nothing AndAlso newPipeList.Count > 0 Then
            Try

                modifyList = FMPublicBLL.ConnectPipesByClassify(PubModule.m_doc, toDelePipes)
            Catch ex As Exception
                MarqueeProgress.close()
                MessageBox.Show(ex.Message, "提示")
                Return
            End Try
            ' With the red-cloud option on, only the level pipes of the connected set are clouded,
            ' with the max-length text box value as the length argument.
            If Me.frm.cbRed.Checked Then
                Dim allPipeList = New List(Of MEPCurve)
                allPipeList = GetHorizontalPipes(toDelePipes)
                redCloundList = AZFMCommMethod.CreateRedCloud(allPipeList, CDbl(Me.frm.txtMaxLen.Text), "1")
            End If
        End If
        Try
            ' SetViewPlan receives the highest row offset; its errors are swallowed and the
            ' transaction still commits.
            tran.Start()
            '到轴网标高上
            RevitCPUClass.SetViewPlan(4, maxOffset, 0)
        Catch ex As Exception
        Finally
            tran.Commit()
        End Try
        MarqueeProgress.close()
        '获取结束时间
        Dim EndTime As DateTime = DateTime.Now
        '计算函数执行时长，得到一个TimeSpan类型的实例TimeInterval
        Dim TimeInterval As TimeSpan = EndTime.Subtract(BegTime)
        ' The count covers both pipes and conduits created; the duration is shown as hours,
        ' minutes and seconds.
        MessageBox.Show("转化成功" + newPipeList.Count.ToString() + "个管道实例" + vbCrLf + "时间：" & TimeInterval.Hours & "时" & TimeInterval.Minutes & "分" & TimeInterval.Seconds & "秒", "提示")
        Me.frm.Visible = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps elements whose location curve ends differ in height by less than 0.1 ft; walking
    ''' backwards returns them in reverse input order. An element without a location curve throws on
    ''' GetEndPoint and is skipped by the empty Catch.
    ''' </summary>
    Public Function GetHorizontalPipes(allPipeList As List(Of MEPCurve)) As List(Of MEPCurve)
        Dim newpipes = New List(Of MEPCurve)
        For i As Integer = allPipeList.Count - 1 To 0 Step -1
            Try
                Dim fittingPipe = allPipeList(i)
                Dim pipeCurve As Curve = Nothing
                Dim locationLine = TryCast(TryCast(fittingPipe, Element).Location, LocationCurve)
                If locationLine IsNot Nothing Then
                    pipeCurve = locationLine.Curve
                End If
                Dim startPoint = pipeCurve.GetEndPoint(0)
                Dim endPoint = pipeCurve.GetEndPoint(1)
                If Math.Abs(startPoint.Z - endPoint.Z) < 0.1 Then
                    newpipes.Add(fittingPipe)
                End If
            Catch ex As Exception
            End Try
        Next

        Return newpipes

    End Function

    ''' <summary>
    ''' Each row draws one element per PolyLineBlock in its Objs, using only the first two vertices;
    ''' rows with no objects, or whose system or pipe type name is not in the dictionaries, are
    ''' skipped, and other graphic kinds are ignored.
    ''' </summary>
    Public Function RecognitionPipe(pipePreviewDatas As List(Of PipePreviewDataClass)) As List(Of MEPCurve)
        Dim newpipes = New List(Of MEPCurve)
        For i = 0 To pipePreviewDatas.Count - 1
            Dim pipePreviewData = pipePreviewDatas(i)
            Dim objList = pipePreviewData.Objs
            If objList.Count = 0 Then
                Continue For
            End If
            Dim systemTypeId As ElementId = Nothing
            If Not systemTypeDic.TryGetValue(pipePreviewData.SystemType, systemTypeId) Then
                Continue For
            End If
            Dim pipeTypeId As ElementId = Nothing
            If Not pipeTypeDic.TryGetValue(pipePreviewData.PipeType, pipeTypeId) Then
                Continue For
            End If
            For Each obj In objList
                If TryCast(obj, PolyLineBlock) Is Nothing Then
                    Continue For
                End If
                Dim pline = CType(obj, PolyLineBlock)
                Dim p0 = pline.ps(0)
                Dim p1 = pline.ps(1)
                ' Drawing coordinates are millimetres and Revit uses feet: a vertex at (3048,
                ' 6096) with offset 2500 becomes (10, 20, about 8.202).
                Dim BP As New XYZ(p0.X / 304.8, p0.Y / 304.8, CDbl(pipePreviewData.Offset) / 304.8)
                Dim EP As New XYZ(p1.X / 304.8, p1.Y / 304.8, CDbl(pipePreviewData.Offset) / 304.8)
                Dim newLine = Line.CreateBound(BP, EP)
                Dim typeElem = PubModule.m_doc.GetElement(pipeTypeId)
                ' A PipeType gets a pipe sized through AddParameter with the row diameter; a
                ' ConduitType gets a conduit whose diameter parameter is set from the same text;
                ' any other type element draws nothing.
                If TypeOf typeElem Is PipeType Then
                    newpipes.Add(AZFMCommMethod.DrawPipe(PubModule.m_doc, newLine, systemTypeId, pipeTypeId).AddParameter(pipePreviewData.Diameter))
                ElseIf TypeOf typeElem Is ConduitType Then
                    Dim newConduit = DrawConduit(PubModule.m_doc, newLine, CDbl(offsetValue) / 304.8, pipeTypeId)
                    newConduit.LookupParameter("直径(公称尺寸)").SetValueString(pipePreviewData.Diameter)
                    newpipes.Add(newConduit)
                End If
            Next
        Next
        Return newpipes
    End Function

    ''' <summary>
    ''' Creates the conduit between the curve's end points, on the floor level of the active view.
    ''' </summary>
    Private Function DrawConduit(m_doc As Document, pathCurve As Curve, z As Double, typeId As ElementId) As Conduit
        Dim curLevel = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim newPipe As Electrical.Conduit = Electrical.Conduit.Create(m_doc, typeId, pathCurve.GetEndPoint(0), pathCurve.GetEndPoint(1), curLevel.Id)
        Return newPipe
    End Function

    ''' <summary>
    ''' 管道系统偏好
    ''' </summary>
    Private Sub PreferenceManager()
        ' Routing preference per pipe type: the type name is matched against "PVC", then "标准",
        ' then "镀锌钢", and the first match is recorded; each pipe type is set once however many
        ' rows use it, and types matching none are left alone.
        Dim dic As New Dictionary(Of ElementId, String)

        For i = 0 To Me.GridView1.RowCount - 1
            Dim row = CType(Me.GridView1.GetRow(i), PipePreviewDataClass)
            Dim pipeTypeStr = row.PipeType
            ' A row pipe type name missing from pipeTypeDic throws here, before any preference is
            ' applied; ChangeModel catches it with an empty Catch, so no preference is set in that
            ' run.
            If dic.ContainsKey(pipeTypeDic(pipeTypeStr)) Then
                Continue For
            End If
            If pipeTypeStr.Contains("PVC") Then
                dic.Add(pipeTypeDic(pipeTypeStr), "PVC")
            ElseIf pipeTypeStr.Contains("标准") Then
                dic.Add(pipeTypeDic(pipeTypeStr), "标准")
            ElseIf pipeTypeStr.Contains("镀锌钢") Then
                dic.Add(pipeTypeDic(pipeTypeStr), "镀锌钢")
            Else
                Continue For
            End If
        Next
        For Each item In dic.Keys
            AZFMCommMethod.SetPreferenceManager(item, dic(item))
        Next

    End Sub
End Class
