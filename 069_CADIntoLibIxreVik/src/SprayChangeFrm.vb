' Collects drawing layer names and system start points for sprinkler conversion, and hands them to
' SprayPreviewFrm, which analyses picked boxes or the whole drawing and changes pipes. Start
' points are marked in the active view as a pink hexagon with a name label, grouped together. The
' dictionary keeps each point's group id, and DocumentChanged drops points whose group is gone.
' Revit work goes through m_RevitHandler.EventRaise(n) after mIObj is set to this form;
' ChangeModel handles codes 1 to 4. Settings persist in DataSaveInDataStorage as a comma-joined
' string and a JSON list, and every write is wrapped in a Transaction.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports RebarChange
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports Newtonsoft.Json

''' <summary>
''' Implements BaseFormInterFace for the pick and reload callbacks and IModelChangeUpdata for
''' ChangeModel.
''' </summary>
Public Class SprayChangeFrm
    Implements BaseFormInterFace, IModelChangeUpdata
    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "喷淋"
        End Get
    End Property
    ''' <summary>
    ''' These layer collections are set only by Init and read by the Load_list methods and Change;
    ''' the delete buttons and DocumentChanged work on RevitDwgClass collections instead.
    ''' </summary>
    Dim ZFCol As Microsoft.VisualBasic.Collection
    Dim ZLCol As Microsoft.VisualBasic.Collection
    Dim GJCol As Microsoft.VisualBasic.Collection
    Dim AllLayerCol As Microsoft.VisualBasic.Collection
    Dim CADGroupCol As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' 画框所选的参照组
    ''' </summary>
    ''' <remarks></remarks>
    Dim PickedBoxs As New List(Of PickedBox)
    ''' <summary>
    ''' 所有危险级配置
    ''' </summary>
    Public dangerousLevelDic As New Dictionary(Of String, List(Of DangerousLevel))
    ''' <summary>
    ''' 系统起始点集合
    ''' </summary>
    ''' <remarks></remarks>
    Public systemStarPointDic As New Dictionary(Of String, SystemStarPointClass)
    ''' <summary>
    ''' Handed to ConfigurationForm before it opens and read back only when the dialog returns OK.
    ''' </summary>
    Public isOne As Boolean
    ''' <summary>
    ''' 界面缓存
    ''' </summary>
    Public DataSaveClass As DataSaveInDataStorage
    Public SprayRuleSettingClass As SprayRuleSetting
    ''' <summary>
    ''' 危险级配置匹配
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DangerousLevelType
        light
        centre
        custom
    End Enum
    ''' <summary>
    ''' 自定义危险级配置
    ''' </summary>
    ''' <remarks></remarks>
    Dim Pcustomlist As List(Of DangerousLevel)
    ''' <summary>
    ''' Field defaults match the values the Leave handlers restore. The order of fields matters:
    ''' CacheUIDataInDataStorage joins them in this order and InitializeData reads them back by
    ''' index 0 to 8.
    ''' </summary>
    Public Class SprayRuleSetting
        Public maxLen As Double = 1000
        Public nozzleDiameter As Double = 800
        Public diameter As Double = 25
        Public pipeDiam As Double = 100
        Public subsection As Double = 4000
        Public isRed As Boolean = True
        Public sprayerType As String = "下喷"
        Public isDerivation As Boolean = False
        Public configuration As String = "轻危险级"
    End Class
    ''' <summary>
    ''' Stores references only; it must run before Load, because FormReLoad fills the list boxes
    ''' from these fields. A Nothing collection gives an empty list.
    ''' </summary>
    Friend Sub Init(ByVal zFColValue As Microsoft.VisualBasic.Collection, ByVal zLColValue As Microsoft.VisualBasic.Collection,
                                   ByVal gJColValue As Microsoft.VisualBasic.Collection, ByVal allLayerColValue As Microsoft.VisualBasic.Collection, ByVal cADGroupColValue As Microsoft.VisualBasic.Collection)
        Me.ZFCol = zFColValue
        Me.ZLCol = zLColValue
        Me.GJCol = gJColValue
        Me.AllLayerCol = allLayerColValue
        Me.CADGroupCol = cADGroupColValue
    End Sub
    ''' <summary>
    ''' The order is needed: DataSaveClass must exist before GetDangerousLevel and InitializeData
    ''' read it, and the combo items must exist before InitializeData sets their Text. The explicit
    ''' cbInfer_CheckedChanged call sets enabled states even when Checked did not change, since no
    ''' CheckedChanged event is raised then.
    ''' </summary>
    Private Sub SprayChangeFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CreatDatabase()
        FormReLoad()

        cmbConfiguration.Items.AddRange({"轻危险级", "中危险级", "自定义"}.ToArray)
        cmbConfiguration.SelectedIndex = 0
        cmbSprayerType.Items.AddRange({"下喷", "上喷", "上下喷"}.ToArray)
        cmbSprayerType.SelectedIndex = 0
        cbRed.Checked = True
        cbDerivation.Checked = False
        InitializeData()
        cbInfer_CheckedChanged(Nothing, Nothing)
        GetDangerousLevel()
        m_Handler.SetingClick(Me, SplitZong)
        ' Attached for the form's lifetime; Change detaches it during recognition, and code 3
        ' detaches it on close.
        AddHandler m_app.DocumentChanged, AddressOf Me.DocumentChanged
    End Sub
    ''' <summary>
    ''' Repopulates all four lists from the stored collections and dictionary, then raises code 2 so
    ''' layer visibility follows cbShow.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        Load_listzl()
        Load_listGJ()
        Load_listPoint()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub
    Private Sub Load_listzf()
        Dim i As String
        ListZF.Items.Clear()
        If ZFCol Is Nothing = False Then
            For Each i In ZFCol
                ListZF.Items.Add(i)
            Next
        End If
    End Sub
    Private Sub Load_listzl()
        Dim i As String
        ListZL.Items.Clear()
        If ZLCol Is Nothing = False Then
            For Each i In ZLCol
                ListZL.Items.Add(i)
            Next
        End If
    End Sub
    Private Sub Load_listGJ()
        Dim i As String
        ListGJ.Items.Clear()
        If GJCol Is Nothing = False Then
            For Each i In GJCol
                ListGJ.Items.Add(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Lists keys in the dictionary's enumeration order, so points show in the order they were
    ''' added unless entries were removed.
    ''' </summary>
    Private Sub Load_listPoint()
        ListPoint.Items.Clear()
        If systemStarPointDic IsNot Nothing Then
            For i As Integer = 0 To systemStarPointDic.Count - 1
                ListPoint.Items.Add(systemStarPointDic.ElementAt(i).Key)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Code 1 picks boxes and converts, 2 refreshes layer visibility, 3 saves settings and detaches
    ''' the change handler, and 4 saves the custom level list. Codes 3 and 4 write to DataStorage,
    ''' which Revit allows only inside an open transaction.
    ''' </summary>
    Public Sub ChangeModel(ByVal obj As Object) Implements IModelChangeUpdata.ChangeModel

        If CInt(obj) = 1 Then
            ContinuousPickBox()

        ElseIf CInt(obj) = 2 Then
            ' 显示喷淋管线方法
            PublicMethod.LayerVisibleAndTagCreate(2, cbShow.Checked, False, Nothing, Nothing)
        ElseIf CInt(obj) = 3 Then
            Dim trans As New Transaction(m_doc, "保存数据")
            Try
                trans.Start()
                ' 缓存数据
                CacheUIDataInDataStorage()
                trans.Commit()
            Catch ex As Exception
                trans.RollBack()
                MsgBox(ex.StackTrace + ex.Message)
            End Try
            ' Outside the Try, so the handler is detached even when saving failed.
            RemoveHandler m_app.DocumentChanged, AddressOf Me.DocumentChanged
        ElseIf CInt(obj) = 4 Then

            Dim trans As New Transaction(m_doc, "保存数据")
            Try
                trans.Start()
                ' 缓存数据
                CacheConfiguationData()
                trans.Commit()
            Catch ex As Exception
                trans.RollBack()
                MsgBox(ex.StackTrace + ex.Message)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Keeps asking for boxes until RevitDwgClass.PickBox throws, which is the only way out of the
    ''' loop. Boxes whose diagonal is under 1 are skipped and picking goes on; a single click with
    ''' no drag gives such a box.
    ''' </summary>
    Private Sub ContinuousPickBox()
        If m_Handler.IsViewChange(m_doc.ActiveView) = False Then Exit Sub
        If ListZL.Items.Count = 0 Then
            MsgBox("请先提取管线图层", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        PickedBoxs.Clear()
        Do
            Try
                Dim box As PickedBox = RevitDwgClass.PickBox("")
                If box Is Nothing = False Then
                    If BaseComponet.CalcDistance(box.Max, box.Min) < 1 Then
                        Continue Do
                    End If
                    PickedBoxs.Add(box)
                End If
            Catch ex As Exception
                Exit Do
            End Try
        Loop

        ' If no box was kept, nothing is converted.
        If PickedBoxs.Count = 0 Then Exit Sub
        Change(True)
    End Sub
    ''' <summary>
    ''' Marks the start point, then refreshes layer visibility through code 2.
    ''' </summary>
    Public Sub PickPointChange(ByVal pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
        Tiqu(pickPoint)
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub
    ''' <summary>
    ''' A Nothing point is ignored; otherwise a unique name is chosen, added to ListPoint and drawn.
    ''' </summary>
    Private Sub Tiqu(ByVal PickPoint As XYZ)
        If PickPoint Is Nothing Then
            Exit Sub
        End If
        Dim point As XYZ = PickPoint
        ' The name is numbered from the current list count. After a deletion, numbers already in
        ' the list are skipped, so the new name never equals an existing one.
        Dim starIndex As Integer = ListPoint.Items.Count + 1
        ' Example: the list holds 系统起始点1 and 系统起始点3, so the count gives 3, which is taken, and the
        ' loop settles on 4.
        Do While ListPoint.Items.Contains("系统起始点" & starIndex.ToString) OrElse systemStarPointDic.ContainsKey("系统起始点" & starIndex.ToString)
            starIndex += 1
        Loop
        Dim starName As String = "系统起始点" & starIndex.ToString
        ' The name is listed before drawing; CreateDimentions removes it again if drawing fails
        ' before the dictionary entry is made.
        ListPoint.Items.Add(starName)

        CreateDimentions(point, starName)

        AnalogButton.AnalogButton.SetOk()
    End Sub
    ''' <summary>
    ''' Draws a hexagon of radius 150 mm at the point, filled solid pink through view overrides,
    ''' with a centred label at its lowest vertex. The two are grouped under the point's name, and
    ''' the group id is stored in systemStarPointDic. The point is kept in millimetres.
    ''' </summary>
    Private Sub CreateDimentions(pt As XYZ, starName As String)
        Dim pointStar As PointDouble
        pointStar = New PointDouble()
        ' Revit coordinates are in feet, and 304.8 mm make one foot: X = 2 ft is stored as 609.6.
        pointStar.X = pt.X * 304.8
        pointStar.Y = pt.Y * 304.8
        Dim trans As New Transaction(m_doc, "caretefill")
        Dim FDcol As New FilteredElementCollector(m_doc)
        Dim FDilterCollector As IList(Of Element) = FDcol.OfClass(GetType(FilledRegionType)).ToElements()
        Dim ilteredElementCollector As IEnumerable(Of FilledRegionType) = FDilterCollector.Cast(Of FilledRegionType)()
        ' These queries are lazy; FilterFilledRegionTypeElement.First needs at least one filled
        ' region type named Diagonal Crosshatch in the document.
        Dim FilterElement As IEnumerable(Of FilledRegionType) = ilteredElementCollector.Where(Function(pattern As FilledRegionType) pattern.Name.Equals("Diagonal Crosshatch"))
        Dim FilterFilledRegionTypeElement As IEnumerable(Of FilledRegionType) = FilterElement.Select(Of FilledRegionType)(Function(pattern As FilledRegionType) pattern)
        ' 创建一个新的FilteredElementCollector类来获取FillPatternElement类
        Dim fillpatternCollector = New FilteredElementCollector(m_doc)
        Dim fillpatternElements As FilteredElementCollector = fillpatternCollector.OfClass(GetType(FillPatternElement))
        ' Takes the first solid fill pattern; First throws if the document has none.
        Dim fillElement = TryCast(fillpatternElements.First(Function(f) CType(f, FillPatternElement).GetFillPattern().IsSolidFill), FillPatternElement)
        '设置填充的属性与填充颜色
        Dim ogs As New Autodesk.Revit.DB.OverrideGraphicSettings
        Dim FDType1 As FilledRegionType = Nothing
        ' A filled region type with the point's name is reused, so marking a point again under the
        ' same name does not duplicate the type.
        For Each FDType As FilledRegionType In ilteredElementCollector
            If FDType.Name = starName Then
                FDType1 = FDType
            End If
        Next
        ' The duplicated type is committed in its own transaction before the drawing transaction
        ' starts, so it remains even if the later steps roll back.
        If FDType1 Is Nothing Then
            trans.Start()
            FDType1 = FilterFilledRegionTypeElement.First.Duplicate(starName)
            trans.Commit()
        End If

        '点，注意在revit上，这个要一个一个输入，最后一个要与第一个一致.
        Dim arrayofCurveLoops As New List(Of CurveLoop)
        ' 150 mm in feet, about 0.492 ft.
        Dim Radius As Double = 150 / 304.8
        ' Vertices of a pointed-top hexagon, going clockwise from the top. The x offset
        ' Radius/2*Sqrt(3) is Radius times cos 30°, about 0.426 ft here, and the y offset Radius/2
        ' is about 0.246 ft.
        Dim Ary(6) As XYZ
        Ary(0) = New XYZ(pt.X, pt.Y + Radius, pt.Z)
        Ary(1) = New XYZ(pt.X + Radius / 2 * Math.Sqrt(3), pt.Y + Radius / 2, pt.Z)
        Ary(2) = New XYZ(pt.X + Radius / 2 * Math.Sqrt(3), pt.Y - Radius / 2, pt.Z)
        Ary(3) = New XYZ(pt.X, pt.Y - Radius, pt.Z)
        Ary(4) = New XYZ(pt.X - Radius / 2 * Math.Sqrt(3), pt.Y - Radius / 2, pt.Z)
        Ary(5) = New XYZ(pt.X - Radius / 2 * Math.Sqrt(3), pt.Y + Radius / 2, pt.Z)
        ' Repeats the first vertex so the six segments end where they began and close the
        ' CurveLoop.
        Ary(6) = New XYZ(pt.X, pt.Y + Radius, pt.Z)
        Dim currentCurveLoop As New CurveLoop


        ' i runs to 5 because each edge reads Ary(i + 1), and the last edge reaches Ary(6).
        For i As Int32 = 0 To 5       '依次定义六边形边线
            Dim edgeLine As Line = Line.CreateBound(Ary(i), Ary(i + 1))
            currentCurveLoop.Append(edgeLine)
        Next

        arrayofCurveLoops.Add(currentCurveLoop)
        Dim CurrentView = m_doc.ActiveView.Id
        '加载新的填充和边线样式
        Try
            trans.Start()
            '在绘图范围中创建新的填充
            Dim hexRegion As FilledRegion = Autodesk.Revit.DB.FilledRegion.Create(m_doc, FDType1.Id, CurrentView, arrayofCurveLoops)
            ' Starts from the element's current overrides, so only the fill pattern and colour
            ' change.
            ogs = m_doc.ActiveView.GetElementOverrides(hexRegion.Id)
            RevitLibIxreVik.RevitVersionClass.SetProjectionFillPatternId(ogs, fillElement.Id)
            RevitLibIxreVik.RevitVersionClass.SetProjectionFillColor(ogs, New Color(255, 128, 128))
            m_doc.ActiveView.SetElementOverrides(hexRegion.Id, ogs)
            Dim Dir1 As XYZ = XYZ.BasisX '设定方向
            Dim Dir2 As XYZ = XYZ.BasisY
            ' Uses the first TextNoteType in the document, and the size set here belongs to that
            ' type, so it holds for every note of that type.
            Dim ptype As List(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(TextNoteType)).ToList
            Dim texttype As TextNoteType = m_doc.GetElement(ptype.First.Id)
            If texttype.Parameter(BuiltInParameter.TEXT_SIZE) IsNot Nothing Then
                ' TEXT_SIZE is stored in feet: 3/1000 ft is about 0.91 mm.
                texttype.Parameter(BuiltInParameter.TEXT_SIZE).Set(3 / 1000)
            End If

            Dim pointc As New XYZ(pt.X, pt.Y - Radius, pt.Z)
            ' The width grows with the name: 系统起始点1 has 6 characters, giving 6 * 5 / 1000 = 0.03.
            Dim TextNote As TextNote = RevitLibIxreVik.RevitVersionClass.NewTextNote(m_doc, m_doc.ActiveView, texttype, pointc, Dir1, Dir2, starName.Length * 5 / 1000, TextAlignFlags.TEF_ALIGN_CENTER, starName)
            Dim Elements As New List(Of Element)
            Elements.Add(TextNote)
            Elements.Add(hexRegion)
            '通过组合在一起让它容易选择
            Dim grp As Group = CreatGroup(Elements, starName)
            ' Guards the Add, since a duplicate key would throw and roll back the drawing.
            If systemStarPointDic.ContainsKey(starName) = False Then
                systemStarPointDic.Add(starName, New SystemStarPointClass(grp.Id.IntegerValue, starName, pointStar))
            End If
            trans.Commit()
        Catch ex As Exception
            ' Rolls back only if Start was reached; the failure may come from Start itself.
            If trans.GetStatus() = TransactionStatus.Started Then
                trans.RollBack()
            End If
            ' Removes the name Tiqu listed only if it never reached the dictionary, so list and
            ' dictionary stay in step.
            If systemStarPointDic.ContainsKey(starName) = False Then
                ListPoint.Items.Remove(starName)
            End If
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Must run inside the caller's open transaction. The group's type is renamed to the start
    ''' point name.
    ''' </summary>
    Private Function CreatGroup(Elements As List(Of Element), starName As String) As Group
        Dim grpElementIds As New List(Of ElementId)

        For Each elem In Elements
            grpElementIds.Add(elem.Id)
        Next
        Dim grp As Group = m_doc.Create.NewGroup(grpElementIds)
        grp.GroupType.Name = starName
        Return grp
    End Function
    ''' <summary>
    ''' A single box replaces any earlier picks. A box with a diagonal under 1 is ignored, as in
    ''' ContinuousPickBox.
    ''' </summary>
    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
            Exit Sub
        End If
        PickedBoxs.Clear()
        PickedBoxs.Add(pickBox)
        Change(True)
    End Sub
    ''' <summary>
    ''' Runs conversion without boxes, so ComRecognition takes the AnalyseZD path.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        Change(False)
    End Function
    ''' <summary>
    ''' With bn True the boxes in PickedBoxs are analysed; with False the preview's AnalyseZD is
    ''' used. Derivation mode also needs a non-empty stored layer collection and at least one start
    ''' point. Settings are copied from the controls and saved whether or not recognition succeeded.
    ''' </summary>
    Private Sub Change(ByVal bn As Boolean)
        If m_Handler.IsViewChange(m_doc.ActiveView) = False Then Exit Sub
        If cbDerivation.Checked = False Then
            If ListZL.Items.Count = 0 Then
                MsgBox("请先提取喷淋管线图层", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
        Else
            ''当推导识别时候，喷淋管线图层为必提取，系统起点必标记
            If ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
                MsgBox("喷淋管线图层没提取,请先提取图层", MsgBoxStyle.Information, "提示")
                Exit Sub

            End If
            If ListPoint.Items.Count = 0 OrElse systemStarPointDic.Count = 0 Then
                MsgBox("系统起始点没标记，请先标记", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
        End If


        ' Detached so the model edits made during recognition do not trigger the start point
        ' pruning and import checks in DocumentChanged.
        RemoveHandler m_app.DocumentChanged, AddressOf Me.DocumentChanged
        ' On success the form stays hidden while the preview is shown; it is made visible again
        ' here only when recognition throws.
        Me.Visible = False
        Try
            ComRecognition(bn)
        Catch ex As Exception
            Me.Visible = True
            AZFMCommMethod.Reminder(ex.Message.ToString & ex.StackTrace)
        End Try

        AddHandler m_app.DocumentChanged, AddressOf Me.DocumentChanged
        ' CDbl in CacheUIData relies on the text boxes holding numbers, which the KeyPress and
        ' Leave handlers keep to.
        CacheUIData()
        Dim trans As New Transaction(m_doc, "保存数据")
        Try
            trans.Start()
            ' 缓存数据
            CacheUIDataInDataStorage()
            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
        ' Returns focus to the form after the save transaction.
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Each box is turned into a line from its Min to its Max corner, and its geometry from
    ''' CADConvertClass is analysed with preview.PickedBox set to that box. ChangePipe then runs
    ''' once over everything analysed, and the preview is shown without blocking.
    ''' </summary>
    Private Sub ComRecognition(ByVal bn As Boolean)

        Dim preview As New SprayPreviewFrm
        preview.Init(ZFCol, ZLCol, GJCol, AllLayerCol, Me)
        If bn Then
            For Each pickBox In PickedBoxs
                ' Line.CreateBound rejects nearly coincident endpoints; boxes reaching here have
                ' passed the diagonal check.
                Dim PickedLine As Line = Line.CreateBound(pickBox.Min, pickBox.Max)
                preview.PickedBox = pickBox
                preview.AnalysePickBox(CADConvertClass.GetGraphyByGJElem(PickedLine).DblMbr)
            Next
        Else
            preview.AnalyseZD()
        End If
        preview.ChangePipe()
        Dim handle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        preview.Show(System.Windows.Forms.Control.FromHandle(handle))
        AnalogButton.AnalogButton.SetOk()

    End Sub

    ''' <summary>
    ''' Runs after every document change. First it drops start points whose group id no longer
    ''' matches any group in the document, removing them from both ListPoint and the dictionary.
    ''' Then, if a CAD import is tracked, it clears the ZL and ZF lists and their RevitDwgClass
    ''' collections when the import's file path is empty, the file is missing or the path lookup
    ''' throws.
    ''' </summary>
    Private Sub DocumentChanged(ByVal send As Object, ByVal e As DocumentChangedEventArgs)

        ' Collects all group ids once per event, then each start point is checked against this
        ' list.
        Dim grpElementIds As List(Of ElementId) = New FilteredElementCollector(m_doc).OfClass(GetType(Group)).ToElementIds().ToList()
        If systemStarPointDic.Count > 0 Then
            ' Goes backwards because entries are removed inside the loop; going from the end keeps
            ' the unvisited indexes valid.
            For i1 As Integer = systemStarPointDic.Count - 1 To 0 Step -1
                Dim sp As SystemStarPointClass = systemStarPointDic.ElementAt(i1).Value
                Dim k As Boolean = grpElementIds.Exists(Function(x) x.IntegerValue = sp.Id)

                If k = True Then
                    Continue For
                End If
                ' The key is read with ElementAt(i1) for the list before the dictionary entry is
                ' removed; the reverse order would read the wrong key.
                ListPoint.Items.Remove(systemStarPointDic.ElementAt(i1).Key)
                systemStarPointDic.Remove(systemStarPointDic.ElementAt(i1).Key)
            Next
        End If
        ' With no import tracked there is nothing further to check.
        If RevitDwgClass.ImportElem Is Nothing Then
            Exit Sub
        End If
        Try
            Dim filePath As String = RevitDwgClass.GetImportCadPath(m_doc, RevitDwgClass.ImportElem)
            If filePath Is Nothing OrElse filePath = "" Then
                RevitDwgClass.ImportElem = Nothing
                m_Handler.deleteAllListBox(ListZL, RevitDwgClass.ZLCol, ListZF, RevitDwgClass.ZFCol, EnumButtonType.BtnDelAll)
            End If
            If IO.File.Exists(filePath) = False Then
                RevitDwgClass.ImportElem = Nothing
                m_Handler.deleteAllListBox(ListZL, RevitDwgClass.ZLCol, ListZF, RevitDwgClass.ZFCol, EnumButtonType.BtnDelAll)
            End If
        Catch ex As Exception
            RevitDwgClass.ImportElem = Nothing
            m_Handler.deleteAllListBox(ListZL, RevitDwgClass.ZLCol, ListZF, RevitDwgClass.ZFCol, EnumButtonType.BtnDelAll)
        End Try


    End Sub

    Private Sub BtnGetZF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetZF.Click
        m_Handler.EventRaise(EnumButtonType.BtnGetZF)
    End Sub
    Private Sub BtnGetZL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetZL.Click
        m_Handler.EventRaise(EnumButtonType.BtnGetZL)
    End Sub
    ''' <summary>
    ''' Sets the pick state before asking m_Handler to start picking the start point.
    ''' </summary>
    Private Sub BtnGetPoint_Click(sender As Object, e As EventArgs) Handles BtnGetPoint.Click
        AnalogButton.AnalogButton.SetOk()
        m_Handler.EventRaise(EnumButtonType.BtnGetSystemStartPoint)
    End Sub
    Private Sub BtnDelZF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZF.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZF.SelectedIndex < 0 Then
            Exit Sub
        End If
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.BtnDelZF)

    End Sub
    Private Sub BtnDelZL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZL.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZL.SelectedIndex < 0 Then
            Exit Sub
        End If
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.BtnDelZF)
    End Sub
    Private Sub BtnDelPoint_Click(sender As Object, e As EventArgs) Handles BtnDelPoint.Click
        AnalogButton.AnalogButton.SetOk()
        If ListPoint.SelectedIndex < 0 Then
            Exit Sub
        End If
        ' The selected text is the dictionary key. Only the entry is removed; the group stays in
        ' the model.
        Dim poitKey As String = ListPoint.Items.Item(ListPoint.SelectedIndex).ToString()
        systemStarPointDic.Remove(poitKey)
        ' An empty Collection is passed because start points are kept in systemStarPointDic, not
        ' in a layer collection.
        m_Handler.deleteListBox(ListPoint, New Microsoft.VisualBasic.Collection, EnumButtonType.BtnDelZF)
    End Sub
    Private Sub BtnDelZfAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZfAll.Click
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.BtnDelZFAll)
    End Sub
    Private Sub BtnDelZLAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZLAll.Click
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.BtnDelZFAll)
    End Sub
    Private Sub BtnDelPointAll_Click(sender As Object, e As EventArgs) Handles BtnDelPointAll.Click
        ' With no points there is nothing to clear.
        If systemStarPointDic.Count = 0 Then
            Exit Sub
        End If
        AnalogButton.AnalogButton.SetOk()
        systemStarPointDic.Clear()
        m_Handler.deleteListBox(ListPoint, New Microsoft.VisualBasic.Collection, EnumButtonType.BtnDelZFAll)
    End Sub
    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        AnalogButton.AnalogButton.SetOk()
        m_Handler.EventRaise(EnumButtonType.BtnChange)

    End Sub
    ''' <summary>
    ''' Raises code 1, the value ChangeModel maps to ContinuousPickBox.
    ''' </summary>
    Private Sub BtnSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSelect.Click
        AnalogButton.AnalogButton.SetOk()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)
    End Sub
    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As EventArgs)
        m_Handler.EventRaise(EnumButtonType.BtnClose)
    End Sub
    Private Sub BtnGetGJ_Click(sender As Object, e As EventArgs) Handles BtnGetGJ.Click
        m_Handler.EventRaise(EnumButtonType.BtnGetGJ)
    End Sub
    Private Sub BtnDelGJ_Click(sender As Object, e As EventArgs) Handles BtnDelGJ.Click
        AnalogButton.AnalogButton.SetOk()
        If ListGJ.SelectedIndex < 0 Then
            Exit Sub
        End If
        m_Handler.deleteListBox(ListGJ, RevitDwgClass.GJCol, EnumButtonType.BtnDelZF)
    End Sub
    Private Sub BtnDelGJAll_Click(sender As Object, e As EventArgs) Handles BtnDelGJAll.Click
        m_Handler.deleteListBox(ListGJ, RevitDwgClass.GJCol, EnumButtonType.BtnDelZFAll)
    End Sub
    ''' <summary>
    ''' Repeats the setting call made at load.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        m_Handler.SetingClick(Me, SplitZong)
    End Sub
    ''' <summary>
    ''' Closing is cancelled while m_Handler reports a running event. Otherwise the control values
    ''' are copied into SprayRuleSettingClass before code 3 stores them and detaches the change
    ''' handler.
    ''' </summary>
    Private Sub SprayChangeForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        AnalogButton.AnalogButton.SetOk()
        If m_Handler.IsEventRun() Then
            e.Cancel = True
            Exit Sub
        End If
        CacheUIData()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
        m_Handler.EventRaise(EnumButtonType.BtnClose)
    End Sub
    ''' <summary>
    ''' On leaving, a value that fails NumberMatch is replaced by the default and focus goes back to
    ''' the box. The digit count passed differs per box: 4 here, 5 for the subsection value and 3
    ''' for the interval and diameter.
    ''' </summary>
    Private Sub txtMaxLen_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtMaxLen.Leave
        If Not InputTextDecideClass.NumberMatch(txtMaxLen.Text, 4, False, False) Then
            txtMaxLen.Text = 1000
            txtMaxLen.Focus()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Bound to txtSubsection despite its name; it restores 4000, the SprayRuleSetting default.
    ''' </summary>
    Private Sub txtMaxFDLen_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtSubsection.Leave
        If Not InputTextDecideClass.NumberMatch(txtSubsection.Text, 5, False, False) Then
            txtSubsection.Text = 4000
            txtSubsection.Focus()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Bound to txtInterval, whose fallback of 100 is not stored in SprayRuleSetting.
    ''' </summary>
    Private Sub txtJJ_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtInterval.Leave
        If Not InputTextDecideClass.NumberMatch(txtInterval.Text, 3, False, False) Then
            txtInterval.Text = 100
            txtInterval.Focus()
            Exit Sub
        End If
    End Sub
    Private Sub txtDiameter_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtDiameter.Leave
        If Not InputTextDecideClass.NumberMatch(txtDiameter.Text, 3, False, False) Then
            txtDiameter.Text = 25
            txtDiameter.Focus()
            Exit Sub
        End If
    End Sub
    Private Sub txtNozzleDiameter_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtNozzleDiameter.Leave
        If Not InputTextDecideClass.NumberMatch(txtNozzleDiameter.Text, 4, False, False) Then
            txtNozzleDiameter.Text = 800
            txtNozzleDiameter.Focus()
            Exit Sub
        End If
    End Sub
    Private Sub txtpipeDiam_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtpipeDiam.Leave
        If Not InputTextDecideClass.NumberMatch(txtpipeDiam.Text, 4, False, False) Then
            txtpipeDiam.Text = 100
            txtpipeDiam.Focus()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' The dialog gets all three level lists. After OK, Pcustomlist is taken from the custom entry,
    ''' so what that list holds then is what code 4 serializes.
    ''' </summary>
    Private Sub btnConfiguration_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConfiguration.Click
        Dim form As ConfigurationForm = New ConfigurationForm()
        form.Init(dangerousLevelDic("轻危险级"), dangerousLevelDic("中危险级"),
                  dangerousLevelDic("自定义"))
        form.isOne = isOne
        If form.ShowDialog() = DialogResult.OK Then
            isOne = form.isOne
            ' 自定义危险级配置
            Pcustomlist = dangerousLevelDic("自定义")
            ' 缓存数据

            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(4)


        End If

    End Sub
    ''' <summary>
    ''' 危险级三种配置
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetDangerousLevel()
        ' Rebuilt from scratch on each call. The two fixed lists are written out in code, and only
        ' the custom list comes from storage.
        dangerousLevelDic = New Dictionary(Of String, List(Of DangerousLevel))
        ' 轻危险
        Dim lightList As New List(Of DangerousLevel)
        lightList.Add(New DangerousLevel(1, "25", "1"))
        lightList.Add(New DangerousLevel(2, "32", "3"))
        lightList.Add(New DangerousLevel(3, "40", "5"))
        lightList.Add(New DangerousLevel(4, "50", "10"))
        lightList.Add(New DangerousLevel(5, "65", "18"))
        lightList.Add(New DangerousLevel(6, "80", "48"))
        ' The second and third constructor arguments are strings, so this row can carry "-".
        lightList.Add(New DangerousLevel(7, "100", "-"))
        dangerousLevelDic.Add("轻危险级", lightList)
        ' 中危险
        Dim centreList As New List(Of DangerousLevel)
        centreList.Add(New DangerousLevel(1, "25", "1"))
        centreList.Add(New DangerousLevel(2, "32", "3"))
        centreList.Add(New DangerousLevel(3, "40", "4"))
        centreList.Add(New DangerousLevel(4, "50", "8"))
        centreList.Add(New DangerousLevel(5, "65", "12"))
        centreList.Add(New DangerousLevel(6, "80", "32"))
        centreList.Add(New DangerousLevel(7, "100", "64"))
        dangerousLevelDic.Add("中危险级", centreList)
        ' 自定义
        Dim customlist As New List(Of DangerousLevel)
        ' With nothing stored yet, the custom list starts as a copy of the medium-level rows.
        Dim customObj As String = DataSaveClass.GetProperValue("危险级设置")
        If String.IsNullOrWhiteSpace(customObj) Then
            customlist.Add(New DangerousLevel(1, "25", "1"))
            customlist.Add(New DangerousLevel(2, "32", "3"))
            customlist.Add(New DangerousLevel(3, "40", "4"))
            customlist.Add(New DangerousLevel(4, "50", "8"))
            customlist.Add(New DangerousLevel(5, "65", "12"))
            customlist.Add(New DangerousLevel(6, "80", "32"))
            customlist.Add(New DangerousLevel(7, "100", "64"))
        Else
            ' Otherwise it is read from the JSON that CacheConfiguationData wrote under the same
            ' key.
            customlist = JsonConvert.DeserializeObject(Of List(Of DangerousLevel))(customObj)
        End If


        dangerousLevelDic.Add("自定义", customlist)

    End Sub
    ''' <summary>
    ''' Finds the selected point's group and centres the active view on it.
    ''' </summary>
    Private Sub ListPoint_DoubleClick(sender As Object, e As EventArgs) Handles ListPoint.DoubleClick
        If ListPoint.SelectedIndex < 0 Then
            Exit Sub
        End If
        Dim selectedString As String = ListPoint.Items.Item(ListPoint.SelectedIndex).ToString
        Dim starPoint As SystemStarPointClass = systemStarPointDic(selectedString)
        Dim selectEleid As New ElementId(starPoint.Id)
        RevitCPUClass.CenterInView(commandData.Application.ActiveUIDocument, m_doc.GetElement(selectEleid))
    End Sub

    ''' <summary>
    ''' One handler limits input to numbers for all six setting boxes.
    ''' </summary>
    Private Sub txtMaxLen_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtMaxLen.KeyPress, txtSubsection.KeyPress, txtInterval.KeyPress, txtDiameter.KeyPress, txtNozzleDiameter.KeyPress, txtpipeDiam.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.Number)
    End Sub
    ''' <summary>
    ''' Clicking empty areas moves focus to BtnChange, so the Leave check of the box being edited
    ''' runs.
    ''' </summary>
    Private Sub Panel2_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Panel2.MouseClick
        BtnChange.Select()
    End Sub
    ''' <summary>
    ''' Draws a gray frame inset by 2 pixels on every side.
    ''' </summary>
    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Panel2.Paint
        Dim poPen = Drawing.Pens.Gray
        Dim recGroupBox As New System.Drawing.Rectangle(2, 2, Panel2.Width - 4, Panel2.Height - 4)
        e.Graphics.DrawRectangle(poPen, recGroupBox)
    End Sub
    Private Sub SplitZong_Panel1_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles SplitZong.Panel1.MouseClick
        BtnChange.Select()
    End Sub
    Private Sub TabControl1_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TabControl1.MouseClick
        BtnChange.Select()
    End Sub
    ''' <summary>
    ''' Raises code 2 so layer visibility follows the box.
    ''' </summary>
    Private Sub cbShow_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbShow.CheckedChanged
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub
    ''' <summary>
    ''' Derivation mode turns on the level configuration and start point controls and turns off the
    ''' pipe diameter box.
    ''' </summary>
    Private Sub cbInfer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDerivation.CheckedChanged

        Dim IsCheck As Boolean = cbDerivation.Checked
        cmbConfiguration.Enabled = IsCheck
        btnConfiguration.Enabled = IsCheck
        ListPoint.Enabled = IsCheck
        BtnGetPoint.Enabled = IsCheck
        BtnDelPoint.Enabled = IsCheck
        BtnDelPointAll.Enabled = IsCheck
        gb_starPoint.Enabled = IsCheck
        lab_diameter.Enabled = Not IsCheck
        txtpipeDiam.Enabled = Not IsCheck
    End Sub
    ''' <summary>
    ''' The DataStorage constructor writes to the document, so it needs a transaction. If it fails,
    ''' DataSaveClass stays Nothing.
    ''' </summary>
    Public Sub CreatDatabase()
        ' 新建数据库项目
        Dim trans As New Transaction(m_doc, "生成数据集")
        Try
            trans.Start()
            DataSaveClass = New DataSaveInDataStorage(m_doc)
            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' An empty stored value gives defaults and leaves the controls as Load set them. Otherwise the
    ''' value is split on commas into nine fields in the order CacheUIDataInDataStorage wrote them,
    ''' for example 1000,800,25,100,4000,True,下喷,False,轻危险级.
    ''' </summary>
    Private Sub InitializeData()
        Dim PropertJsonData As String = DataSaveClass.GetProperValue("喷淋转化设置")
        If PropertJsonData = "" Then
            '默认值
            SprayRuleSettingClass = New SprayRuleSetting()
        Else
            Dim sprayOld As List(Of String) = PropertJsonData.Split(","c).ToList()
            SprayRuleSettingClass = New SprayRuleSetting() With
                {
                  .maxLen = CDbl(sprayOld(0)),
                  .nozzleDiameter = CDbl(sprayOld(1)),
                  .diameter = CDbl(sprayOld(2)),
                  .pipeDiam = CDbl(sprayOld(3)),
                  .subsection = CDbl(sprayOld(4)),
                  .isRed = CBool(sprayOld(5)),
                  .sprayerType = sprayOld(6),
                  .isDerivation = CBool(sprayOld(7)),
                  .configuration = sprayOld(8)
            }

            If SprayRuleSettingClass.isRed Then
                cbRed.Checked = True
            Else
                cbRed.Checked = False
            End If

            txtMaxLen.Text = SprayRuleSettingClass.maxLen.ToString()
            txtNozzleDiameter.Text = SprayRuleSettingClass.nozzleDiameter.ToString()
            txtDiameter.Text = SprayRuleSettingClass.diameter.ToString()
            txtpipeDiam.Text = SprayRuleSettingClass.pipeDiam.ToString()
            txtSubsection.Text = SprayRuleSettingClass.subsection.ToString()
            cbRed.Checked = SprayRuleSettingClass.isRed
            ' Setting Text on the combo box selects the item with that text, which is why Load
            ' adds the items before this runs.
            cmbSprayerType.Text = SprayRuleSettingClass.sprayerType.ToString()
            ' Changing Checked raises cbInfer_CheckedChanged; Load calls it again in case the
            ' value was unchanged.
            cbDerivation.Checked = SprayRuleSettingClass.isDerivation
            cmbConfiguration.Text = SprayRuleSettingClass.configuration.ToString()
        End If


    End Sub
    ''' <summary>
    ''' Must be called inside an open transaction. Booleans join as True or False, which CBool in
    ''' InitializeData reads back.
    ''' </summary>
    Private Sub CacheUIDataInDataStorage()
        Dim SprayMultiSelects As String = SprayRuleSettingClass.maxLen & "," & SprayRuleSettingClass.nozzleDiameter & "," &
                                          SprayRuleSettingClass.diameter & "," & SprayRuleSettingClass.pipeDiam & "," &
                                          SprayRuleSettingClass.subsection & "," & SprayRuleSettingClass.isRed & "," &
                                          SprayRuleSettingClass.sprayerType & "," & SprayRuleSettingClass.isDerivation & "," &
                                          SprayRuleSettingClass.configuration
        DataSaveClass.SetPropertyValue("喷淋转化设置", SprayMultiSelects)


    End Sub
    ''' <summary>
    ''' Stores the list under the key GetDangerousLevel reads; it runs inside the transaction opened
    ''' for code 4.
    ''' </summary>
    Private Sub CacheConfiguationData()
        Dim datajson As String = JsonConvert.SerializeObject(Pcustomlist)
        Me.DataSaveClass.SetPropertyValue("危险级设置", datajson)
    End Sub
    ''' <summary>
    ''' Copies the controls into SprayRuleSettingClass; nothing is stored until
    ''' CacheUIDataInDataStorage runs.
    ''' </summary>
    Private Sub CacheUIData()
        SprayRuleSettingClass.maxLen = CDbl(txtMaxLen.Text)
        SprayRuleSettingClass.nozzleDiameter = CDbl(txtNozzleDiameter.Text)
        SprayRuleSettingClass.diameter = CDbl(txtDiameter.Text)
        SprayRuleSettingClass.pipeDiam = CDbl(txtpipeDiam.Text)
        SprayRuleSettingClass.subsection = CDbl(txtSubsection.Text)
        SprayRuleSettingClass.isRed = cbRed.Checked
        SprayRuleSettingClass.sprayerType = cmbSprayerType.Text
        SprayRuleSettingClass.isDerivation = cbDerivation.Checked
        SprayRuleSettingClass.configuration = cmbConfiguration.Text
    End Sub
End Class
