' Converts CAD drawing layers into independent foundation elements in the active Revit document,
' and keeps the dialog's settings between sessions. Settings travel as one slash-separated string:
' InitializeData parses it on load, CacheUIDataToSql rebuilds it into strs on closing, and
' ChangeModel saves strs to DataSaveClass when the UnDoRedo event comes back. A conversion runs in
' two stages. First ComPoleClass gathers pole data from the label and edge layers (DlJChanglehs or
' PointChangle). Then ComPoleChangeClass creates elements using the Offest and IsTopOffset values
' that SetOffset must fill first. Three transactions follow in order, each committed in a Finally
' block: creation, optional alignment to floors, and overlap removal in a temporary 3D view. Most
' Revit-side work is routed through m_Handler or m_RevitHandler events, with mIObj set to the
' target form just before EventRaise.
Imports FuncIxreVik
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Imports FuncIxreVik.PubModule
Imports ProjectXmlAndImge
Imports RebarChange
Imports ComponentFunctionLib
Imports BaseControlLib

Public Class DLJForm
    Implements BaseFormInterFace, IModelChangeUpdata

    #Region "初始化界面"
    ''' <summary>
    ''' Fixed display label for this form, returned through the shared form interface.
    ''' </summary>
    Public ReadOnly Property ClassName() As String Implements BaseFormInterFace.ClassName
        Get
            Return "独立基础"
        End Get
    End Property

    ''' <summary>
    ''' Label keywords split from TextBzKey by the latest DlJChanglehs or PointChangle call.
    ''' </summary>
    Dim keys As String()
    Dim beforeNameStr As String = ""
    ''' <summary>
    ''' Layer-name collections replaced by Init; Load_listzf and Load_listzl fill the list boxes
    ''' from them, and both conversion paths hand them to ComPoleClass.Init.
    ''' </summary>
    Dim ZFCol As New Microsoft.VisualBasic.Collection
    Dim ZLCol As New Microsoft.VisualBasic.Collection
    Dim AllLayerCol As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Box stored by PickBoxChange so that DlJChanglehs can pass it to ComPoleClass when called
    ''' with True.
    ''' </summary>
    Dim PickedBox As PickedBox
    ''' <summary>
    ''' Recreated on each conversion and shared by ComPoleClass.SetCol and
    ''' ComPoleChangeClass.InitData; after a one-click conversion a non-empty list opens
    ''' InspectForm.
    ''' </summary>
    Dim mReFailList As New List(Of InspectClass)
    Dim TagList As New List(Of IndependentTag)                  '独基实例
    Public DataSaveClass As DataSaveInDataStorage
    ''' <summary>
    ''' Serialized settings built by CacheUIDataToSql; ChangeModel writes this value on UnDoRedo, so
    ''' it must be rebuilt before that event fires.
    ''' </summary>
    Public strs As String = ""
    ''' <summary>
    ''' Replaces the form's three layer collections with the ones passed in; SetCache passes the
    ''' RevitDwgClass collections.
    ''' </summary>
    Public Sub Init(ByVal ZFCol As Microsoft.VisualBasic.Collection, ByVal ZLCol As Microsoft.VisualBasic.Collection, ByVal AllLayerCol As Microsoft.VisualBasic.Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
    End Sub

    Private Sub DLJForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.rbPeri.Checked = True
        ' FormReLoad fills the layer lists before InitializeData restores the saved control
        ' values.
        FormReLoad()
        InitializeData()
        m_Handler.SetingClick(Me, SplitZong)
    End Sub

    Private Sub InitializeData()
        ' Reads 14 slash-separated fields in the order CacheUIDataToSql writes them: height,
        ' offset, keys, prefix, change flag, show flag, min/max perimeter, min/max area, filter
        ' mode, height mode, level index, name. For example,
        ' "1000/0/CT,J,ZT//1/1/3200/12000/0.64/9/1/1/0/CT1" has an empty prefix between the two
        ' adjacent slashes.
        Dim DjStr As String = DataSaveClass.GetProperValue("独基转化设置")
        ' An empty value means nothing has been saved yet, so the defaults are used.
        If DjStr = "" Then
            Me.tDJHeight.Text = 1000
            Me.tLevelOffset.Text = 0
            Me.TextBzKey.Text = "CT,J,ZT"
            Me.tNameBefore.Text = ""
            Me.BtnIsNeedChangle.Checked = True
            Me.cbShow.Checked = True
            Me.txtMinPeri.Text = 3200
            Me.txtMaxPeri.Text = 12000
            Me.txtMinArea.Text = 0.64
            Me.txtMaxArea.Text = 9
            Me.rbPeri.Checked = True
            Me.rbSetHeight.Checked = True
            Me.cbLevel.SelectedIndex = 0
            Me.tbName.Text = "CT1"
        Else
            ' Positions are fixed, so a stored value with fewer than 14 fields throws on indexing,
            ' and a slash inside a field would shift every later field.
            Dim Strlist As List(Of String) = DjStr.Split("/"c).ToList
            Me.tDJHeight.Text = Strlist(0)
            Me.tLevelOffset.Text = Strlist(1)
            Me.TextBzKey.Text = Strlist(2)
            Me.tNameBefore.Text = Strlist(3)
            ' Flag fields store 0 for unchecked; any other integer counts as checked.
            If CInt(Strlist(4)) = 0 Then
                Me.BtnIsNeedChangle.Checked = False
            Else
                Me.BtnIsNeedChangle.Checked = True
            End If
            If CInt(Strlist(5)) = 0 Then
                Me.cbShow.Checked = False
            Else
                Me.cbShow.Checked = True
            End If
            Me.txtMinPeri.Text = Strlist(6)
            Me.txtMaxPeri.Text = Strlist(7)
            Me.txtMinArea.Text = Strlist(8)
            Me.txtMaxArea.Text = Strlist(9)
            ' Radio pairs store 1 for the first option; any other value selects the second.
            If CInt(Strlist(10)) = 1 Then
                rbPeri.Checked = True
            Else
                rbArea.Checked = True
            End If
            If CInt(Strlist(11)) = 1 Then
                rbSetHeight.Checked = True
            Else
                rbSetByDB.Checked = True
            End If
            Me.cbLevel.SelectedIndex = CInt(Strlist(12))
            Me.tbName.Text = Strlist(13)
        End If
    End Sub
    #End Region

    #Region "提取图层按钮"
    '提取标注
    Private Sub BtnGetZF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetZF.Click
        m_Handler.EventRaise(EnumButtonType.GetBZ)
    End Sub
    '提取边线
    Private Sub BtnGetZL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetZL.Click
        m_Handler.EventRaise(EnumButtonType.GetBX)
    End Sub

    '删除一条标注图层
    Private Sub BtnDelZF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZF.Click
        ' SetOk runs before the selection check, so it runs even when nothing is selected.
        AnalogButton.AnalogButton.SetOk()
        If ListZF.SelectedIndex < 0 Then
            Return
        End If
        ' Removes from the shared RevitDwgClass collection rather than from the form's ZFCol
        ' field; the two are the same object only when Init received them, as SetCache does.
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.DelBzOne)
    End Sub

    '删除一条边线图层
    Private Sub BtnDelLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelLine.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZL.SelectedIndex < 0 Then
            Return
        End If
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.DelBzOne)
    End Sub

    '删除所有的标注图层
    Private Sub BtnDelZfAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZfAll.Click
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.DelBzAll)
    End Sub
    '删除所有的边线图层
    Private Sub BtnDelZlAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZlAll.Click
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.DelBzAll)
    End Sub
    #End Region

    #Region "一键转化"
    Private Sub BtnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChange.Click
        AnalogButton.AnalogButton.SetOk()
        m_Handler.EventRaise(EnumButtonType.YJTaohui)
    End Sub
#End Region

    #Region "框选"
    Private Sub BtnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelect.Click
        AnalogButton.AnalogButton.SetOk()
        m_Handler.EventRaise(EnumButtonType.BoxChangeModel)
    End Sub
#End Region

    #Region "点选"
    Private Sub BtnPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPoint.Click
        AnalogButton.AnalogButton.SetOk()
        m_Handler.EventRaise(EnumButtonType.DlgSinglePick)
    End Sub
    #End Region

    #Region "设置"
    '设置界面
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        m_Handler.SetingClick(Me, SplitZong)
    End Sub
#End Region

    #Region "提交数据"
    ''' <summary>
    ''' CacheUIDataToSql runs first, so strs is current even if the close is cancelled. While a
    ''' handler event is still running, the close is refused. Otherwise UnDoRedo is raised so that
    ''' ChangeModel persists strs, and CloseDlg follows.
    ''' </summary>
    Private Sub DLJForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        CacheUIDataToSql()
        If m_Handler.IsEventRun Then
            e.Cancel = True
        Else
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(EnumRevitElementType.UnDoRedo)
            m_Handler.EventRaise(EnumButtonType.CloseDlg)
        End If
    End Sub

    ''' <summary>
    ''' Writes the fields in exactly the order InitializeData reads them. Check boxes are written as
    ''' 1/0 and radio pairs as 1/2, so adding a field means changing both methods together.
    ''' </summary>
    Private Sub CacheUIDataToSql()
        strs = ""
        strs = tDJHeight.Text
        strs &= "/" & tLevelOffset.Text
        strs &= "/" & TextBzKey.Text
        strs &= "/" & tNameBefore.Text
        If BtnIsNeedChangle.Checked Then
            strs &= "/" & "1"
        Else
            strs &= "/" & "0"
        End If
        If cbShow.Checked Then
            strs &= "/" & "1"
        Else
            strs &= "/" & "0"
        End If
        strs &= "/" & txtMinPeri.Text
        strs &= "/" & txtMaxPeri.Text
        strs &= "/" & txtMinArea.Text
        strs &= "/" & txtMaxArea.Text
        If Me.rbPeri.Checked = True Then
            strs &= "/" & "1"
        Else
            strs &= "/" & "2"
        End If
        If Me.rbSetHeight.Checked = True Then
            strs &= "/" & "1"
        Else
            strs &= "/" & "2"
        End If

        strs &= "/" & cbLevel.SelectedIndex.ToString
        strs &= "/" & tbName.Text
    End Sub
 #End Region

    #Region "独基转化"
    ''' <summary>
    ''' Gathers pole data for the one-click or box path. False scans the whole drawing through
    ''' ChangleZD; True limits the scan to PickedBox. Keywords are split on ASCII commas, full-width
    ''' commas and enumeration commas.
    ''' </summary>
    Private Function DlJChanglehs(ByVal bn As Boolean) As List(Of pole)
        mReFailList = New List(Of InspectClass)
        Dim bzStr As String = TextBzKey.Text
        keys = bzStr.Split(New Char() {","c, "，"c, "、"c})

        Dim bzClass As New ComPoleClass
        Dim lastPolesCol As New List(Of pole)
        bzClass.Init(ZFCol, ZLCol, Nothing, AllLayerCol, Me)
        Dim dikeys = keys.ToList
        bzClass.SetCol(mReFailList, dikeys)

        Dim Dtype As String = ""
        If rbArea.Checked = True Then
            Dtype = "area"
        Else
            Dtype = "peri"
        End If
        ' The argument order here is max area, min area, min perimeter, max perimeter; Dtype tells
        ' ComPoleClass whether the area or the perimeter bounds apply.
        bzClass.InitData(txtMaxArea.Text, txtMinArea.Text, txtMinPeri.Text, txtMaxPeri.Text, Dtype, False, "")
        If bn = False Then
            bzClass.ChangleZD()
        Else
            bzClass.PickBoxChange(PickedBox)
        End If
        lastPolesCol = bzClass.GetPoleData

        Return lastPolesCol
    End Function

    ''' <summary>
    ''' Base offset and top/bottom flag written by SetOffset and read when ComPoleChangeClass is
    ''' initialised.
    ''' </summary>
    Dim Offest As Double = 0
    Dim IsTopOffset As Boolean = True
    ''' <summary>
    ''' Elements created by the latest ChanglePole call; in by-floor mode the second transaction
    ''' aligns each one with DJAlignCmd.
    ''' </summary>
    Dim PoleFineList As New List(Of Element)
    ''' <summary>
    ''' Creates elements from gathered poles and must run inside a transaction the caller has
    ''' started. SetOffset is called first because Offest and IsTopOffset are passed by value to
    ''' InitData.
    ''' </summary>
    Private Function ChangeDLJC(ByVal lastPolesCol As List(Of pole)) As Integer
        Dim SuccessNum As Integer
        Dim bzClass As New ComPoleChangeClass

        SetOffset()
        Dim sortInfo As Dictionary(Of String, String()) = GetDJSortInfo()
        bzClass.InitData(mReFailList, Nothing, Nothing, BtnIsNeedChangle.Checked, tNameBefore.Text, "独立基础(桩承台)", "独立基础转化", tDJHeight.Text, Offest, tbName.Text, IsTopOffset, rbSetByDB.Checked, 100, Nothing)
        bzClass.ChanglePole(lastPolesCol)
        '获取成功数
        PoleFineList = bzClass.PoleFine

        SuccessNum = bzClass.GetComponentNum()

        Return SuccessNum
    End Function

    '设置标高和偏移
    Private Sub SetOffset()
        ' Fixed-height mode takes the offset straight from the text box, with empty meaning 0.
        ' Index 0 of cbLevel sets IsTopOffset to True.
        If rbSetHeight.Checked = True Then
            Offest = If(String.IsNullOrEmpty(tLevelOffset.Text), 0, CDbl(tLevelOffset.Text))
            IsTopOffset = IIf(cbLevel.SelectedIndex = 0, True, False)
        ElseIf Me.rbSetByDB.Checked = True Then
            Dim floorIds As New List(Of ElementId)
            ' By-floor mode looks at every floor in the document and keeps the lowest value found.
            ' Revit feet are converted with *304.8/1000, so 10 ft becomes 3.048. Floors at 0.1 and
            ' -0.05 give -0.05.
            Dim floorCollector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors)
            floorIds.AddRange(floorCollector.ToElementIds)

            If floorIds.Count = 0 Then
                Offest = doc.ActiveView.GenLevel.Elevation * 304.8 / 1000
            Else
                Dim maxOffest = Double.MaxValue
                For Each tempid In floorIds
                    Dim tempelem = doc.GetElement(tempid)
                    ' Floors with a height-above-level value use it. Otherwise the top of each
                    ' solid's bounding box stands in for it.
                    If tempelem.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).HasValue Then
                        Dim tempMaxOffest = tempelem.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble * 304.8 / 1000
                        If tempMaxOffest < maxOffest Then
                            maxOffest = tempMaxOffest
                        End If
                    Else
                        Dim solids As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, tempelem)
                        For Each tempSolid In solids
                            Dim bb As BoundingBoxXYZ = tempSolid.GetBoundingBox
                            ' Both box corners are mapped through the box transform into model
                            ' coordinates, and the larger Z is taken as the solid's top.
                            Dim tempMaxOffest = Math.Max(bb.Transform.OfPoint(bb.Min).Z, bb.Transform.OfPoint(bb.Max).Z) * 304.8 / 1000
                            If tempMaxOffest < maxOffest Then
                                maxOffest = tempMaxOffest
                            End If
                        Next

                    End If
                Next
                ' The MaxValue sentinel survives when no floor gave a value, for example when
                ' every floor lacks the parameter and has no solids; the active view's level
                ' elevation is used instead.
                If maxOffest = Double.MaxValue Then
                    Offest = doc.ActiveView.GenLevel.Elevation * 304.8 / 1000
                Else
                    Offest = maxOffest
                End If
            End If
            ' By-floor mode always measures the offset as a top offset, whatever cbLevel shows.
            IsTopOffset = True
        End If
    End Sub
    ''' <summary>
    ''' Returns one entry keyed by the element type name, holding the split keywords. String.Split
    ''' never returns Nothing, so the entry is always added.
    ''' </summary>
    Private Function GetDJSortInfo() As Dictionary(Of String, String())
        Dim DJALIASList As New Dictionary(Of String, String())
        Dim bzkeys As String() = TextBzKey.Text.Split(New Char() {","c, "，"c, "、"c})
        If bzkeys IsNot Nothing Then
            DJALIASList.Add("独立基础(桩承台)", bzkeys)
        End If
        Return DJALIASList
    End Function

    ''' <summary>
    ''' Rebuilds the label list from ZFCol; a Nothing collection leaves the list empty.
    ''' </summary>
    Private Sub Load_listzf()
        ListZF.Items.Clear()
        If Not (ZFCol Is Nothing) Then
            Dim layername As String
            For Each layername In ZFCol
                ListZF.Items.Add(layername)
            Next
        End If
    End Sub

    Private Sub Load_listzl()
        ListZL.Items.Clear()
        If Not (ZLCol Is Nothing) Then
            Dim layername As String
            For Each layername In ZLCol
                ListZL.Items.Add(layername)
            Next
        End If
    End Sub

    Dim IsOpenTable As Boolean = False                     '是否打开表格
    Private Sub TextHeight_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tDJHeight.Leave
        ' Text that fails the numeric check resets the height to 1000.
        If Not InputTextDecideClass.FloatNumberMatch(tDJHeight.Text, 999, False, False) Then
            tDJHeight.Text = 1000
        End If
    End Sub

    ''' <summary>
    ''' Refreshes both layer lists. It then raises ReTable while a table round-trip is pending,
    ''' otherwise DLJ. ChangeModel turns ReTable into OpenTable and passes DLJ to the visibility
    ''' update.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        Load_listzl()
        If Me.IsOpenTable Then
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(EnumRevitElementType.ReTable)
        Else
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(EnumRevitElementType.DLJ)
        End If
    End Sub

    ''' <summary>
    ''' Refuses to run without edge layers; otherwise it takes the whole-drawing path, which ends
    ''' with the summary dialog. Returns False only in the refusal case.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        If Me.ListZL.Items.Count = 0 Then
            MsgBox("请先提取边线图层。", 64 + 0, "提示")
            Return False
        End If
        ChangeDLJC(False)
        AnalogButton.AnalogButton.SetOk()
        Return True
    End Function
    '框选转化
    Public Sub PickBoxChange(ByVal pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' A box whose corners are less than 1 apart, as measured by CalcDistance, is ignored.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
            Return
        End If
        If Me.ListZL.Items.Count = 0 Then
            MsgBox("请先提取边线图层。", 64 + 0, "提示")
            Return
        End If
        ' Stored before ChangeDLJC(True) because DlJChanglehs reads the field rather than a
        ' parameter.
        PickedBox = pickBox
        ChangeDLJC(True)
    End Sub
    '一键转化
    Public Sub ChangeDLJC(ByVal bn As Boolean)
        Dim starttime As Date = Date.Now
        Dim successNum As Integer = 0
        Progress.MarqueeProgress.Start()
        Dim tran As Transaction = New Transaction(m_doc, "Import CAD")
        Progress.MarqueeProgress.SetTipInfo("正在进行独立基础转化")
        Dim lastPolesCol As New List(Of pole)
        Try
            lastPolesCol = DlJChanglehs(bn)
        Catch ex As Exception
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        End Try

        Try
            tran.Start()
            successNum = ChangeDLJC(lastPolesCol)
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        Finally
            ' Committing in Finally keeps whatever was created before an exception.
            tran.Commit()
        End Try

        Try
            tran.Start()
            ' Alignment runs only in by-floor mode and uses PoleFineList from the creation step.
            If rbSetByDB.Checked = True Then
                For Each tempele In PoleFineList
                    DJAlignCmd.Align(doc, tempele)
                Next
            End If

        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        Finally
            tran.Commit()
        End Try

        ' The temporary 3D view is created before the third transaction starts. Failures in model
        ' analysis or overlap removal are silently ignored; the value 0.164042 is passed through
        ' as given.
        Dim tempView As View3D = RevitClass.Create3DView(m_doc, "临时三维视图")
        Try
            tran.Start()
            ' succeedElemList is shared on ComPoleChangeClass; here it holds the elements the
            ' visibility and tag step acts on.
            RevitCPUClass.SetModelAnalysis(ComPoleChangeClass.succeedElemList)
            RevitCPUClass.DeleteInstanceByIntersects(m_doc, ComPoleChangeClass.succeedElemList, tempView, 0.164042, False)
        Catch ex As Exception

        Finally
            tran.Commit()
        End Try
        PublicMethod.LayerVisibleAndTagCreate(3, Me.cbShow.Checked, False, New String() {"独立基础"}.ToList(), ComPoleChangeClass.succeedElemList)
        Progress.MarqueeProgress.close()

        Dim endTime As Date = Date.Now
        Dim timeSpan As TimeSpan = endTime.Subtract(starttime)
        ' One-click runs show a timed summary and any inspection results. Box runs only set the
        ' handler's status text. Hours excludes whole days, so 1 min 5 s reads as 0时1分5秒.
        If Not bn Then
            Me.Focus()
            TaskDialog.Show("提示", "成功识别" & successNum.ToString & "个独立基础" & vbCrLf &
                            "时间：" & timeSpan.Hours & "时" & timeSpan.Minutes & "分" & timeSpan.Seconds & "秒")
            If mReFailList Is Nothing OrElse mReFailList.Count = 0 Then
                Return
            End If
            ' An open InspectForm is restored and activated. A new one is shown, owned by the main
            ' process window, only when it reports errors.
            Dim existForm As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms("InspectForm")
            If existForm Is Nothing OrElse existForm.IsDisposed Then
                Dim formnew As New InspectForm
                formnew.Init(mReFailList, "独立基础")
                If formnew.IsExistErr Then
                    m_RevitHandler.mIObj = formnew
                    Dim handle As IntPtr = Process.GetCurrentProcess().MainWindowHandle()
                    formnew.Show(System.Windows.Forms.Control.FromHandle(handle))
                End If
            Else
                existForm.Activate()
                existForm.WindowState = System.Windows.Forms.FormWindowState.Normal
            End If
            AnalogButton.AnalogButton.SetOk()
        Else
            m_Handler.statusPrompt = "成功识别" & successNum.ToString & "个独立基础，时间：" & timeSpan.Hours & "时" & timeSpan.Minutes & "分" & timeSpan.Seconds & "秒"
        End If
    End Sub
#End Region
    
    #Region "关于点选"
    '单选转化
    Public Sub PickPointChange(ByVal pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
        ' Needs both the edge list box and ZLCol to be non-empty.
        If Me.ListZL.Items.Count = 0 OrElse Me.ZLCol.Count = 0 Then
            MsgBox("请先提取边线图层。", 64 + 0, "提示")
            Return
        End If
        Progress.MarqueeProgress.Start()
        Progress.MarqueeProgress.SetTipInfo("正在进行独立基础转化")
        Dim tran As Transaction = New Transaction(m_doc, "Import CAD")
        Dim successNum As Integer = 0
        ' Unlike ChangeDLJC, gathering and creation share one transaction here, and there is no
        ' summary dialog or tag step afterwards.
        Try
            tran.Start()
            successNum = PointChangle(pickPoint)
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        Finally
            tran.Commit()
        End Try

        Try
            tran.Start()
            If rbSetByDB.Checked = True Then
                For Each tempele In PoleFineList
                    DJAlignCmd.Align(doc, tempele)
                Next
            End If

        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        Finally
            tran.Commit()
        End Try

        Dim tempView As View3D = RevitClass.Create3DView(m_doc, "临时三维视图")
        Try
            tran.Start()
            RevitCPUClass.SetModelAnalysis(ComPoleChangeClass.succeedElemList)
            RevitCPUClass.DeleteInstanceByIntersects(m_doc, ComPoleChangeClass.succeedElemList, tempView, 0.164042, False)
        Catch ex As Exception

        Finally
            tran.Commit()
        End Try

        Progress.MarqueeProgress.close()
    End Sub

    ''' <summary>
    ''' Mirrors DlJChanglehs followed by ChangeDLJC(list), but gathers at a single point through
    ''' PointChange. It must run inside an open transaction because it creates elements.
    ''' </summary>
    Public Function PointChangle(ByVal pickPoint As XYZ) As Integer
        mReFailList = New List(Of InspectClass)
        Dim bzStr As String = TextBzKey.Text
        keys = bzStr.Split(New Char() {","c, "，"c, "、"c})

        Dim bzClass As New ComPoleClass
        Dim lastPolesCol As New List(Of pole)
        bzClass.Init(ZFCol, ZLCol, Nothing, AllLayerCol, Me)
        Dim dikeys = keys.ToList
        bzClass.SetCol(mReFailList, dikeys)

        Dim Dtype As String = ""
        If rbArea.Checked = True Then
            Dtype = "area"
        Else
            Dtype = "peri"
        End If
        bzClass.InitData(txtMaxArea.Text, txtMinArea.Text, txtMinPeri.Text, txtMaxPeri.Text, Dtype, False, "")
        bzClass.PointChange(pickPoint)
        lastPolesCol = bzClass.GetPoleData

        '设置标高和偏移
        SetOffset()
        Dim sortInfo As Dictionary(Of String, String()) = GetDJSortInfo()

        Dim changeclass As New ComPoleChangeClass
        changeclass.InitData(mReFailList, Nothing, Nothing, BtnIsNeedChangle.Checked, tNameBefore.Text, "独立基础(桩承台)", "独立基础转化", tDJHeight.Text, Offest, tbName.Text, IsTopOffset, rbSetByDB.Checked, 100, Nothing)
        changeclass.ChanglePole(lastPolesCol)
        PoleFineList = changeclass.PoleFine
        Dim SuccessNum As Integer = changeclass.GetComponentNum

        Return SuccessNum
    End Function
    #End Region

    #Region "切换图层"
    Public Sub ChangeModel(ByVal obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' UnDoRedo saves strs under the settings key in its own transaction and rolls back if
        ' saving fails.
        If CInt(obj) = EnumRevitElementType.UnDoRedo Then
            Dim tran = New Transaction(m_doc, "保存数据")
            Try
                tran.Start()
                DataSaveClass.SetPropertyValue("独基转化设置", strs)
                tran.Commit()
            Catch ex As Exception
                tran.RollBack()
                MsgBox(ex.StackTrace & ex.Message)
            End Try
        ElseIf CInt(obj) = EnumRevitElementType.ReTable Then
            OpenTable()
        Else
            ' Any other value, including DLJ, is passed unchanged to the visibility and tag update
            ' for the succeeded elements.
            PublicMethod.LayerVisibleAndTagCreate(obj, cbShow.Checked, False, New String() {"独立基础"}.ToList(), ComPoleChangeClass.succeedElemList)
        End If
    End Sub

    '改变图元和标记可见性
    Private Sub cbShow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbShow.CheckedChanged
        ' Toggling cbShow raises DLJ, so ChangeModel reapplies visibility with the new check
        ' state.
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(EnumRevitElementType.DLJ)
    End Sub
#End Region

    #Region "文本处理"
    Private Sub txtMinPeri_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinPeri.Leave
        ' Invalid text resets to the default and skips the comparison. Valid text above the
        ' maximum is cleared and refocused; for example, 15000 against 12000 is cleared.
        If Not InputTextDecideClass.FloatNumberMatch(Me.txtMinPeri.Text, 999, False, True) Then
            Me.txtMinPeri.Text = 3200
            Exit Sub
        Else
            If CDbl(txtMinPeri.Text) > CDbl(txtMaxPeri.Text) Then
                MsgBox("不可大于最大周长，请重新输入", 64 + 0, "错误信息")
                Me.txtMinPeri.Text = Nothing
                Me.txtMinPeri.Focus()
            End If
        End If
    End Sub

    Private Sub txtmaxPeri_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxPeri.Leave
        If Not InputTextDecideClass.FloatNumberMatch(Me.txtMaxPeri.Text, 999, False, True) Then
            Me.txtMaxPeri.Text = 12000
            Exit Sub
        End If
        ' CDbl on the other box assumes it holds a number; a box cleared by the paired check would
        ' make this throw.
        If CDbl(Me.txtMinPeri.Text) > CDbl(Me.txtMaxPeri.Text) Then
            MsgBox("不可小于最小周长，请重新输入", 64 + 0, "错误信息")
            Me.txtMaxPeri.Text = Nothing
            Me.txtMaxPeri.Focus()
        End If
    End Sub

    Private Sub txtMaxArea_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxArea.Leave
        If Not InputTextDecideClass.FloatNumberMatch(Me.txtMaxArea.Text, 999, False, True) Then
            Me.txtMaxArea.Text = 9
            Exit Sub
        End If
        If CDbl(Me.txtMinArea.Text) > CDbl(Me.txtMaxArea.Text) Then
            MsgBox("不可小于最小面积，请重新输入", 64 + 0, "错误信息")
            Me.txtMaxArea.Text = Nothing
            Me.txtMaxArea.Focus()
            Return
        End If
    End Sub

    Private Sub txtMinArea_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinArea.Leave
        If Not InputTextDecideClass.FloatNumberMatch(Me.txtMinArea.Text, 999, False, True) Then
            Me.txtMinArea.Text = 0.64
            Exit Sub
        End If
        If CDbl(Me.txtMinArea.Text) > CDbl(Me.txtMaxArea.Text) Then
            MsgBox("不可大于最大面积，请重新输入", 64 + 0, "错误信息")
            Me.txtMinArea.Text = Nothing
            Me.txtMinArea.Focus()
            Return
        End If
    End Sub
#End Region

    #Region "限制文本框的输入"
    Private Sub tLevelOffset_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tLevelOffset.KeyPress
        ' The offset accepts a minus sign; height and perimeter boxes accept digits only.
        Call InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.OnlyNumAndMinusAndBs)
    End Sub
    Private Sub tDJHeight_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tDJHeight.KeyPress
        Call InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.OnlyNumAndBs)
    End Sub
    Private Sub tLevelOffset_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tLevelOffset.Leave
        ' An empty offset is allowed and SetOffset treats it as 0; invalid text is cleared to
        ' empty, which also means 0.
        If String.IsNullOrEmpty(tLevelOffset.Text) Then
            Exit Sub
        End If
        If Not InputTextDecideClass.FloatNumberMatch(tLevelOffset.Text, 999, True, True) Then
            tLevelOffset.Text = ""
            Exit Sub
        End If
    End Sub
    Private Sub txtMinPeri_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMinPeri.KeyPress
        Call InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.OnlyNumAndBs)
    End Sub
    Private Sub txtMaxPeri_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxPeri.KeyPress
        Call InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.OnlyNumAndBs)
    End Sub

    Private Sub txtMinArea_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMinArea.KeyPress
        ' Area boxes accept decimals, so defaults such as 0.64 can be typed.
        Call InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.NumberDecimal)
    End Sub
    Private Sub txtMaxArea_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxArea.KeyPress
        Call InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.NumberDecimal)
    End Sub

    '限制名称前缀的输入
    Private Sub tNameBefore_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tNameBefore.KeyPress
        ' Prefix and name are limited to letters and digits, which keeps slashes out of the saved
        ' settings string.
        Call InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.OnlyInputEnglishAndNumAndBs)
    End Sub

#End Region

    #Region "打开表格"
    '从表格反过来提取图层信息
    Private Sub btnDJTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDJTable.Click
        AnalogButton.AnalogButton.SetActiveWindow(Process.GetCurrentProcess.MainWindowHandle)
        AnalogButton.AnalogButton.SetOk()
        AnalogButton.AnalogButton.SetOk()
        ' Hides this form and caches the current layer collections under the foundation key. It
        ' then flags a pending table round-trip and raises ReTable, which reaches OpenTable
        ' through ChangeModel.
        Me.Visible = False
        Cache.SaveCacheData("独立基础", RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol, RevitDwgClass.CADGroupCol)
        m_RevitHandler.mIObj = Me
        IsOpenTable = True
        m_RevitHandler.EventRaise(EnumRevitElementType.ReTable)
    End Sub

    ''' <summary>
    ''' Clears the pending flag and makes the linked drawing visible. It then reinitialises
    ''' RevitDwgClass and empties its layer collections, so the table form starts from nothing.
    ''' Finally it registers the table form, owned by the main window, as the handler's current
    ''' form.
    ''' </summary>
    Public Sub OpenTable()
        IsOpenTable = False
        Dim tran As New Transaction(m_doc, "visible")
        Try
            tran.Start()
            RevitDwgClass.SetSelectedDwgVisible(True)
        Catch ex As Exception
        Finally
            tran.Commit()
        End Try

        LogTextClass.WriteLogText("独立基础表转化")
        RevitDwgClass.InitData(commandData)
        Dim changeTableFrm As New DLJCTableChangeFrm
        RevitDwgClass.ZFCol.Clear()
        RevitDwgClass.ZLCol.Clear()
        RevitDwgClass.AllLayerCol.Clear()
        changeTableFrm.DJForm = Me
        Dim handle As IntPtr = Process.GetCurrentProcess().MainWindowHandle()
        changeTableFrm.Show(System.Windows.Forms.Control.FromHandle(handle))
        m_Handler.m_FormType = FormType.独立基础转化表
        m_Handler.m_Form = changeTableFrm
    End Sub

    '设置缓存
    Public Sub SetCache()
        ' Reverses OpenTable: restores the cached foundation layers into RevitDwgClass and rebinds
        ' them through Init. It then shows this form again, refreshes visibility and registers the
        ' form back with the handler.
        LogTextClass.WriteLogText("独立基础转化")
        RevitDwgClass.InitData(commandData)

        FuncIxreVik.Cache.SetCacheData("独立基础")

        Init(RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.AllLayerCol)
        Me.Visible = True
        PublicMethod.LayerVisibleAndTagCreate(2, Me.cbShow.Checked, False, New String() {"独立基础"}.ToList(), ComPoleChangeClass.succeedElemList)
        m_Handler.m_FormType = FormType.独立基础转化
        m_Handler.m_Form = Me
    End Sub


    Private Sub tbName_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles tbName.KeyPress
        Call InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.OnlyInputEnglishAndNumAndBs)
    End Sub

    Private Sub tbName_LostFocus(sender As System.Object, e As System.EventArgs) Handles tbName.LostFocus
        ' An empty name falls back to CT1, so ComPoleChangeClass always receives a name.
        If String.IsNullOrEmpty(tbName.Text) Then
            tbName.Text = "CT1"
        End If
    End Sub

    Private Sub txtBSF_LostFocus(sender As Object, e As EventArgs) Handles TextBzKey.LostFocus
        ' Normalizes keywords: it splits on commas, enumeration commas and both slashes, drops
        ' entries that are blank after trimming spaces, and rejoins the rest with ASCII commas.
        ' For example, "CT，，J/ZT" becomes "CT,J,ZT". Kept entries are not trimmed, so " J" keeps
        ' its leading space.
        Dim bzkeys As String() = TextBzKey.Text.Split(New Char() {","c, "，"c, "、"c, "/"c, "\"c})

        ' This local list hides the strs field inside this method.
        Dim strs As New List(Of String)

        For i = 0 To bzkeys.Length - 1
            If bzkeys(i).Trim(" "c) = "" Then
                Continue For
            Else
                strs.Add(bzkeys(i))
            End If
        Next

        If strs.Count > 0 Then
            TextBzKey.Text = strs(0)
            For i = 1 To strs.Count - 1
                TextBzKey.Text &= "," & strs(i)
            Next
        Else
            ' If every entry is blank, the default keyword set is restored.
            TextBzKey.Text = "CT,J,ZT"
        End If

    End Sub


#End Region

End Class
