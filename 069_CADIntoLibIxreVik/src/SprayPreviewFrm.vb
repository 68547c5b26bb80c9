' Turns CAD sprinkler drawings into Revit pipes and sprinkler heads, with a preview grid in
' between. Init stores the layer-name collections and the settings form. AnalysePickBox or
' AnalyseZD then sorts the drawing objects on those layers into pipe, text, line and nozzle lists.
' ChangePipe runs the recognition, works out the default offset and fills the type dictionaries
' and grid editors from the document, so it must run before the form loads. On load the recognised
' pipes are grouped into one row per key, and the batch dialog edits the chosen rows in place. The
' change button reaches ChangeModel through the shared Revit handler; it draws on the active
' view's level, removes overlaps, connects the parts and reports the count.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI.Selection

Partial Public Class SprayPreviewFrm
    Implements FuncIxreVik.IModelChangeUpdata

    ''' <summary>
    ''' Layer names whose objects AnalyseZF sorts into text or line lists. Each name is looked up in
    ''' AllLayerCol; names missing from it are skipped.
    ''' </summary>
    Private ZFCol As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Layer names whose objects become pipe data through AnalyseZL. The name is also the key into
    ''' the shared colour dictionary.
    ''' </summary>
    Private ZLCol As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Layer names whose arc objects AnalyseGJ collects as nozzles.
    ''' </summary>
    Private GJCol As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Keyed by layer name, each value a Collection of drawing elements on that layer. The three
    ''' layer-name collections above only hold keys into it.
    ''' </summary>
    Private AllLayerCol As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' The settings form that opened this preview. Its controls supply every recognition parameter,
    ''' and it is shown again when this form closes through Back or after a successful change.
    ''' </summary>
    Private frm As SprayChangeFrm
    Friend PickedBox As PickedBox

    ''' <summary>
    ''' Filled by AnalyseZL with one entry per cut segment, then replaced by the recognition result
    ''' in ChangePipe. The Load handler leaves the grid empty while it has no entries.
    ''' </summary>
    Private pipeDatas As List(Of RebarChange.AZFMDataClass) = New List(Of RebarChange.AZFMDataClass)

    ''' <summary>
    ''' Text objects collected by AnalyseZF and handed to the recognition step.
    ''' </summary>
    Private bzTextList As List(Of CadLib.TextObjectBlock) = New List(Of CadLib.TextObjectBlock)
    ''' <summary>
    ''' Non-text objects from the same layers, also handed to the recognition step.
    ''' </summary>
    Private bzLineList As List(Of CadLib.GraphicsBlock) = New List(Of CadLib.GraphicsBlock)
    ''' <summary>
    ''' Arc objects only, collected by AnalyseGJ; every other shape on those layers is dropped.
    ''' </summary>
    Private NozzleList As List(Of CadLib.GraphicsBlock) = New List(Of CadLib.GraphicsBlock)
    ''' <summary>
    ''' Nozzle entries produced by recognition. Each one points at its pipe entry through parentId,
    ''' which CreateSprayPreviewData uses to attach nozzles to grid rows.
    ''' </summary>
    Private NozzleDatas As List(Of RebarChange.AZFMDataClass) = New List(Of RebarChange.AZFMDataClass)
    '喷淋管和喷头的对应关系
    Private nozzleDatasDic As Dictionary(Of Integer, List(Of RebarChange.AZFMDataClass)) = New Dictionary(Of Integer, List(Of RebarChange.AZFMDataClass))
    ''' <summary>
    ''' Piping system type name to id, filled by ChangePipe. When two types share a name, the first
    ''' one found is kept. It also backs the first grid combo editor.
    ''' </summary>
    Private systemTypeDic As Dictionary(Of String, ElementId) = New Dictionary(Of String, ElementId)
    ''' <summary>
    ''' Pipe type name to id, filled the same way. PreferenceManager indexes it directly, so every
    ''' grid PipeType must be one of its keys.
    ''' </summary>
    Private pipeTypeDic As Dictionary(Of String, ElementId) = New Dictionary(Of String, ElementId)
    ''' <summary>
    ''' Sprinkler symbols whose family name marks them as upward heads, keyed by symbol name.
    ''' </summary>
    Private upNozzleTypeDic As Dictionary(Of String, FamilySymbol) = New Dictionary(Of String, FamilySymbol)
    ''' <summary>
    ''' Sprinkler symbols whose family name marks them as downward heads, keyed by symbol name.
    ''' </summary>
    Private downNozzleTypeDic As Dictionary(Of String, FamilySymbol) = New Dictionary(Of String, FamilySymbol)

    ''' <summary>
    ''' Shared, so the value ChangePipe reads from the settings form is seen by every instance. The
    ''' comparisons below expect "下喷", "上喷" or "上下喷".
    ''' </summary>
    Public Shared sprayDirection As String
    Public Shared isOne As Boolean
    ''' <summary>
    ''' Default pipe offset above the current level, in millimetres, worked out in ChangePipe. Row
    ''' defaults are this value, this value plus 500 for up heads and this value minus 500 for down
    ''' heads.
    ''' </summary>
    Dim offsetValue As Double
    ''' <summary>
    ''' When true, rows are grouped by pipe system instead of by layer, colour and diameter, and the
    ''' grid shows the system column in place of diameter.
    ''' </summary>
    Dim derivation As Boolean
    Dim isRedCloud As Boolean
    ''' <summary>
    ''' These are defaults until ChangePipe runs. They are kept when the text does not parse.
    ''' </summary>
    Dim maxLen As Double = 1000
    ''' <summary>
    ''' Diameter given to every vertical pipe between a main pipe and a sprinkler head.
    ''' </summary>
    Dim verDiameter As Double = 100
    ''' <summary>
    ''' The rows bound to the grid. Batch edits and in-grid edits change these objects directly, and
    ''' ChangeModel draws from them.
    ''' </summary>
    Dim sparyPreviewDatas As List(Of SprayPreviewDataClass)

    ''' <summary>
    ''' Stores references only; nothing is analysed until AnalysePickBox or AnalyseZD is called.
    ''' </summary>
    Friend Sub Init(zFCol As Microsoft.VisualBasic.Collection, zLCol As Microsoft.VisualBasic.Collection, gJCol As Microsoft.VisualBasic.Collection, allLayerCol As Microsoft.VisualBasic.Collection, sprayChangeFrm As SprayChangeFrm)
        Me.ZFCol = zFCol
        Me.ZLCol = zLCol
        Me.GJCol = gJCol
        Me.AllLayerCol = allLayerCol
        frm = sprayChangeFrm
    End Sub

    ''' <summary>
    ''' Must run after one of the analysis methods has filled the raw lists and before the form is
    ''' shown. The Load handler reads pipeDatas, offsetValue and the four type dictionaries that
    ''' this method sets up.
    ''' </summary>
    Public Sub ChangePipe()
        ' Makes sure each named pipe type exists before the type dictionaries are read from the
        ' document.
        For Each typeName As String In AZFMCommMethod.typeNamelsit
            AZFMCommMethod.CreateNewType(typeName)
        Next

        Dim trans1 As Transaction = New Transaction(m_doc, "Recognition Spray")
        ' The family load runs in its own transaction. On failure it is rolled back and the
        ' exception goes to the caller, so nothing after it runs.
        Try
            trans1.Start()
            Dim projectFamily As List(Of String) = RevitCPUClass.GetPojectFamily()
            RevitCPUClass.LoadFamily(projectFamily, AZFMCommMethod.loadPTFamily, "喷淋头")
            trans1.Commit()
        Catch ex As Exception
            If trans1.HasStarted() Then
                trans1.RollBack()
            End If
            Throw
        End Try

        ' Danger-level settings are looked up only when grouping by system is checked; otherwise
        ' recognition gets Nothing.
        Dim ls As List(Of RebarChange.DangerousLevel) = Nothing
        If frm.cbDerivation.Checked = True Then
            frm.dangerousLevelDic.TryGetValue(frm.cmbConfiguration.Text, ls)
        End If

        ' Start points of the configured systems, passed to recognition alongside the raw lists.
        Dim list As List(Of RebarChange.SystemStarPointClass) = frm.systemStarPointDic.Values.ToList()
        ' A failed parse keeps the initial value.
        If Not Double.TryParse(frm.txtMaxLen.Text, maxLen) Then maxLen = 1000
        If Not Double.TryParse(frm.txtDiameter.Text, verDiameter) Then verDiameter = 100
        ' Unlike maxLen and verDiameter, these two diameters are locals and are used only by the
        ' recognition call.
        Dim pipeDiameter As Double = 100
        If Not Double.TryParse(frm.txtpipeDiam.Text, pipeDiameter) Then pipeDiameter = 100
        Dim nozzleDiameter As Double = 100
        If Not Double.TryParse(frm.txtNozzleDiameter.Text, nozzleDiameter) Then nozzleDiameter = 100
        derivation = frm.cbDerivation.Checked
        isRedCloud = frm.cbRed.Checked
        sprayDirection = frm.cmbSprayerType.Text
        isOne = frm.isOne
        Dim sprayIdentify As RebarChange.SprayIdentify = New RebarChange.SprayIdentify()
        ' Recognition takes the raw pipe, text, line and nozzle lists plus every parameter read
        ' above. Its outputs replace pipeDatas and NozzleDatas.
        sprayIdentify.Init(pipeDatas, bzTextList, bzLineList, NozzleList, maxLen, pipeDiameter, verDiameter, nozzleDiameter, sprayDirection, isOne, derivation, ls, list)
        sprayIdentify.ComPipeIdentify()
        pipeDatas = sprayIdentify.pipeDatas
        NozzleDatas = sprayIdentify.NozzleDatas

        ' With no level for the active view, the method returns before the type dictionaries and
        ' combo editors are filled.
        Dim curLevel As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If curLevel Is Nothing Then
            Exit Sub
        End If
        ' Levels are compared in Revit's internal feet and converted to millimetres with 304.8.
        ' For levels 11.811 ft apart (3600 mm) the offset is 3600 − 500 = 3100. With no level
        ' above, or one at the same elevation, 3000 is used.
        Dim nextLevel As Level = RevitCPUClass.GetNextFloorLevel(m_doc, curLevel)
        If nextLevel Is Nothing Then
            offsetValue = 3000
        Else
            If nextLevel.Elevation - curLevel.Elevation = 0 Then
                offsetValue = 3000
            Else
                offsetValue = CInt((nextLevel.Elevation - curLevel.Elevation) * 304.8 - 500)
            End If
        End If

        ' Collected before the transaction, so these lists show the document as it stood after the
        ' family load above.
        Dim systemTypeElements As List(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(PipingSystemType)).ToList()
        Dim pipeTypeElements As List(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(PipeType)).ToList()
        Dim fixtureElements As List(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_Sprinklers).ToList()
        ' Each distinct name is added once to both the dictionary and its combo editor. Running
        ' this method again adds only names not seen before.
        For Each bz As Element In systemTypeElements
            If systemTypeDic.ContainsKey(bz.Name) = True Then
                Continue For
            End If
            systemTypeDic.Add(bz.Name, bz.Id)
            RepositoryItemComboBox1.Items.Add(bz.Name)
        Next
        For Each bz As Element In pipeTypeElements
            If pipeTypeDic.ContainsKey(bz.Name) = True Then
                Continue For
            End If
            pipeTypeDic.Add(bz.Name, bz.Id)
            RepositoryItemComboBox2.Items.Add(bz.Name)
        Next

        ' Activating a family symbol changes the document, so activation runs inside this
        ' transaction.
        Dim trans As Transaction = New Transaction(m_doc, "Recognition Spray")
        trans.Start()
        For Each fx As FamilySymbol In fixtureElements
            If Not fx.IsActive Then
                fx.Activate()
            End If
            ' A family whose name matches neither test is ignored, so its symbols cannot be chosen
            ' in the grid.
            If fx.Family.Name.Contains("上喷头") OrElse fx.Family.Name.Contains("上喷头-ELO") OrElse fx.Family.Name.Contains("上喷头-ESFR") Then
                If upNozzleTypeDic.ContainsKey(fx.Name) Then
                    Continue For
                Else
                    upNozzleTypeDic.Add(fx.Name, fx)
                    RepositoryItemComboBox3.Items.Add(fx.Name)
                End If

            ElseIf fx.Family.Name.Contains("下喷头") OrElse fx.Family.Name.Contains("下喷头-ELO") OrElse fx.Family.Name.Contains("下喷头-ESFR") Then
                If downNozzleTypeDic.ContainsKey(fx.Name) Then
                    Continue For
                Else
                    downNozzleTypeDic.Add(fx.Name, fx)
                    RepositoryItemComboBox4.Items.Add(fx.Name)
                End If
            End If
        Next
        trans.Commit()
    End Sub

    ''' <summary>
    ''' Runs when the form first shows, so ChangePipe must already have filled pipeDatas and the
    ''' type dictionaries.
    ''' </summary>
    Private Sub SprayPreviewFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If pipeDatas.Count = 0 Then
            Exit Sub
        End If

        ' Hides the offset and type columns for the head direction that will not be drawn. "上下喷"
        ' keeps all four columns.
        If sprayDirection = "下喷" Then
            GridView1.Columns("UpOffset").Visible = False
            GridView1.Columns("UpType").Visible = False
        ElseIf sprayDirection = "上喷" Then
            GridView1.Columns("DownOffset").Visible = False
            GridView1.Columns("DownType").Visible = False
        End If

        If derivation = False Then
            GridView1.Columns("SparySystem").Visible = False
        Else
            GridView1.Columns("Diameter").Visible = False
        End If

        ' The total label adds the pipe count and nozzle count of every row. The rows are sorted
        ' by SortSprayCompare before binding.
        sparyPreviewDatas = CreateSprayPreviewData()
        Dim sumNum As Integer = sparyPreviewDatas.Sum(Function(x) CInt(x.Number) + CInt(x.NozzleNumber))
        Label1.Text = "成功识别构件" & sumNum.ToString & "个"
        Dim cpCom As SortSprayCompare = New SortSprayCompare()
        sparyPreviewDatas.Sort(cpCom)
        GridControl1.DataSource = sparyPreviewDatas
        GridView1.RefreshData()
    End Sub

    ''' <summary>
    ''' Builds one grid row per group of pipe entries and attaches each pipe's nozzles to that row's
    ''' Id in nozzleDatasDic. Ids start at 1 and rise by one per new row.
    ''' </summary>
    Private Function CreateSprayPreviewData() As List(Of SprayPreviewDataClass)
        Dim sparyId As Integer = 1
        Dim sparyPreviewDataDic As Dictionary(Of Object, SprayPreviewDataClass) = New Dictionary(Of Object, SprayPreviewDataClass)
        ' Calls First, which throws on an empty dictionary, so each of the four type dictionaries
        ' needs at least one entry. The first key becomes the default for every new row.
        Dim defSystemType As String = systemTypeDic.Keys.First()
        Dim defPipeType As String = pipeTypeDic.Keys.First()
        Dim defUpType As String = upNozzleTypeDic.Keys.First()
        Dim defDownType As String = downNozzleTypeDic.Keys.First()
        For Each data As RebarChange.AZFMDataClass In pipeDatas
            Dim key As Object
            ' A boxed ValueTuple compares field by field. Two pipes with the same layer name,
            ' colour and diameter therefore land in one row, while a different diameter on the
            ' same layer gives a new row.
            If derivation = True Then
                key = data.PipeSystem
            Else
                key = (data.LayerName, data.LayerColor, data.Diameter)
            End If

            ' Found by matching parentId against this pipe's id. A pipe with no nozzles adds
            ' nothing to nozzleDatasDic.
            Dim childNozzles As List(Of RebarChange.AZFMDataClass) = NozzleDatas.FindAll(Function(x) x.parentId = data.id)
            ' An existing row gains the pipe. Its nozzles are appended to the row's list, or start
            ' that list if the row had none yet.
            If sparyPreviewDataDic.ContainsKey(key) Then
                Dim spary As SprayPreviewDataClass = sparyPreviewDataDic(key)
                sparyPreviewDataDic(key).Objs.Add(data)
                If nozzleDatasDic.ContainsKey(spary.Id) AndAlso childNozzles.Count > 0 Then
                    nozzleDatasDic(spary.Id).AddRange(childNozzles)
                ElseIf childNozzles.Count > 0 Then
                    nozzleDatasDic.Add(spary.Id, childNozzles)
                End If
            Else
                ' A new row takes its layer data from its first pipe. Its offsets come from
                ' offsetValue: for 3100 the main offset is 3100, the up offset 3600 and the down
                ' offset 2600.
                sparyPreviewDataDic.Add(key, New SprayPreviewDataClass(sparyId, data, data.LayerName, data.LayerColor, sprayDirection,
                                                                                 data.Diameter, data.PipeSystem, defSystemType,
                                                                                 defPipeType, offsetValue.ToString, defUpType,
                                                                                 (offsetValue + 500).ToString, defDownType, (offsetValue - 500).ToString))
                If nozzleDatasDic.ContainsKey(sparyId) AndAlso childNozzles.Count > 0 Then
                    nozzleDatasDic(sparyId).AddRange(childNozzles)
                ElseIf childNozzles.Count > 0 Then
                    nozzleDatasDic.Add(sparyId, childNozzles)
                End If
                ' Advanced only when a row is created, so rows are numbered by first appearance.
                sparyId += 1
            End If
        Next

        Dim sparyriskDatas As List(Of SprayPreviewDataClass) = sparyPreviewDataDic.Values.ToList()
        Return sparyriskDatas
    End Function

    ''' <summary>
    ''' Registers this form as the target of the shared handler before raising event 1. ChangeModel
    ''' is this form's implementation of that handler interface.
    ''' </summary>
    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)
    End Sub

    ''' <summary>
    ''' Runs its steps as a sequence of short transactions on one Transaction object, several of
    ''' which commit even when their body throws. Only the drawing step rolls back, reports the
    ''' error and stops.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements FuncIxreVik.IModelChangeUpdata.ChangeModel
        BaseControlLib.Progress.MarqueeProgress.Start()
        BaseControlLib.Progress.MarqueeProgress.SetTipInfo("正在生成构件，请稍等。")
        '记录开始生成时间
        Dim startTime As DateTime = DateTime.Now
        ' Without a level for the active view there is nothing to draw against, so the progress
        ' window is closed and the method returns.
        Dim curLevel As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If curLevel Is Nothing Then
            BaseControlLib.Progress.MarqueeProgress.close()
            Exit Sub
        End If
        Dim trans3 As Transaction = New Transaction(m_doc, "Recognition Spray")
        Try
            trans3.Start()
            Dim projectFamily As List(Of String) = RevitCPUClass.GetPojectFamily()
            RevitCPUClass.LoadFamily(projectFamily, AZFMCommMethod.loadFamily, "管道配件")
        Catch ex As Exception
        Finally
            trans3.Commit()
        End Try
        Try
            trans3.Start()
            PreferenceManager()
        Catch ex As Exception

        Finally
            trans3.Commit()
        End Try

        ' Keeps only pipes and sprinkler instances whose floor level is the current level. These
        ' lists are filled before anything is drawn, so they hold what existed beforehand.
        Dim Collector As FilteredElementCollector = New FilteredElementCollector(m_doc).OfClass(GetType(Pipe)).OfCategory(BuiltInCategory.OST_PipeCurves)
        Dim currPipes As List(Of Element) = New List(Of Element)

        Dim levelCollector As FilteredElementCollector = New FilteredElementCollector(m_doc)
        Dim levels As List(Of Element) = levelCollector.OfClass(GetType(Level)).ToElements().ToList()
        For Each pipe As Element In Collector
            Dim elemLevel As Element = RevitLibIxreVik.RevitFloorClass.GetElemFloorLevel(m_doc, pipe, levels)
            If elemLevel Is Nothing OrElse elemLevel.Id.IntegerValue <> curLevel.Id.IntegerValue Then
                Continue For
            End If
            currPipes.Add(pipe)
        Next

        Dim InstanceCollector As FilteredElementCollector = New FilteredElementCollector(m_doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Sprinklers)
        Dim currInstance As List(Of Element) = New List(Of Element)

        For Each instance As Element In InstanceCollector
            Dim elemLevel As Element = RevitLibIxreVik.RevitFloorClass.GetElemFloorLevel(m_doc, instance, levels)
            If elemLevel Is Nothing OrElse elemLevel.Id.IntegerValue <> curLevel.Id.IntegerValue Then
                Continue For
            End If
            currInstance.Add(instance)
        Next

        ' Collects the highest main-pipe offset in feet above the level. It starts at
        ' Double.MinValue and is used only for the view plan settings at the end.
        Dim maxOffset As Double = Double.MinValue
        Dim pipeList As List(Of MEPCurve) = New List(Of MEPCurve)
        Dim verticaPipeList As List(Of MEPCurve) = New List(Of MEPCurve)
        Dim SprayerList As List(Of FamilyInstance) = New List(Of FamilyInstance)
        '绘制管道
        Try
            trans3.Start()
            ' Horizontal pipes are drawn from the grid rows first, then sprinklers and their
            ' vertical pipes from nozzleDatasDic, all in one transaction.
            pipeList = RecognitionPipe(sparyPreviewDatas, maxOffset)
            RecognitionSprayAndVerPipe(nozzleDatasDic, SprayerList, verticaPipeList)
            trans3.Commit()
        Catch ex As Exception
            If trans3.HasStarted() Then
                trans3.RollBack()
            End If
            BaseControlLib.Progress.MarqueeProgress.close()
            MessageBox.Show(ex.Message, "提示")
            Exit Sub
        End Try
        ' Passes the new heads first and the heads that existed on this level before drawing
        ' second.
        If SprayerList.Count > 0 Then
            Try
                trans3.Start()
                AZFMCommMethod.DeleExistInstanceByOver(SprayerList, currInstance)
            Catch ex As Exception
            Finally
                trans3.Commit()
            End Try

        End If

        ' addPipes holds every pipe drawn in this run. elemPipes is the pre-existing pipes on the
        ' level with any drawn pipe excluded by id. Both are split into vertical and horizontal
        ' before being passed with the new pipes of the same kind.
        Dim addPipes As List(Of MEPCurve) = New List(Of MEPCurve)
        addPipes.AddRange(verticaPipeList.ToList())
        addPipes.AddRange(pipeList.ToList())
        Dim elemPipes As List(Of MEPCurve) = New List(Of MEPCurve)
        If addPipes.Count > 0 Then
            elemPipes = currPipes.Where(Function(elem) addPipes.Exists(Function(k) k.Id = elem.Id) = False).Select(Function(elem) DirectCast(elem, MEPCurve)).ToList()
        End If
        Dim horizontalPipeList As List(Of MEPCurve) = New List(Of MEPCurve)
        Dim verticalPipeList As List(Of MEPCurve) = New List(Of MEPCurve)

        verticalPipeList = AZFMCommMethod.GetVerticalPipe(elemPipes)
        horizontalPipeList = AZFMCommMethod.GetPipe(elemPipes)

        AZFMCommMethod.DeleExistInstanceByOver(pipeList, horizontalPipeList)
        AZFMCommMethod.DeleExistInstanceByOver(verticaPipeList, verticalPipeList)

        '连接管线
        Try
            Dim fails As List(Of AZFMRevit.Model.FailureData) = New List(Of AZFMRevit.Model.FailureData)
            ' Connecting runs only when horizontal pipes were drawn, but it is given the vertical
            ' ones too. Any exception here is swallowed.
            If Not pipeList Is Nothing AndAlso pipeList.Count > 0 Then
                fails = AZFMRevit.FMPublicBLL.ConnectPipesByClassify(m_doc, addPipes)
            End If
        Catch ex As Exception

        End Try

        '连接管线和喷淋头
        Try
            trans3.Start()
            AZFMRevit.FMPublicBLL.ConnectFamilyInstance(m_doc, SprayerList)
        Catch ex As Exception
        Finally
            trans3.Commit()
        End Try

        Dim revisionClouds As List(Of RevisionCloud) = New List(Of RevisionCloud)
        ' Clouds are made only for the new horizontal pipes, with the maximum length read from the
        ' settings form.
        If isRedCloud = True Then
            Dim horPipes As List(Of MEPCurve) = New List(Of MEPCurve)
            horPipes = AZFMCommMethod.GetPipe(addPipes)
            revisionClouds = AZFMCommMethod.CreateRedCloud(horPipes, maxLen, "1")
        End If

        ' maxOffset is still in feet above the level here, not an absolute elevation.
        Try
            trans3.Start()
            RevitCPUClass.SetViewPlan(4, maxOffset, 0)
        Catch ex As Exception
        Finally
            trans3.Commit()
        End Try

        BaseControlLib.Progress.MarqueeProgress.close()
        Dim endTime As DateTime = DateTime.Now
        Dim startPipeTime As TimeSpan = endTime.Subtract(startTime)
        ' Counts horizontal pipes, vertical pipes and heads drawn in this run. Elapsed time is
        ' shown as hours, minutes and seconds of the span.
        Dim lineNum As Integer = 0

        If Not SprayerList Is Nothing Then
            lineNum = pipeList.Count + verticaPipeList.Count + SprayerList.Count
        Else
            lineNum = pipeList.Count + verticaPipeList.Count
        End If
        MessageBox.Show("转化成功" & lineNum.ToString & "个喷淋实例" & vbCrLf & "时间：" &
                        startPipeTime.Hours & "时" & startPipeTime.Minutes & "分" & startPipeTime.Seconds & "秒", "提示")

        ' Shows the settings form first so FormClosing leaves it open.
        frm.Visible = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Draws one horizontal pipe per pipe entry. A row is skipped if it has no entries or if its
    ''' system type or pipe type name is no longer in the dictionaries.
    ''' </summary>
    Private Function RecognitionPipe(pipeDatas As List(Of SprayPreviewDataClass), ByRef maxOffset As Double) As List(Of MEPCurve)
        Dim curLevel As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim pipeList As List(Of MEPCurve) = New List(Of MEPCurve)
        For Each dataPipes As SprayPreviewDataClass In pipeDatas
            Dim objDatas As List(Of RebarChange.AZFMDataClass) = dataPipes.Objs
            If objDatas.Count = 0 Then
                Continue For
            End If

            Dim systyemType As ElementId = Nothing
            If systemTypeDic.TryGetValue(dataPipes.SystemType, systyemType) = False Then
                Continue For
            End If

            Dim pipeType As ElementId = Nothing
            If pipeTypeDic.TryGetValue(dataPipes.PipeType, pipeType) = False Then
                Continue For
            End If

            For Each azFmData As RebarChange.AZFMDataClass In objDatas
                Dim obj = azFmData.Obj1

                ' Only polylines become pipes, and only their first two vertices are used. A
                ' polyline with more vertices still yields one straight pipe.
                If obj Is Nothing OrElse TypeOf (obj) IsNot CadLib.PolyLineBlock Then
                    Continue For
                End If

                Dim pt1 As CadLib.PointDouble = DirectCast(obj, CadLib.PolyLineBlock).ps(0)
                Dim pt02 As CadLib.PointDouble = DirectCast(obj, CadLib.PolyLineBlock).ps(1)
                GraphicsMathLib.ComponentMath.OrderLine(pt1, pt02)
                ' The row offset is text in millimetres, converted to feet. For "3100", 3100 /
                ' 304.8 ≈ 10.17 ft. That value is compared for maxOffset before the level
                ' elevation is added.
                Dim pipeOffset As Double = CDbl(dataPipes.Offset) / 304.8
                If maxOffset < pipeOffset Then
                    maxOffset = pipeOffset
                End If
                pipeOffset += curLevel.Elevation

                ' CAD coordinates in millimetres are divided by 304.8 for Revit feet, and both
                ' ends share the row's height, so the pipe is level.
                Dim pt01_C As XYZ = New XYZ(pt1.X / 304.8, pt1.Y / 304.8, pipeOffset)
                Dim pt02_C As XYZ = New XYZ(pt02.X / 304.8, pt02.Y / 304.8, pipeOffset)
                Dim line As Line = Line.CreateBound(pt01_C, pt02_C)
                ' Each pipe is sized from its own entry's diameter, not the row's.
                pipeList.Add(AZFMCommMethod.DrawPipe(m_doc, line, systyemType, pipeType).AddParameter(azFmData.Diameter))
            Next
        Next
        Return pipeList
    End Function

    ''' <summary>
    ''' For each row that owns nozzles, places heads at the nozzle centres and vertical pipes
    ''' joining them to the row's main pipe height. Both output lists are replaced with new lists,
    ''' so callers always receive this run's elements only.
    ''' </summary>
    Private Sub RecognitionSprayAndVerPipe(nozzleDic As Dictionary(Of Integer, List(Of RebarChange.AZFMDataClass)), ByRef SprayerList As List(Of FamilyInstance), ByRef pipeList As List(Of MEPCurve))
        Dim curLevel As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        SprayerList = New List(Of FamilyInstance)
        pipeList = New List(Of MEPCurve)
        For Each pair As KeyValuePair(Of Integer, List(Of RebarChange.AZFMDataClass)) In nozzleDic
            Dim data As List(Of RebarChange.AZFMDataClass) = pair.Value
            ' Keys are row Ids from CreateSprayPreviewData; a key with no matching row is skipped.
            Dim dataPipe As SprayPreviewDataClass = sparyPreviewDatas.Find(Function(x) x.Id = pair.Key)
            If dataPipe Is Nothing Then
                Continue For
            End If

            Dim upTypeid As FamilySymbol = Nothing
            upNozzleTypeDic.TryGetValue(dataPipe.UpType, upTypeid)

            Dim downTypeid As FamilySymbol = Nothing
            downNozzleTypeDic.TryGetValue(dataPipe.DownType, downTypeid)
            ' The row is skipped only when neither head type resolves. One missing type is
            ' allowed, so the direction below decides which symbol is used.
            If upTypeid Is Nothing AndAlso downTypeid Is Nothing Then
                Continue For
            End If
            Dim systyemType As ElementId = Nothing
            If systemTypeDic.TryGetValue(dataPipe.SystemType, systyemType) = False Then
                Continue For
            End If

            Dim pipeType As ElementId = Nothing
            If pipeTypeDic.TryGetValue(dataPipe.PipeType, pipeType) = False Then
                Continue For
            End If

            For Each azFmData As RebarChange.AZFMDataClass In data
                Dim obj = azFmData.Obj1
                If obj Is Nothing Then
                    Continue For
                End If
                ' The head position is worked out from the object's bounding rectangle, in CAD
                ' millimetres like the pipe coordinates.
                Dim nozzlePt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj.DblMbr)

                ' Only arcs become heads.
                If TypeOf (obj) IsNot CadLib.ArcBlock Then
                    Continue For
                End If

                ' Downward heads go at DownOffset, with a pipe from the main pipe height down to
                ' the head. With level elevation 0, Offset 3100 and DownOffset 2600, the pipe runs
                ' from about 10.17 ft to about 8.53 ft.
                If sprayDirection = "下喷" Then
                    Dim downOffset As Double = curLevel.Elevation + CDbl(dataPipe.DownOffset) / 304.8
                    Dim pipeOffset As Double = curLevel.Elevation + CDbl(dataPipe.Offset) / 304.8
                    Dim sprayerPoint As XYZ = New XYZ(nozzlePt.X / 304.8, nozzlePt.Y / 304.8, downOffset)
                    SprayerList.Add(DrawSprayer(sprayerPoint, downTypeid))
                    Dim startPoint As XYZ = New XYZ(nozzlePt.X / 304.8, nozzlePt.Y / 304.8, pipeOffset)
                    Dim endPoint As XYZ = New XYZ(nozzlePt.X / 304.8, nozzlePt.Y / 304.8, downOffset)
                    Dim line As Line = Line.CreateBound(startPoint, endPoint)
                    pipeList.Add(AZFMCommMethod.DrawPipe(m_doc, line, systyemType, pipeType).VerticaAddParameter(verDiameter, Nothing))
                ElseIf sprayDirection = "上喷" Then
                    Dim upOffset As Double = curLevel.Elevation + CDbl(dataPipe.UpOffset) / 304.8
                    Dim pipeOffset As Double = curLevel.Elevation + CDbl(dataPipe.Offset) / 304.8
                    Dim sprayerPoint As XYZ = New XYZ(nozzlePt.X / 304.8, nozzlePt.Y / 304.8, upOffset)
                    SprayerList.Add(DrawSprayer(sprayerPoint, upTypeid))
                    Dim startPoint As XYZ = New XYZ(nozzlePt.X / 304.8, nozzlePt.Y / 304.8, upOffset)
                    Dim endPoint As XYZ = New XYZ(nozzlePt.X / 304.8, nozzlePt.Y / 304.8, pipeOffset)
                    Dim line As Line = Line.CreateBound(startPoint, endPoint)
                    pipeList.Add(AZFMCommMethod.DrawPipe(m_doc, line, systyemType, pipeType).VerticaAddParameter(verDiameter, Nothing))
                ElseIf sprayDirection = "上下喷" Then
                    Dim downOffset As Double = curLevel.Elevation + CDbl(dataPipe.DownOffset) / 304.8
                    Dim sprayerPoint As XYZ = New XYZ(nozzlePt.X / 304.8, nozzlePt.Y / 304.8, downOffset)
                    SprayerList.Add(DrawSprayer(sprayerPoint, downTypeid))

                    Dim upOffset As Double = curLevel.Elevation + CDbl(dataPipe.UpOffset) / 304.8
                    sprayerPoint = New XYZ(nozzlePt.X / 304.8, nozzlePt.Y / 304.8, upOffset)
                    SprayerList.Add(DrawSprayer(sprayerPoint, upTypeid))

                    Dim pipeOffset As Double = curLevel.Elevation + CDbl(dataPipe.Offset) / 304.8
                    Dim startPoint As XYZ = New XYZ(nozzlePt.X / 304.8, nozzlePt.Y / 304.8, upOffset)
                    Dim endPoint As XYZ = New XYZ(nozzlePt.X / 304.8, nozzlePt.Y / 304.8, pipeOffset)
                    Dim line As Line = Line.CreateBound(startPoint, endPoint)
                    pipeList.Add(AZFMCommMethod.DrawPipe(m_doc, line, systyemType, pipeType).VerticaAddParameter(verDiameter, Nothing))

                    startPoint = New XYZ(nozzlePt.X / 304.8, nozzlePt.Y / 304.8, pipeOffset)
                    endPoint = New XYZ(nozzlePt.X / 304.8, nozzlePt.Y / 304.8, downOffset)
                    line = Line.CreateBound(startPoint, endPoint)
                    pipeList.Add(AZFMCommMethod.DrawPipe(m_doc, line, systyemType, pipeType).VerticaAddParameter(verDiameter, Nothing))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Places a non-structural instance of the given symbol at the point. It needs an open
    ''' transaction and an active symbol, which ChangePipe set up.
    ''' </summary>
    Private Function DrawSprayer(xyz As XYZ, typeId As FamilySymbol) As FamilyInstance
        Dim instance As FamilyInstance = m_doc.Create.NewFamilyInstance(xyz, typeId, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
        Return instance
    End Function

    ''' <summary>
    ''' Works out a keyword for each distinct pipe type used in the grid and passes each pair to
    ''' SetPreferenceManager once. Names are tested in the order PVC, 标准, 镀锌钢, so the first match
    ''' wins, and a name with none of them is left out. A grid type name missing from pipeTypeDic
    ''' throws, and ChangeModel swallows that throw.
    ''' </summary>
    Private Sub PreferenceManager()
        Dim preferenceTypes As Dictionary(Of ElementId, String) = New Dictionary(Of ElementId, String)
        For row As Integer = 0 To GridView1.RowCount - 1
            Dim currPreviewData As SprayPreviewDataClass = DirectCast(GridView1.GetRow(row), SprayPreviewDataClass)
            Dim pipeTypeName As String = currPreviewData.PipeType
            If preferenceTypes.ContainsKey(pipeTypeDic(pipeTypeName)) Then
                Continue For
            End If

            If pipeTypeName.Contains("PVC") Then
                preferenceTypes.Add(pipeTypeDic(pipeTypeName), "PVC")
            ElseIf pipeTypeName.Contains("标准") Then
                preferenceTypes.Add(pipeTypeDic(pipeTypeName), "标准")
            ElseIf pipeTypeName.Contains("镀锌钢") Then
                preferenceTypes.Add(pipeTypeDic(pipeTypeName), "镀锌钢")
            End If
        Next

        For Each pipeTypeId As ElementId In preferenceTypes.Keys
            AZFMCommMethod.SetPreferenceManager(pipeTypeId, preferenceTypes(pipeTypeId))
        Next
    End Sub

    ''' <summary>
    ''' Making the settings form visible before closing keeps FormClosing from closing it as well.
    ''' </summary>
    Private Sub BtnBack_Click(sender As Object, e As EventArgs) Handles BtnBack.Click
        frm.Visible = True
        Me.Close()
    End Sub

    Private Sub btnAllin_Click(sender As Object, e As EventArgs) Handles btnAllin.Click
        GridView1.SelectAll()
    End Sub

    ''' <summary>
    ''' Clears the selection one row at a time over all visible rows.
    ''' </summary>
    Private Sub btnOnAllin_Click(sender As Object, e As EventArgs) Handles btnOnAllin.Click
        For row As Integer = 0 To GridView1.RowCount - 1
            GridView1.UnselectRow(row)
        Next
    End Sub

    ''' <summary>
    ''' Pre-fills the batch dialog with the values that all selected rows share, then writes the
    ''' dialog's answers back into the bound row objects. The local frm here is the batch dialog,
    ''' not the settings form field.
    ''' </summary>
    Private Sub btnBatch_Click(sender As Object, e As EventArgs) Handles btnBatch.Click
        If GridView1.SelectedRowsCount <= 0 Then
            Exit Sub
        End If

        Dim frm As SprayBacthForm = New SprayBacthForm()
        If PublicMethod.IsFromOpen(frm) = False Then
            ' One list per column in propertyStrList, in the same order; index i of each array
            ' refers to the same column.
            Dim allSystemLists As List(Of List(Of String)) = New List(Of List(Of String))() From {
                New List(Of String),
                New List(Of String),
                New List(Of String),
                New List(Of String),
                New List(Of String),
                New List(Of String),
                New List(Of String)}
            Dim propertyStrList As String() = New String() {"Offset",
                "UpOffset",
                "DownOffset",
                "SystemType",
                "PipeType",
                "UpType",
                "DownType"}
            Dim selectedRows As Integer() = GridView1.GetSelectedRows()
            For Each rowIndex As Integer In selectedRows
                For i As Integer = 0 To propertyStrList.Length - 1
                    Dim value As Object = GridView1.GetRowCellValue(rowIndex, propertyStrList(i))
                    ' Null cells are left out, so a column that is null in every selected row
                    ' gives an empty list and falls back to "不进行替换".
                    If value Is Nothing Then
                        Continue For
                    End If
                    allSystemLists(i).Add(value.ToString())
                Next
            Next

            ' The initial strings are placeholders, and the loop below overwrites every one of
            ' them.
            Dim valueStrArr As String() = New String() {"offsetValue",
                "upoffsetValue",
                "upoffsetValue",
                "systemtypeValue",
                "pipetypeValue",
                "uptypeValue",
                "downtypeValue"}
            For j As Integer = 0 To valueStrArr.Length - 1
                ' A column is pre-filled only when every selected row holds the same value.
                ' Offsets 3100 and 3100 give "3100"; 3100 and 2800 give "不进行替换", the marker for
                ' leaving the field unchanged.
                valueStrArr(j) = If(allSystemLists(j).Distinct.Count() = 1, allSystemLists(j).First(), "不进行替换")
            Next

            frm.Init(systemTypeDic, pipeTypeDic, sprayDirection, upNozzleTypeDic, downNozzleTypeDic, valueStrArr(0),
                           valueStrArr(1),
                           valueStrArr(2),
                           valueStrArr(3),
                           valueStrArr(4),
                           valueStrArr(5),
                           valueStrArr(6))
            If frm.ShowDialog() = DialogResult.OK Then
                ' GetRow returns the bound object itself, so these assignments change
                ' sparyPreviewDatas directly. The four head fields are also skipped when the
                ' dialog leaves them empty.
                For Each rowIndex As Integer In selectedRows
                    Dim data As SprayPreviewDataClass = DirectCast(GridView1.GetRow(rowIndex), SprayPreviewDataClass)
                    If Not frm.systemType = "不进行替换" Then
                        data.SystemType = frm.systemType
                    End If
                    If Not frm.lineType = "不进行替换" Then
                        data.PipeType = frm.lineType
                    End If
                    If Not frm.newOffsetValue = "不进行替换" Then
                        data.Offset = frm.newOffsetValue
                    End If
                    If Not String.IsNullOrEmpty(frm.upoffset) AndAlso Not frm.upoffset = "不进行替换" Then
                        data.UpOffset = frm.upoffset
                    End If
                    If Not String.IsNullOrEmpty(frm.downoffset) AndAlso Not frm.downoffset = "不进行替换" Then
                        data.DownOffset = frm.downoffset
                    End If
                    If Not String.IsNullOrEmpty(frm.upType) AndAlso Not frm.upType = "不进行替换" Then
                        data.UpType = frm.upType
                    End If
                    If Not String.IsNullOrEmpty(frm.downtype) AndAlso Not frm.downtype = "不进行替换" Then
                        data.DownType = frm.downtype
                    End If
                Next
            End If
        End If
        ' Rebinding and refreshing make the edited row objects show in the grid.
        GridControl1.DataSource = sparyPreviewDatas
        GridView1.RefreshData()
    End Sub

    ''' <summary>
    ''' Paints the colour cell with the layer colour as both background and text colour, so it shows
    ''' as a solid swatch.
    ''' </summary>
    Private Sub GridView1_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles GridView1.RowCellStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        If Not View Is Nothing Then
            If e.Column.FieldName = "LayerColor" Then
                Dim fm As SprayPreviewDataClass = DirectCast(GridView1.GetRow(e.RowHandle), SprayPreviewDataClass)
                Dim strState As System.Drawing.Color = fm.LayerColor
                e.Appearance.BackColor = strState
                e.Appearance.ForeColor = strState
            End If
        End If
    End Sub

    Private Sub AnalyseGJ(obj As CadLib.GraphicsBlock)
        If TypeOf (obj) IsNot CadLib.ArcBlock Then
            Exit Sub
        End If
        NozzleList.Add(obj)
    End Sub

    ''' <summary>
    ''' Converts the Revit colour to a drawing colour; when the layer has none, c stays at its
    ''' default. Each piece returned by CutLineBySubsection becomes its own pipe entry with the same
    ''' layer name and colour. txtSubsection must hold a number, because CDbl is used on it.
    ''' </summary>
    Private Sub AnalyseZL(obj As CadLib.GraphicsBlock, layername As String, color As Autodesk.Revit.DB.Color)
        Dim c As Drawing.Color
        If color IsNot Nothing Then
            c = Drawing.Color.FromArgb(color.Red, color.Green, color.Blue)
        End If

        Dim lines As List(Of CadLib.GraphicsBlock) = CutLineBySubsection(obj, CDbl(frm.txtSubsection.Text))
        For Each obj1 As CadLib.GraphicsBlock In lines
            Dim data As RebarChange.AZFMDataClass = New RebarChange.AZFMDataClass(obj1, layername, c)
            pipeDatas.Add(data)
        Next
    End Sub

    ''' <summary>
    ''' Returns any non-arc object whole. An arc shorter than the subsection length is also returned
    ''' whole. A longer arc is split into count = Ceiling(length / subsection) pieces by taking
    ''' points at equal fractions along it.
    ''' </summary>
    Private Function CutLineBySubsection(obj As CadLib.GraphicsBlock, SubsectionValue As Double) As List(Of CadLib.GraphicsBlock)
        Dim SubsectionLine As List(Of CadLib.GraphicsBlock) = New List(Of CadLib.GraphicsBlock)

        If TypeOf (obj) IsNot CadLib.ArcBlock Then
            Return {obj}.ToList()
        End If

        SubsectionLine = New List(Of CadLib.GraphicsBlock)
        Dim ptStart As CadLib.PointDouble
        Dim ptEnd As CadLib.PointDouble
        obj.GetBegEndPoint(ptStart, ptEnd)
        Dim pipeLen As Double = obj.CalcLen()
        If pipeLen < SubsectionValue Then
            SubsectionLine.Add(obj)
        Else
            ' For a length of 2500 and a subsection of 1000, count is 3 and gap is about 0.333.
            ' The loop adds points at about 0.333 and 0.667, and the 0.9999 bound stops it before
            ' the sum reaches 1. That gives four points and three segments.
            Dim count As Integer = CInt(Math.Ceiling(pipeLen / SubsectionValue))
            If count <= 0 Then
                Return SubsectionLine
            End If

            Dim gap As Double = 1 / count
            Dim ptList As CadLib.PointDouble() = New CadLib.PointDouble() {ptStart, ptEnd}
            For counter As Double = gap To 0.9999 Step gap
                Dim pt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetPointOnLineArc(obj, counter)
                If ptList Is Nothing Then
                    ReDim ptList(0)
                Else
                    ReDim Preserve ptList(UBound(ptList) + 1)
                End If
                ptList(UBound(ptList)) = pt
            Next
            ' The array holds both ends followed by the inner points, and consecutive entries
            ' become segments. The point order left by this call therefore decides how the pieces
            ' are joined.
            GraphicsMathLib.ComponentMath.MinPointToX(ptList)
            For i As Integer = 1 To UBound(ptList)
                SubsectionLine.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy(ptList(i - 1), ptList(i)))
            Next
        End If
        Return SubsectionLine
    End Function

    ''' <summary>
    ''' Splits objects by type: text goes to the text list and every other shape to the line list.
    ''' </summary>
    Private Sub AnalyseZF(obj As CadLib.GraphicsBlock)
        If obj Is Nothing Then
            Exit Sub
        End If

        If TypeOf (obj) Is CadLib.TextObjectBlock Then
            Dim obj2 As CadLib.TextObjectBlock = CType(obj, CadLib.TextObjectBlock)
            bzTextList.Add(obj2)
        Else
            bzLineList.Add(obj)
        End If
    End Sub

    ''' <summary>
    ''' Handles only the objects whose bounding rectangle overlaps the given rectangle. It runs
    ''' through the three layer-name collections in turn, using 1-based Collection indices. Objects
    ''' that cannot be converted or have no bounding rectangle are skipped.
    ''' </summary>
    Public Sub AnalysePickBox(mbr As CadLib.MBRDoubleVar)
        '分析PickBox内构件信息
        If ZFCol IsNot Nothing Then
            For i As Integer = 1 To ZFCol.Count
                Dim layername As String = ZFCol(i)
                If AllLayerCol.Contains(layername) = False OrElse AllLayerCol(layername) Is Nothing Then
                    Continue For
                End If
                Dim col As Microsoft.VisualBasic.Collection = AllLayerCol(layername)
                If col Is Nothing OrElse col.Count = 0 Then
                    Continue For
                End If
                For J As Integer = 1 To col.Count
                    Dim obj As CadLib.GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(col(J))
                    If obj Is Nothing Then
                        Continue For
                    End If

                    Dim obj1Mbr As CadLib.MBRDoubleVar = RebarChange.CADCommGraphyClass.GetGraphyMBR(obj)
                    If obj1Mbr Is Nothing Then
                        Continue For
                    End If

                    If GraphicsMathLib.OverlayClass.IsMbrOver(mbr, obj1Mbr) = True Then
                        AnalyseZF(obj)
                    End If
                Next
            Next
        End If

        If ZLCol IsNot Nothing Then
            For i As Integer = 1 To ZLCol.Count
                Dim layername As String = ZLCol(i)
                If AllLayerCol.Contains(layername) = False OrElse AllLayerCol(layername) Is Nothing Then
                    Continue For
                End If
                Dim col As Microsoft.VisualBasic.Collection = AllLayerCol(layername)
                If col Is Nothing OrElse col.Count = 0 Then
                    Continue For
                End If
                ' The colour lookup leaves color as Nothing when the layer has no entry, and
                ' AnalyseZL accepts that.
                Dim color As Color = Nothing
                FuncIxreVik.RevitDwgClass.ColorDic.TryGetValue(layername, color)
                For J As Integer = 1 To col.Count
                    Dim obj As CadLib.GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(col(J))
                    If obj Is Nothing Then
                        Continue For
                    End If
                    Dim obj1Mbr As CadLib.MBRDoubleVar = RebarChange.CADCommGraphyClass.GetGraphyMBR(obj)
                    If obj1Mbr Is Nothing Then
                        Continue For
                    End If

                    If GraphicsMathLib.OverlayClass.IsMbrOver(mbr, obj1Mbr) = True Then
                        AnalyseZL(obj, layername, color)
                    End If
                Next
            Next
        End If

        If GJCol IsNot Nothing Then
            For i As Integer = 1 To GJCol.Count
                Dim layername As String = GJCol(i)
                If AllLayerCol.Contains(layername) = False OrElse AllLayerCol(layername) Is Nothing Then
                    Continue For
                End If
                Dim col As Microsoft.VisualBasic.Collection = AllLayerCol(layername)
                If col Is Nothing OrElse col.Count = 0 Then
                    Continue For
                End If
                ' This colour is looked up but not passed on, because AnalyseGJ takes only the
                ' object.
                Dim color As Color = Nothing
                FuncIxreVik.RevitDwgClass.ColorDic.TryGetValue(layername, color)
                For J As Integer = 1 To col.Count
                    Dim obj As CadLib.GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(col(J))

                    If obj Is Nothing Then
                        Continue For
                    End If
                    Dim obj1Mbr As CadLib.MBRDoubleVar = RebarChange.CADCommGraphyClass.GetGraphyMBR(obj)
                    If obj1Mbr Is Nothing Then
                        Continue For
                    End If

                    If GraphicsMathLib.OverlayClass.IsMbrOver(mbr, obj1Mbr) = True Then
                        AnalyseGJ(obj)
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same sorting as AnalysePickBox but over every object on the listed layers, with no area
    ''' test. The order here is pipe layers, then text and line layers, then nozzle layers.
    ''' </summary>
    Public Sub AnalyseZD()
        If ZLCol IsNot Nothing Then
            For i As Integer = 1 To ZLCol.Count
                Dim layername As String = ZLCol(i)
                If AllLayerCol.Contains(layername) = False OrElse AllLayerCol(layername) Is Nothing Then
                    Continue For
                End If
                Dim col As Microsoft.VisualBasic.Collection = AllLayerCol(layername)
                If col Is Nothing OrElse col.Count = 0 Then
                    Continue For
                End If
                Dim color As Color = Nothing
                FuncIxreVik.RevitDwgClass.ColorDic.TryGetValue(layername, color)
                For J As Integer = 1 To col.Count
                    Dim obj As CadLib.GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(col(J))
                    If obj Is Nothing Then
                        Continue For
                    End If

                    AnalyseZL(obj, layername, color)
                Next
            Next
        End If

        If ZFCol IsNot Nothing Then
            For i As Integer = 1 To ZFCol.Count
                Dim layername As String = ZFCol(i)
                If AllLayerCol.Contains(layername) = False OrElse AllLayerCol(layername) Is Nothing Then
                    Continue For
                End If
                Dim col As Microsoft.VisualBasic.Collection = AllLayerCol(layername)
                If col Is Nothing OrElse col.Count = 0 Then
                    Continue For
                End If
                For J As Integer = 1 To col.Count
                    Dim obj As CadLib.GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(col(J))
                    If obj Is Nothing Then
                        Continue For
                    End If

                    AnalyseZF(obj)
                Next
            Next
        End If

        If GJCol IsNot Nothing Then
            For i As Integer = 1 To GJCol.Count
                Dim layername As String = GJCol(i)
                If AllLayerCol.Contains(layername) = False OrElse AllLayerCol(layername) Is Nothing Then
                    Continue For
                End If
                Dim col As Microsoft.VisualBasic.Collection = AllLayerCol(layername)
                If col Is Nothing OrElse col.Count = 0 Then
                    Continue For
                End If
                For J As Integer = 1 To col.Count
                    Dim obj As CadLib.GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(col(J))
                    If obj Is Nothing Then
                        Continue For
                    End If

                    AnalyseGJ(obj)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Closes the settings form too when it is still hidden, so closing the preview any other way
    ''' does not leave a hidden form behind.
    ''' </summary>
    Private Sub SprayPreviewFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Not frm.Visible Then
            frm.Close()
        End If
    End Sub

    Private Sub GridView1_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanged
    End Sub

    '对上喷和下喷的高度做比较
    Private Function ComparperHeight(upOffset As String, downOffset As String) As Boolean
        If String.IsNullOrEmpty(upOffset) OrElse String.IsNullOrEmpty(downOffset) Then
            Return True
        End If
        If CDbl(upOffset) <= CDbl(downOffset) Then
            Return False
        Else
            Return True
        End If
    End Function
End Class
