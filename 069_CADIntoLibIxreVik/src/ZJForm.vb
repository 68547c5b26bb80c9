' Converts drawing geometry on the ZF and ZL layer collections into Revit elements, driven by a
' settings panel. ComPoleClass first extracts pole data from the layers, and ComPoleChangeClass
' then builds elements from that data. There are three entry points: ChangZD converts the whole
' drawing, PickBoxChange limits conversion to a picked box, and PickPointChange limits it to a
' picked point. Each entry point runs conversion, optional alignment and intersection cleanup as
' separate commits of one transaction object. The panel settings round-trip through one '/'-joined
' string: InitializeData splits it on load, CacheUIDataToSql rebuilds it on close, and
' ChangeModel's code-3 branch writes it to DataSaveClass.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RebarChange
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports ComponentFunctionLib
Imports BaseControlLib
Imports FuncIxreVik.RevitDwgClass
Imports RevitLibIxreVik.RevitClass

Public Class ZJForm
    Implements BaseFormInterFace, IModelChangeUpdata
    ''' <summary>
    ''' Marker keys parsed from TextBzKey; they are rebuilt at the start of every conversion run, so
    ''' edits to the box between runs take effect.
    ''' </summary>
    Dim keys() As String
    ''' <summary>
    ''' Layer-name collections received through Init; Load_listzf and Load_listzl copy them into the
    ''' list boxes, and every conversion passes them to ComPoleClass.Init.
    ''' </summary>
    Dim ZFCol As New Collection
    Dim ZLCol As New Collection
    Dim AllLayerCol As New Collection
    ''' <summary>
    ''' Set by PickBoxChange just before ChangeZJ(True), so that DlJChanglehs can hand it to
    ''' ComPoleClass.PickBoxChange; the other paths do not read it.
    ''' </summary>
    Dim PickedBox As PickedBox
    ''' <summary>
    ''' Read in InitializeData and written in ChangeModel, so it must be assigned before the form's
    ''' Load event fires.
    ''' </summary>
    Public DataSaveClass As DataSaveInDataStorage
    ''' <summary>
    ''' Failures collected during a run; each run replaces it with a fresh list before handing it to
    ''' both conversion classes, so the inspect window lists only the latest run.
    ''' </summary>
    Dim mReFailList As New List(Of InspectClass)
    ''' <summary>
    ''' 记录UI上的数据，变化时装入存储器，重新打开时数据还在
    ''' </summary>
    ''' <remarks></remarks>
    Public strs As String = ""
    ''' <summary>
    ''' Base elevation passed to ComPoleChangeClass; SetOffset recomputes it each run, and it keeps
    ''' its previous value if neither height radio button is checked.
    ''' </summary>
    Dim OffSet As Double = 0.0

    ''' <summary>
    ''' Elements taken from ComPoleChangeClass.PoleFine after the first commit, so the alignment
    ''' pass in a later commit can still reach them.
    ''' </summary>
    Dim PoleFineList As New List(Of Element)
    ''' <summary>
    ''' Fixed label; the same text is passed as the tag group to LayerVisibleAndTagCreate and to
    ''' InspectForm.Init.
    ''' </summary>
    Public ReadOnly Property ClassName() As String Implements FuncIxreVik.BaseFormInterFace.ClassName
        Get
            Return "桩基"
        End Get
    End Property

    ''' <summary>
    ''' Stores the caller's collection objects themselves, not copies, so later changes to them
    ''' appear the next time the lists are reloaded.
    ''' </summary>
    Public Sub Init(ZFCol As Microsoft.VisualBasic.Collection, ZLCol As Microsoft.VisualBasic.Collection, AllLayerCol As Microsoft.VisualBasic.Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
    End Sub


    ''' <summary>
    ''' Order matters: rbPeri is set first, the lists are filled and code 2 is raised, and only then
    ''' does InitializeData overwrite the controls with saved values.
    ''' </summary>
    Private Sub DLJForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        rbPeri.Checked = True
        ''更新图层提取显示
        FormReLoad()
        ''初始化数据
        InitializeData()
        ''初始化界面
        FuncIxreVik.PubModule.m_Handler.SetingClick(Me, SplitZong)
    End Sub

    Private Sub InitializeData()
        ' The saved format is 14 '/'-separated fields in the order CacheUIDataToSql writes them;
        ' an empty string means nothing has been saved yet, so defaults are applied.
        Dim strDatas = DataSaveClass.GetProperValue("桩基转化设置")
        If (strDatas = "") Then
            tDJHeight.Text = 1000
            tLevelOffset.Text = 0
            TextBzKey.Text = "ZJ,ZH,WKZ"
            tNameBefore.Text = ""
            BtnIsNeedChangle.Checked = True
            cbShow.Checked = True
            tbSRLeaght.Text = 100
            txtMinPeri.Text = 1200
            txtMaxPeri.Text = 12000
            txtMinArea.Text = 0.08
            txtMaxArea.Text = 20
            rbPeri.Checked = True
            rbSetHeight.Checked = True
            tbName.Text = "ZJ1"
        Else
            ' Fields are read by position: 0 tDJHeight, 1 tLevelOffset, 2 marker keys, 3
            ' tNameBefore, 4 and 5 checkbox flags, 6 tbSRLeaght, 7 to 10 perimeter and area
            ' bounds, 11 and 12 radio codes, 13 tbName. A '/' inside a stored text therefore moves
            ' every later field.
            Dim strs As List(Of String) = strDatas.Split("/").ToList()
            tDJHeight.Text = strs(0)
            tLevelOffset.Text = strs(1)
            TextBzKey.Text = strs(2)
            tNameBefore.Text = strs(3)
            ' A flag of 0 turns the checkbox off; any other number turns it on.
            If CInt(strs(4)) = 0 Then
                BtnIsNeedChangle.Checked = False
            Else
                BtnIsNeedChangle.Checked = True
            End If
            If CInt(strs(5)) = 0 Then
                cbShow.Checked = False
            Else
                cbShow.Checked = True
            End If
            tbSRLeaght.Text = strs(6)
            txtMinPeri.Text = strs(7)
            txtMaxPeri.Text = strs(8)
            txtMinArea.Text = strs(9)
            txtMaxArea.Text = strs(10)
            ' Radio codes: 1 selects the first option of each pair, and any other number,
            ' including the 2 that CacheUIDataToSql writes, selects the second.
            If CInt(strs(11)) = 1 Then
                rbPeri.Checked = True
            Else
                rbArea.Checked = True
            End If
            If CInt(strs(12)) = 1 Then
                rbSetHeight.Checked = True
            Else
                rbSRCT.Checked = True
            End If
            tbName.Text = strs(13)
        End If
    End Sub
    ''' <summary>
    ''' 提取桩基的标注图层
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.ZF)
    End Sub

    Private Sub BtnGetZL_Click(sender As Object, e As EventArgs) Handles BtnGetZL.Click
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.ZL)
    End Sub

    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        ' SetOk runs before the selection check, so it is called even when nothing is selected and
        ' the method returns early.
        AnalogButton.AnalogButton.SetOk()
        If (Me.ListZF.SelectedIndex < 0) Then
            Exit Sub
        End If
        ' Passes the module-level RevitDwgClass.ZFCol, not this form's ZFCol field, together with
        ' the list box.
        FuncIxreVik.PubModule.m_Handler.deleteListBox(Me.ListZF, FuncIxreVik.RevitDwgClass.ZFCol, EnumButtonType.SignalDel)
    End Sub

    Private Sub BtnDelLine_Click(sender As Object, e As EventArgs) Handles BtnDelLine.Click
        AnalogButton.AnalogButton.SetOk()
        If (Me.ListZL.SelectedIndex < 0) Then
            Exit Sub
        End If
        FuncIxreVik.PubModule.m_Handler.deleteListBox(Me.ListZL, FuncIxreVik.RevitDwgClass.ZLCol, EnumButtonType.SignalDel)
    End Sub

    Private Sub BtnDelZfAll_Click(sender As Object, e As EventArgs) Handles BtnDelZfAll.Click
        ' Clears every entry; unlike the single delete, it needs no selection and does not call
        ' SetOk.
        FuncIxreVik.PubModule.m_Handler.deleteListBox(Me.ListZF, FuncIxreVik.RevitDwgClass.ZFCol, EnumButtonType.AllDel)
    End Sub

    Private Sub BtnDelZlAll_Click(sender As Object, e As EventArgs) Handles BtnDelZlAll.Click
        FuncIxreVik.PubModule.m_Handler.deleteListBox(Me.ListZL, FuncIxreVik.RevitDwgClass.ZLCol, EnumButtonType.AllDel)
    End Sub

    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.AllChangeZJ)
    End Sub

    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.SelectChangZJ)
    End Sub

    Private Sub BtnPoint_Click(sender As Object, e As EventArgs) Handles BtnPoint.Click
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.PointChangZJ)
    End Sub

    ''' <summary>
    ''' Both the button and Label1 rerun the same SetingClick call that the Load event makes.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click, Label1.Click
        FuncIxreVik.PubModule.m_Handler.SetingClick(Me, SplitZong)
    End Sub

    Private Sub DLJForm_FormClosed(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        '将UI上的数据保存到字段记录器中
        CacheUIDataToSql()
        If FuncIxreVik.PubModule.m_Handler.IsEventRun() Then
            e.Cancel = True
        Else
            ' With this form as mIObj, code 3 is raised; ChangeModel treats 3 as the request to
            ' write strs to storage.
            FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
            FuncIxreVik.PubModule.m_RevitHandler.EventRaise(3)
            FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.closeUI)
        End If
    End Sub
    Private Sub CacheUIDataToSql()
        ' Builds the 14-field string InitializeData expects; for example, the defaults give
        ' 1000/0/ZJ,ZH,WKZ//1/1/100/1200/12000/0.08/20/1/1/ZJ1.
        strs = ""
        strs = tDJHeight.Text
        strs = strs & "/" & tLevelOffset.Text
        strs = strs & "/" & TextBzKey.Text
        strs = strs & "/" & tNameBefore.Text
        ' Checkboxes are written as 1 or 0, and radio pairs below as 1 or 2.
        If BtnIsNeedChangle.Checked Then
            strs = strs & "/1"
        Else
            strs = strs & "/0"
        End If
        If cbShow.Checked Then
            strs = strs & "/1"
        Else
            strs = strs & "/0"
        End If
        strs = strs & "/" & tbSRLeaght.Text
        strs = strs & "/" & txtMinPeri.Text
        strs = strs & "/" & txtMaxPeri.Text
        strs = strs & "/" & txtMinArea.Text
        strs = strs & "/" & txtMaxArea.Text

        If rbPeri.Checked Then
            strs = strs & "/1"
        Else
            strs = strs & "/2"
        End If

        If rbSetHeight.Checked Then
            strs = strs & "/1"
        Else
            strs = strs & "/2"
        End If
        strs = strs & "/" & tbName.Text
    End Sub
    ''' <summary>
    ''' 桩基转化
    ''' </summary>
    Private Function DlJChanglehs(ByVal bn As Boolean) As Integer
        ' Runs one conversion over the whole drawing (bn False) or over the saved PickedBox (bn
        ' True) and returns the created component count; it is called inside the transaction
        ' ChangeZJ has started.
        mReFailList = New List(Of InspectClass)
        Dim bzkeys As String = TextBzKey.Text
        ' ASCII and full-width commas both become '、' so that one Split handles all three
        ' separators; for example, 'ZJ，ZH,WKZ' gives ZJ, ZH and WKZ.
        bzkeys = bzkeys.Replace(",", "、")
        bzkeys = bzkeys.Replace("，", "、")
        keys = bzkeys.Split("、")
        Dim pole As New ComPoleClass
        Dim planDLJ As New List(Of RebarChange.pole)
        pole.Init(ZFCol, ZLCol, Nothing, AllLayerCol, Me)
        ' The fresh failure list goes to ComPoleClass here and to ComPoleChangeClass below, so
        ' both stages report into the same list.
        pole.SetCol(mReFailList, keys.ToList)
        Dim mjlx As String = ""
        ' mjlx tells InitData whether the area bounds or the perimeter bounds are selected.
        If rbArea.Checked Then
            mjlx = "area"
        Else
            mjlx = "peri"
        End If
        ' Argument order is max area, min area, min perimeter, max perimeter; the two pairs are
        ' ordered differently.
        pole.InitData(txtMaxArea.Text, txtMinArea.Text, txtMinPeri.Text, txtMaxPeri.Text, mjlx, False, "")
        If Not bn Then
            pole.ChangleZD()
        Else
            pole.PickBoxChange(PickedBox)
        End If

        planDLJ = pole.GetPoleData()
        Dim poleChange As New ComPoleChangeClass
        ' SetOffset must run before InitData below, which reads OffSet at that point.
        SetOffset()
        poleChange.InitData(mReFailList, Nothing, Nothing, BtnIsNeedChangle.Checked, tNameBefore.Text, "", "桩基转化", tDJHeight.Text, OffSet, tbName.Text, True, rbSRCT.Checked, tbSRLeaght.Text, Nothing)
        poleChange.ChanglePole(planDLJ)
        ' Kept for the alignment pass that ChangeZJ runs after this transaction is committed.
        PoleFineList = poleChange.PoleFine
        Return poleChange.GetComponentNum()
    End Function
    ''' <summary>
    ''' 设置偏移值
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetOffset()
        ' Set-height mode uses the typed offset; an empty or unparsable box leaves OffSet at 0,
        ' because TryParse writes 0 on failure.
        If rbSetHeight.Checked Then
            Double.TryParse(tLevelOffset.Text, OffSet)
        ElseIf rbSRCT.Checked Then
            ' In the other mode, the offset is the lowest elevation among all
            ' structural-foundation family instances in the document, converted from feet to
            ' metres by multiplying by 304.8 and dividing by 1000.
            Dim alllid As New List(Of Autodesk.Revit.DB.ElementId)
            Dim filter As New FilteredElementCollector(FuncIxreVik.PubModule.doc)
            Dim filtercollector = filter.OfClass(GetType(FamilyInstance))
            filtercollector.OfCategory(BuiltInCategory.OST_StructuralFoundation)
            alllid.AddRange(filtercollector.ToElementIds())
            ' With no such instances, the active view's level elevation is used; for example, a
            ' level at 10 ft gives 10*304.8/1000 = 3.048.
            If alllid.Count = 0 Then
                OffSet = FuncIxreVik.PubModule.doc.ActiveView.GenLevel.Elevation * 304.8 / 1000
            Else
                ' Despite its name, this tracks the minimum; starting at Double.MaxValue lets the
                ' first value found always replace it.
                Dim TopLv As Double = Double.MaxValue
                For Each eleli As ElementId In alllid
                    Dim ele As Element = FuncIxreVik.PubModule.doc.GetElement(eleli)
                    ' Instances with an elevation parameter use its value; for example, values of
                    ' 0 ft and -5 ft leave TopLv at -1.524.
                    If (ele.Parameter(BuiltInParameter.INSTANCE_ELEVATION_PARAM) IsNot Nothing AndAlso ele.Parameter(BuiltInParameter.INSTANCE_ELEVATION_PARAM).HasValue) Then
                        Dim lvs As Double = ele.Parameter(BuiltInParameter.INSTANCE_ELEVATION_PARAM).AsDouble * 304.8 / 1000
                        If (lvs < TopLv) Then
                            TopLv = lvs
                        End If
                    Else
                        ' Instances without that parameter fall back to the lower Z of each
                        ' solid's bounding box, transformed to model coordinates before comparing.
                        Dim solids As List(Of Solid) = GeometryClass.GetSolidFromInstance(FuncIxreVik.PubModule.doc, ele)
                        For Each s As Solid In solids
                            Dim bb As BoundingBoxXYZ = s.GetBoundingBox()
                            Dim lvs As Double = Math.Min(bb.Transform.OfPoint(bb.Min).Z, bb.Transform.OfPoint(bb.Max).Z) * 304.8 / 1000
                            If (lvs < TopLv) Then
                                TopLv = lvs
                            End If
                        Next
                    End If
                Next
                ' A value still at MaxValue means no instance yielded a height, so the level
                ' elevation is used as above.
                If (TopLv = Double.MaxValue) Then
                    OffSet = FuncIxreVik.PubModule.doc.ActiveView.GenLevel.Elevation * 304.8 / 1000
                Else
                    OffSet = TopLv
                End If
            End If
        End If
    End Sub

    Private Sub Load_listzf()
        ' The list is cleared first, so a Nothing collection leaves it empty rather than stale.
        ListZF.Items.Clear()
        Dim layerName As String
        If ZFCol Is Nothing Then
            Exit Sub
        End If
        For Each layerName In ZFCol
            ListZF.Items.Add(layerName)
        Next
    End Sub

    Private Sub Load_listzl()
        ListZL.Items.Clear()
        Dim layerName As String
        If ZLCol Is Nothing Then
            Exit Sub
        End If
        For Each layerName In ZLCol
            ListZL.Items.Add(layerName)
        Next
    End Sub

    Private Sub TextHeight_Leave(sender As Object, e As EventArgs) Handles tDJHeight.Leave
        ' Invalid height input resets to 1000, the same default InitializeData uses.
        If Not InputTextDecideClass.FloatNumberMatch(Me.tDJHeight.Text, 999, False, False) Then
            tDJHeight.Text = 1000
        End If
    End Sub

    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        Load_listzl()
        ' Raises code 2 with this form as mIObj; ChangeModel sends any code other than 3 to
        ' LayerVisibleAndTagCreate.
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(2)
    End Sub

    ''' <summary>
    ''' 一键转化
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        ' Conversion needs at least one ZL layer; the whole-drawing run uses bn False, which also
        ' shows the result dialog.
        If ListZL.Items.Count = 0 Then
            MsgBox("请先提取边线图层。", vbInformation + vbOKOnly, "提示")
            Return False
        End If
        ChangeZJ(False)
        AnalogButton.AnalogButton.SetOk()
        Return True
    End Function

    ''' <summary>
    ''' 桩基转化
    ''' </summary>
    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' A box whose Max and Min lie less than 1.0 apart is ignored, as is any box while ListZL
        ' is empty.
        If (BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1.0) Then
            Exit Sub
        End If
        If ListZL.Items.Count = 0 Then
            MsgBox("请先提取边线图层。", vbInformation + vbOKOnly, "提示")
            Exit Sub
        End If
        ' Stored in the field because DlJChanglehs reads the box from there rather than taking it
        ' as a parameter.
        PickedBox = pickBox
        ChangeZJ(True)
    End Sub
    ''' <summary>
    ''' 一键转化
    ''' </summary>
    Private Sub ChangeZJ(ByVal bn As Boolean)
        ' Elapsed time covers all three transaction phases plus tagging and is reported as hours,
        ' minutes and seconds; for example, 75 seconds shows as 0, 1 and 15.
        Dim beginTime As Date = Date.Now
        Dim qty As Integer = 0
        Progress.MarqueeProgress.Start()
        ' One transaction object is started and committed three times in turn, so each phase is
        ' committed before the next begins.
        Dim trans As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(PubModule.m_doc, "Import CAD")

        Progress.MarqueeProgress.SetTipInfo("正在进行桩基转化")
        Try
            trans.Start()
            qty = DlJChanglehs(bn)
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        Finally
            ' Commit sits in Finally, so whatever was created before an exception is still
            ' committed after the message appears.
            trans.Commit()
        End Try

        Try
            trans.Start()
            ' Alignment applies only in rbSRCT mode; dividing by 304.8 converts a millimetre value
            ' to Revit's internal feet.
            If Me.rbSRCT.Checked Then
                For Each fi As Element In PoleFineList
                    PoleAlignCmd.Align(FuncIxreVik.PubModule.doc, fi, Me.tbSRLeaght.Text / 304.8)
                Next
            End If
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        Finally
            trans.Commit()
        End Try

        ' The temporary 3D view is created outside the transaction and then used by the
        ' intersection check.
        Dim timeView As View3D = RevitLibIxreVik.RevitClass.Create3DView(PubModule.m_doc, "临时三维视图")
        Try
            trans.Start()

            ' Works on the shared ComPoleChangeClass.succeedElemList, not on PoleFineList; errors
            ' in this phase are caught and dropped without any message.
            RevitCPUClass.SetModelAnalysis(ComPoleChangeClass.succeedElemList)
            RevitCPUClass.DeleteInstanceByIntersects(PubModule.m_doc, ComPoleChangeClass.succeedElemList, timeView, 0.164042, False)
        Catch ex As Exception
        Finally
            trans.Commit()
        End Try

        ' Code 3 here goes straight to LayerVisibleAndTagCreate and is separate from the 3 that
        ' ChangeModel treats as a save request.
        PublicMethod.LayerVisibleAndTagCreate(3, Me.cbShow.Checked, False, (New String() {"桩基"}).ToList, ComPoleChangeClass.succeedElemList)

        Progress.MarqueeProgress.close()
        Dim endTime As Date = Date.Now
        Dim usedTime As TimeSpan = endTime.Subtract(beginTime)

        ' A whole-drawing run shows a dialog and the failure window; a box-pick run only writes
        ' the result to statusPrompt.
        If Not bn Then
            Me.Focus()
            TaskDialog.Show("提示", "成功识别" & qty.ToString & "个桩基" & vbCrLf & "时间：" & usedTime.Hours & "时" & usedTime.Minutes & "分" & usedTime.Seconds & "秒")
            '*********提示信息*************
            If mReFailList Is Nothing OrElse mReFailList.Count = 0 Then
                Return
            End If
            ' The lookup is by form name; an InspectForm that is already open is brought forward
            ' and restored instead of a second one being created.
            Dim fT As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms("InspectForm")
            If fT Is Nothing OrElse fT.IsDisposed Then
                Dim izfFile As New InspectForm
                izfFile.Init(mReFailList, "桩基")
                ' The new window is shown only when IsExistErr reports errors, owned by the
                ' control FromHandle returns for the process main window.
                If izfFile.IsExistErr() Then
                    FuncIxreVik.PubModule.m_RevitHandler.mIObj = izfFile
                    Dim thisProcess As Process = System.Diagnostics.Process.GetCurrentProcess
                    Dim ptr As IntPtr = thisProcess.MainWindowHandle
                    izfFile.Show(System.Windows.Forms.Control.FromHandle(ptr))
                End If
            Else
                fT.Activate()
                fT.WindowState = FormWindowState.Normal
            End If

            AnalogButton.AnalogButton.SetOk()
        Else
            FuncIxreVik.PubModule.m_Handler.statusPrompt = "成功识别" & qty.ToString & "个桩基，时间：" & usedTime.Hours & "时" & usedTime.Minutes & "分" & usedTime.Seconds & "秒"
        End If
    End Sub

    Public Sub PickPointChange(ByVal pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
        ' Unlike the other entry points, this also checks ZLCol itself, not just the list box.
        If ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取边线图层。", vbInformation + vbOKOnly, "提示")
            Exit Sub
        End If
        Progress.MarqueeProgress.Start()
        Progress.MarqueeProgress.SetTipInfo("正在进行桩基转化")
        Dim trans As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(PubModule.m_doc, "Import CAD")
        Dim qty As Integer = 0
        Try
            trans.Start()
            ' Runs the same three phases as ChangeZJ, but without tagging, timing or a result
            ' report.
            qty = PointChangle(pickPoint)
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        Finally
            trans.Commit()
        End Try

        Try
            trans.Start()
            If Me.rbSRCT.Checked Then
                For Each fi As Element In PoleFineList
                    PoleAlignCmd.Align(FuncIxreVik.PubModule.doc, fi, Me.tbSRLeaght.Text / 304.8)
                Next
            End If
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        Finally
            trans.Commit()
        End Try

        Dim timeView As View3D = RevitLibIxreVik.RevitClass.Create3DView(PubModule.m_doc, "临时三维视图")
        Try
            trans.Start()
            RevitCPUClass.SetModelAnalysis(ComPoleChangeClass.succeedElemList)
            RevitCPUClass.DeleteInstanceByIntersects(PubModule.m_doc, ComPoleChangeClass.succeedElemList, timeView, 0.164042, False)
        Catch ex As Exception
        Finally
            trans.Commit()
        End Try
        Progress.MarqueeProgress.close()
    End Sub


    ''' <summary>
    ''' 桩基转化
    ''' </summary>
    Public Function PointChangle(pickPoint As XYZ) As Integer
        ' Same setup as DlJChanglehs, except that ComPoleClass.PointChange limits extraction to
        ' the picked point; the caller must already have a transaction open.
        mReFailList = New List(Of InspectClass)
        Dim bzkeys As String = TextBzKey.Text
        bzkeys = bzkeys.Replace(",", "、")
        bzkeys = bzkeys.Replace("，", "、")
        keys = bzkeys.Split("、")
        Dim pole As New ComPoleClass
        Dim planDLJ As New List(Of RebarChange.pole)
        pole.Init(ZFCol, ZLCol, Nothing, AllLayerCol, Me)
        pole.SetCol(mReFailList, keys.ToList)
        Dim mjlx As String = ""
        If rbArea.Checked Then
            mjlx = "area"
        Else
            mjlx = "peri"
        End If
        pole.InitData(txtMaxArea.Text, txtMinArea.Text, txtMinPeri.Text, txtMaxPeri.Text, mjlx, False, "")
        pole.PointChange(pickPoint)
        planDLJ = pole.GetPoleData()
        ' Here SetOffset runs before ComPoleChangeClass is created, still ahead of InitData
        ' reading OffSet.
        SetOffset()
        Dim poleChange As New ComPoleChangeClass
        poleChange.InitData(mReFailList, Nothing, Nothing, BtnIsNeedChangle.Checked, tNameBefore.Text, "", "桩基转化", tDJHeight.Text, OffSet, tbName.Text, True, rbSRCT.Checked, tbSRLeaght.Text, Nothing)
        poleChange.ChanglePole(planDLJ)
        PoleFineList = poleChange.PoleFine
        Return poleChange.GetComponentNum()
    End Function

    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' Code 3 saves strs in its own transaction; a failure rolls back and shows the stack
        ' trace.
        If CInt(obj) = 3 Then
            Dim m_sTransactionSx As Transaction = New Transaction(PubModule.m_doc, "保存数据")
            Try
                m_sTransactionSx.Start()
                DataSaveClass.SetPropertyValue("桩基转化设置", strs)
                m_sTransactionSx.Commit()
            Catch ex As Exception
                m_sTransactionSx.RollBack()
                MsgBox(ex.StackTrace & ex.Message)
            End Try
            Exit Sub
        End If
        ' Every other code refreshes visibility and tags for the succeeded elements using the
        ' current cbShow state.
        PublicMethod.LayerVisibleAndTagCreate(CInt(obj), cbShow.Checked, False, (New String() {"桩基"}).ToList, ComPoleChangeClass.succeedElemList)
    End Sub

    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        ' Toggling the checkbox reapplies visibility through the same code-2 path that FormReLoad
        ' uses.
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(2)
    End Sub

    Private Sub txtMinPeri_Leave(sender As Object, e As EventArgs) Handles txtMinPeri.Leave
        ' Invalid text reverts to the default 1200 and skips the range check.
        If Not InputTextDecideClass.FloatNumberMatch(txtMinPeri.Text, 999, False, True) Then
            txtMinPeri.Text = 1200
            Exit Sub
        End If
        ' A minimum above the maximum is cleared and refocused; for example, 15000 against a
        ' maximum of 12000.
        If CDbl(txtMinPeri.Text) > CDbl(txtMaxPeri.Text) Then
            MsgBox("不可大于最大周长，请重新输入", vbInformation + vbOKOnly, "错误信息")
            txtMinPeri.Text = Nothing
            txtMinPeri.Focus()
        End If
    End Sub

    Private Sub txtmaxPeri_Leave(sender As Object, e As EventArgs) Handles txtMaxPeri.Leave
        If Not InputTextDecideClass.FloatNumberMatch(txtMaxPeri.Text, 999, False, True) Then
            txtMaxPeri.Text = 12000
            Exit Sub
        End If
        If CDbl(txtMinPeri.Text) > CDbl(txtMaxPeri.Text) Then
            MsgBox("不可小于最小周长，请重新输入", vbInformation + vbOKOnly, "错误信息")
            txtMaxPeri.Text = Nothing
            txtMaxPeri.Focus()
        End If
    End Sub

    Private Sub txtMaxArea_Leave(sender As Object, e As EventArgs) Handles txtMaxArea.Leave
        ' Area fields follow the same pattern, with defaults 20 and 0.08.
        If Not InputTextDecideClass.FloatNumberMatch(txtMaxArea.Text, 999, False, True) Then
            txtMaxArea.Text = 20
            Exit Sub
        End If

        If CDbl(txtMinArea.Text) > CDbl(txtMaxArea.Text) Then
            MsgBox("不可小于最小面积，请重新输入", vbInformation + vbOKOnly, "错误信息")
            txtMaxArea.Text = Nothing
            txtMaxArea.Focus()
        End If
    End Sub

    Private Sub txtMinArea_Leave(sender As Object, e As EventArgs) Handles txtMinArea.Leave
        If Not InputTextDecideClass.FloatNumberMatch(txtMinArea.Text, 999, False, True) Then
            txtMinArea.Text = 0.08
            Exit Sub
        End If
        If CDbl(txtMinArea.Text) > CDbl(txtMaxArea.Text) Then
            MsgBox("不可大于最大面积，请重新输入", vbInformation + vbOKOnly, "错误信息")
            txtMinArea.Text = Nothing
            txtMinArea.Focus()
        End If
    End Sub

    Private Sub tLevelOffset_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tLevelOffset.KeyPress
        '标高文本框，只能输入数字与小数点、还有符号-
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.decimals)
    End Sub
    Private Sub tLevelOffset_Leave(sender As Object, e As EventArgs) Handles tLevelOffset.Leave
        ' An empty offset is allowed and is later read as 0 by SetOffset.
        If String.IsNullOrEmpty(tLevelOffset.Text) Then Exit Sub
        ' Unlike the other numeric boxes, a malformed offset is cleared instead of reset to a
        ' default.
        If Not InputTextDecideClass.FloatNumberMatch(tLevelOffset.Text, 999, True, True) Then
            '格式不符合
            tLevelOffset.Text = ""
        End If
    End Sub

    Private Sub tDJHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tDJHeight.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.integer)
    End Sub

    Private Sub txtMinPeri_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMinPeri.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.integer)
    End Sub

    Private Sub txtMaxPeri_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMaxPeri.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.integer)
    End Sub

    Private Sub txtMinArea_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMinArea.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.decimals)
    End Sub

    Private Sub txtMaxArea_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMaxArea.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.decimals)
    End Sub
    Private Sub tNameBefore_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tNameBefore.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.character)
    End Sub
    Private Sub tbSRLeaght_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbSRLeaght.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.positiveInteger)
    End Sub
    Private Sub tbSRLeaght_Leave(sender As Object, e As EventArgs) Handles tbSRLeaght.Leave
        If Not InputTextDecideClass.FloatNumberMatch(tbSRLeaght.Text, 999, False, True) Then
            ' The default alignment length of 100 matches InitializeData.
            tbSRLeaght.Text = 100
        End If
    End Sub
    Private Sub tbName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbName.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.character)
    End Sub
    Private Sub tbName_LostFocus(sender As Object, e As EventArgs) Handles tbName.LostFocus
        ' An empty name falls back to ZJ1, the same default used when nothing has been saved.
        If String.IsNullOrEmpty(tbName.Text) Then
            tbName.Text = "ZJ1"
        End If
    End Sub
    Private Sub txtBSF_LostFocus(sender As Object, e As EventArgs) Handles TextBzKey.LostFocus
        '标识符文本框，输入字符串分析，可以逗号分割
        Dim textArr As String() = TextBzKey.Text.Split(",", "，", "、", "/", "\")
        Dim newText As New List(Of String)
        For i = 0 To textArr.Length - 1
            ' Blank pieces are dropped, but kept pieces are not trimmed; for example, ' ZJ,,ZH/'
            ' becomes ' ZJ,ZH'.
            If textArr(i).Trim(" ") = "" Then Continue For
            newText.Add(textArr(i))
        Next

        ' The pieces are rejoined with ',' only, so this text never contains '/'; if nothing
        ' remains, the default key list is restored.
        If newText.Count > 0 Then
            TextBzKey.Text = newText(0)
            For i = 1 To newText.Count - 1
                TextBzKey.Text = TextBzKey.Text & "," & newText(i)
            Next
        Else
            TextBzKey.Text = "ZJ,ZH,WKZ"
        End If
    End Sub

End Class
