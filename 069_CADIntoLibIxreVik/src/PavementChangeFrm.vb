' Drives the conversion of imported CAD pavement layers into Revit floors, and lets the user
' manage the floor types used for them. The user picks block and line layers, chooses a floor type
' row in the grid, and starts a whole-drawing, box-pick or point-pick conversion. Each conversion
' runs the same stages: build pavement data, create floors, shape the slabs, then remove clashes
' and unjoin geometry. Work that edits the model is raised through m_Handler or m_RevitHandler and
' comes back through the interface methods or ChangeModel. The grid rows and two check boxes are
' saved into the document's data storage on close and read back on load.
Imports DevExpress.XtraGrid.Views.Base
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports RevitCXConversionLib
Imports RebarChange
Imports AnalogButton
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

''' <summary>
''' Form behind the pavement conversion command; BaseFormInterFace supplies the conversion entry
''' points and IModelChangeUpdata.ChangeModel receives the grid and type edits raised through
''' m_RevitHandler.
''' </summary>
Public Class PavementChangeFrm
    Implements FuncIxreVik.BaseFormInterFace
    Implements IModelChangeUpdata
    ''' <summary>
    ''' Fixed name the form reports through BaseFormInterFace.
    ''' </summary>
    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "道面转化"
        End Get
    End Property
    ''' <summary>
    ''' Layer-name collections given by Init: ZFCol and ZLCol fill the two list boxes, and all three
    ''' are handed to ComPavementClass on every conversion. They can be Nothing until Init runs.
    ''' </summary>
    Private ZFCol, ZLCol, AllLayerCol As Collection
    ''' <summary>
    ''' Last box given to PickBoxChange; ComPavementChange reads it only when called with True.
    ''' </summary>
    Private PickedBox As Autodesk.Revit.UI.Selection.PickedBox
    ''' <summary>
    ''' 核查信息列表
    ''' </summary>
    ''' <remarks></remarks>
    Private mReFailList As New List(Of InspectClass)
    Private TagList As New List(Of IndependentTag)
    Private FloorDatas As New List(Of FloorDataClass)
    Private pavementChage As New PavementChange
    ''' <summary>
    ''' Floors created by the last conversion. SetSelect in ChangeModel reuses them to reapply layer
    ''' visibility and tags.
    ''' </summary>
    Private succeedElemList As New List(Of Element)
    ''' <summary>
    ''' Becomes True once the user ticks the option in MsgBoxForm, and then stays True for the
    ''' form's lifetime. After that, SingleModifiType and PickBoxModifi skip their success message.
    ''' </summary>
    Private NoDiag As Boolean = False
    ''' <summary>
    ''' Active document; it must be set before Load, because InitializeData opens a transaction on
    ''' it straight away.
    ''' </summary>
    Public m_doc As Document
    Public m_data As DataSaveInDataStorage

    ''' <summary>
    ''' Must be called before the form loads so Load_listzf and Load_listzl have something to show.
    ''' </summary>
    Public Sub Init(ByVal ZFCol As Collection, ByVal ZLCol As Collection, ByVal AllLayerCol As Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
    End Sub

    ''' <summary>
    ''' Order matters: InitializeData may swap FloorDatas for the cached rows, and AddFloorDatas
    ''' then appends only the project types missing from them, so cached rows stay on top.
    ''' </summary>
    Private Sub PavementChangeFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call FormReLoad()
        Call InitializeData()
        Call AddFloorDatas()
    End Sub

    ''' <summary>
    ''' Adds one grid row per project floor type that has a thickness parameter, skipping any whose
    ''' name and thickness already match an existing row.
    ''' </summary>
    Private Sub AddFloorDatas()
        Dim Floors As Dictionary(Of String, Element) = RevitCPUClass.GetFloorType()
        For Each item As KeyValuePair(Of String, Element) In Floors
            Dim FloorName As String = item.Key
            Dim FloorType As FloorType = item.Value
            ' Types without a thickness parameter cannot supply the Ply column, so they never get
            ' a row.
            If FloorType.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM) Is Nothing Then
                Continue For
            End If
            Dim Thick As String = ""
            ' Revit stores lengths in feet, so multiplying by 304.8 gives millimetres; 0.656168 ft
            ' gives 200.0, stored as "200". CInt rounds to the nearest whole number.
            Thick = CInt(FloorType.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble() * 304.8).ToString()
            ' Duplicates are judged on name plus thickness text, so a cached row "XJDM1"/"200"
            ' blocks a project type with the same name and thickness but not one with "250".
            Dim bo As Boolean = FloorDatas.Exists(Function(x) x.FloorName = FloorName AndAlso Thick = x.Ply)
            If bo = True Then
                Continue For
            End If
            FloorDatas.Add(New FloorDataClass(FloorType.Id.IntegerValue, FloorName, Thick))
        Next
        GridControl1.DataSource = FloorDatas
        GridView1.RefreshData()
    End Sub
#Region "ez"
    ''' <summary>
    ''' Restores the check boxes and floor rows from the string CacheUIDataToSql saved under this
    ''' form's Name in the document data storage.
    ''' </summary>
    Private Sub InitializeData()
        Dim tran As Transaction = New Transaction(m_doc, "生成数据集")
        Try
            tran.Start()
            ' DataSaveInDataStorage is built inside a transaction. If that fails, the rollback
            ' leaves m_data as it was, and the read below uses that value.
            m_data = New DataSaveInDataStorage(m_doc)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
        ' Saved format is "show/inspect/rows", where rows are "id^name^ply" joined by '>'; for
        ' example, "1/0/123^XJDM1^200>124^A^150" gives two rows.
        Dim strValue As String = m_data.GetProperValue(Me.Name)
        Dim zlList As List(Of FloorDataClass) = New List(Of FloorDataClass)()
        If strValue <> "" Then
            '方便以后拓展  __  。
            Dim pList As List(Of String) = strValue.ToString().Split("/").ToList()
            ' CInt("1") becomes True when assigned to Checked, and CInt("0") becomes False.
            cbShow.Checked = CInt(pList(0))
            chb_Inspect.Checked = CInt(pList(1))
            Dim zlStr As String = pList(2)
            Dim zlArr As List(Of String) = zlStr.Split(">").ToList()
            For Each item As String In zlArr
                Dim tipArr As String() = item.Split("^")
                If tipArr.Length <> 3 Then
                    Continue For
                End If
                Dim fclass As New FloorDataClass(CInt(tipArr(0)), tipArr(1), tipArr(2))
                zlList.Add(fclass)
            Next
        End If
        ' The grid is replaced only when at least one cached row parsed; otherwise the rows added
        ' by AddFloorDatas are kept.
        If zlList.Count > 0 Then
            FloorDatas.Clear()
            FloorDatas = zlList
            GridControl1.DataSource = FloorDatas
            GridView1.RefreshData()
        End If
    End Sub

#End Region

#Region "道面转化"
    ''' <summary>
    ''' Rebuilds the list box from ZFCol, leaving it empty when Init has not supplied the
    ''' collection.
    ''' </summary>
    Private Sub Load_listzf()
        ListZF.Items.Clear()
        If ZFCol IsNot Nothing Then
            For Each item As String In ZFCol
                ListZF.Items.Add(item)
            Next
        End If
    End Sub

    Private Sub Load_listzl()
        ListZL.Items.Clear()
        If ZLCol IsNot Nothing Then
            For Each item As String In ZLCol
                ListZL.Items.Add(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Layer pick-up and conversion run through m_Handler using an EnumButtonType value, not
    ''' directly in the click handler.
    ''' </summary>
    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        m_Handler.EventRaise(EnumButtonType.GetZF)
    End Sub
    Private Sub BtnGetZL_Click(sender As Object, e As EventArgs) Handles BtnGetZL.Click
        m_Handler.EventRaise(EnumButtonType.GetZL)
    End Sub
    ''' <summary>
    ''' SetOk runs before the selection check, so it still happens when nothing is selected.
    ''' </summary>
    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZF.SelectedIndex < 0 Then
            Return
        End If
        ' Works on RevitDwgClass.ZFCol, not on the field set by Init. The box-delete and
        ' delete-all buttons below follow the same pattern.
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.DeleteZF)
    End Sub

    Private Sub BtnDelLine_Click(sender As Object, e As EventArgs) Handles BtnDelLine.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZL.SelectedIndex < 0 Then
            Return
        End If
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.DeleteZF)
    End Sub
    Private Sub BtnDelZfAll_Click(sender As Object, e As EventArgs) Handles BtnDelZfAll.Click
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.DeleteZFAll)
    End Sub
    Private Sub BtnDelZlAll_Click(sender As Object, e As EventArgs) Handles BtnDelZlAll.Click
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.DeleteZFAll)
    End Sub
    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        m_Handler.EventRaise(EnumButtonType.PavementChange)
    End Sub

    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        m_Handler.EventRaise(EnumButtonType.PavementSelectChange)
    End Sub

    ''' <summary>
    ''' This button raises ModelChangeUpdateData, which ChangeModel maps to SingleModifiType, so it
    ''' changes the type of picked floors. It does not start a point conversion; btn_Point does
    ''' that.
    ''' </summary>
    Private Sub BtnPointChangle_Click(sender As Object, e As EventArgs) Handles BtnPointChangle.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(RevitEventType.ModelChangeUpdateData)
    End Sub

    ''' <summary>
    ''' Builds pavement data for the focused grid row's floor name and thickness. True limits it to
    ''' PickedBox, and False covers the whole drawing through ChangleZD.
    ''' </summary>
    Private Function ComPavementChange(ByVal bn As Boolean) As List(Of PavementDataClass)
        Dim row As FloorDataClass = CType(GridView1.GetRow(GridView1.FocusedRowHandle), FloorDataClass)
        Dim mPavement As New ComPavementClass
        mPavement.Init(ZFCol, ZLCol, Nothing, AllLayerCol, Me)
        mPavement.InitData(row.FloorName, row.Ply)
        ' PickedBox must already be set when bn is True; PickBoxChange stores it just before
        ' calling Change(True).
        If bn = True Then
            mPavement.PickBoxChange(Me.PickedBox)
        Else
            mPavement.ChangleZD()
        End If
        Dim pavementCol As List(Of PavementDataClass) = mPavement.PavementChangeMain(Nothing)
        Return pavementCol
    End Function

    ''' <summary>
    ''' Replaces pavementChage and mReFailList with fresh instances, so SetSlabShapeEditor and the
    ''' inspection step later act on this run's results.
    ''' </summary>
    Private Function ChangePavement(lastPavementsCol As List(Of PavementDataClass)) As List(Of Element)
        pavementChage = New PavementChange
        mReFailList = New List(Of InspectClass)
        ' CDbl relies on text_area holding a number; text_area_Leave resets it to "300" when it
        ' fails NumberMatch.
        pavementChage.InitData(CDbl(Me.text_area.Text), mReFailList, lastPavementsCol)
        Dim SucceedElemCol As List(Of Element) = pavementChage.ChangePavement()
        Return SucceedElemCol
    End Function

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        m_Handler.EventRaise(EnumButtonType.PavementClose)
    End Sub

    ''' <summary>
    ''' Closing is refused while m_Handler reports a running event. Otherwise the grid state is
    ''' cached through CacheModelData before PavementClose is raised.
    ''' </summary>
    Private Sub PavementChangeFrm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If m_Handler.IsEventRun = True Then
            e.Cancel = True
        Else
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(RevitEventType.CacheModelData)
            m_Handler.EventRaise(EnumButtonType.PavementClose)
        End If
    End Sub
    ''' <summary>
    ''' Writes the state that InitializeData reads back: check boxes as "1"/"0", then every
    ''' FloorDatas row. The format relies on names and plies not containing '/', '^' or '&gt;'.
    ''' </summary>
    Public Sub CacheUIDataToSql()
        Dim uiStr As String = If(cbShow.Checked = True, "1", "0")
        uiStr += "/" + If(chb_Inspect.Checked = True, "1", "0")
        Dim str As String = ""
        For Each item As FloorDataClass In FloorDatas
            ' Each row ends with '>', so two rows give "123^A^200>124^B^150>" before the trailing
            ' separator is trimmed.
            str += item.Id.ToString() & "^" & item.FloorName & "^" & item.Ply & ">"
        Next
        If String.IsNullOrEmpty(str) = False Then
            ' The String argument is converted to a single Char here, so TrimEnd strips trailing
            ' '>' characters.
            str = str.TrimEnd(">")
        End If
        uiStr += "/" + str
        Dim tran As Transaction = New Transaction(m_doc, "保存数据集")
        Try
            tran.Start()
            m_data.SetPropertyValue(Me.Name, uiStr)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 全图转化
    ''' </summary>
    ''' <returns>未提取分块图层或未选择楼板时返回false，否则返回true</returns>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        ' OrElse means ZLCol.Count is read only when the list box has items, so an empty list box
        ' returns early even when ZLCol is Nothing.
        If ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取分块图层。", MsgBoxStyle.Information, "提示")
            Return False
        End If
        ' A handle of -1 means no focused row; ComPavementChange would otherwise have no floor
        ' name or thickness to use.
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请先选择楼板列表", MsgBoxStyle.Information, "提示")
            Return False
        End If
        Change(False)
        '国奖版核查
        If chb_Inspect.Checked = True AndAlso mReFailList IsNot Nothing AndAlso mReFailList.Count > 0 Then
            ' An InspectForm that is already open is brought back to the front instead of opening
            ' a second one. A new form is shown only when Init reports errors, and its owner is
            ' the process main window.
            Dim oCurrentForm As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms("InspectForm")
            If oCurrentForm Is Nothing OrElse oCurrentForm.IsDisposed Then
                Dim mForm As New InspectForm
                mForm.InspectType = "机场"
                mForm.Init(mReFailList, "道面")
                If mForm.IsExistErr = True Then
                    m_RevitHandler.mIObj = mForm
                    Dim ownerHandler As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                    mForm.Show(System.Windows.Forms.Control.FromHandle(ownerHandler))
                End If
            Else
                oCurrentForm.Activate()
                oCurrentForm.WindowState = FormWindowState.Normal
            End If
            Call AnalogButton.AnalogButton.SetOk()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs the box or whole-drawing conversion. Pavement data is built first, then floors are
    ''' created, slabs are shaped, clashes are removed and joins are undone, each in its own commit,
    ''' and finally the count and elapsed time are reported.
    ''' </summary>
    Public Sub Change(ByVal bn As Boolean)
        Dim starttime As DateTime = DateTime.Now
        Dim pv As MarqueeProgressClass = New MarqueeProgressClass()
        Dim trans As Transaction = New Transaction(m_doc, "Import CAD")
        pv.StartProgress("正在进行道面转化")

        Dim tip As Integer = 0
        '先生成板
        Dim pavementCOl As New List(Of PavementDataClass)
        ' This step runs outside any transaction. If it throws, pavementCOl stays an empty list
        ' and the later stages run on no data.
        Try
            pavementCOl = ComPavementChange(bn)
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString() & ex.StackTrace)
        End Try
        ' Reset before the transaction so a failed creation leaves an empty list for the report,
        ' not the previous run's elements.
        succeedElemList = New List(Of Element)
        Try
            trans.Start()
            succeedElemList = ChangePavement(pavementCOl)
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString() & ex.StackTrace)
        Finally
            trans.Commit()
        End Try
        '设置楼板形状
        Try
            ' SetSlabShapeEditor acts on the pavementChage instance that ChangePavement just
            ' created, so this stage must follow it.
            trans.Start()
            pavementChage.SetSlabShapeEditor()
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString() & ex.StackTrace)
        Finally
            trans.Commit()
        End Try

        '尝试删除碰撞
        Dim fiew3d As View3D = RevitClass.Create3DView(m_doc, "临时三维视图")
        ' Clash deletion and unjoining use the temporary 3D view made above. Their exceptions are
        ' swallowed, so a failure here does not stop the report.
        Try
            trans.Start()

            RevitCPUClass.DeleteInstanceByIntersects(m_doc, succeedElemList, 0.164042)
            RevitCPUClass.UnjoinAllGeometry(m_doc, succeedElemList, fiew3d)
        Catch ex As Exception
        Finally
            trans.Commit()
        End Try
        '显示图层

        Call PublicMethod.LayerVisibleAndTagCreate(3, Me.cbShow.Checked, Me.cboTag.Checked, New List(Of String) From {"道面"}, succeedElemList)

        pv.EndProgress()
        Me.Focus()
        Dim endTime As DateTime = DateTime.Now
        Dim t2 As TimeSpan = endTime.Subtract(starttime)
        ' Only hours, minutes and seconds of the elapsed time are shown; for example, a 75-second
        ' run shows 0, 1 and 15.
        TaskDialog.Show("提示", "成功识别" & succeedElemList.Count.ToString() & "个板" & vbCrLf & "时间：" & t2.Hours & "时" & t2.Minutes & "分" & t2.Seconds & "秒")

    End Sub
#End Region


    ''' <summary>
    ''' Refills both layer lists and raises SetSelect so ChangeModel reapplies layer visibility and
    ''' tags for the last converted floors.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        Load_listzl()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(RevitEventType.SetSelect)
    End Sub


    ''' <summary>
    ''' Entry point for a box conversion. It stores the box, checks that layers and a floor row are
    ''' chosen, runs Change(True), then opens the inspection window when needed.
    ''' </summary>
    Public Sub PickBoxChange(ByVal pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' Boxes whose corners are less than 1 apart, as measured by CalcDistance, are ignored and
        ' PickedBox is left unchanged.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
            Return
        End If
        Me.PickedBox = pickBox
        ' The box is stored before this check, so a later run can reuse it even when this call
        ' stops here.
        If ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取分块图层。", MsgBoxStyle.Information, "提示")
            Return
        End If
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请先选择楼板列表", MsgBoxStyle.Information, "提示")
            Return
        End If
        Call Change(True)
        '国奖版核查
        If chb_Inspect.Checked = True AndAlso mReFailList IsNot Nothing AndAlso mReFailList.Count > 0 Then
            ' Same inspection hand-off as in ChangZD, shown only when the inspection check box is
            ' ticked and the last run recorded failures.
            Dim oCurrentForm As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms("InspectForm")
            If oCurrentForm Is Nothing OrElse oCurrentForm.IsDisposed Then
                Dim mForm As New InspectForm
                mForm.InspectType = "机场"
                mForm.Init(mReFailList, "道面")
                If mForm.IsExistErr = True Then
                    m_RevitHandler.mIObj = mForm
                    Dim ownerHandler As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                    mForm.Show(System.Windows.Forms.Control.FromHandle(ownerHandler))
                End If
            Else
                oCurrentForm.Activate()
                oCurrentForm.WindowState = FormWindowState.Normal
            End If
            Call AnalogButton.AnalogButton.SetOk()
        End If
    End Sub

    ''' <summary>
    ''' Point conversion. It follows the same stages as Change, except that building the pavement
    ''' data runs inside its own transaction because PointChange is called within it.
    ''' </summary>
    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
        If ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取分块图层。", MsgBoxStyle.Information, "提示")
            Return
        End If
        Dim starttime As DateTime = DateTime.Now
        Dim pv As MarqueeProgressClass = New MarqueeProgressClass()
        pv.StartProgress("正在进行道面转化")
        Dim trans As Transaction = New Transaction(m_doc, "Import CAD")
        Dim pavementCOl As List(Of PavementDataClass) = Nothing
        Dim tip As Integer = 0
        '生成多个点周围的板
        Try
            ' PointChange also resets mReFailList, so failures from an earlier run never reach the
            ' inspection window below.
            trans.Start()
            pavementCOl = PointChange(pickPoint)
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString() & ex.StackTrace)
        Finally
            trans.Commit()
        End Try
        succeedElemList = New List(Of Element)
        Try
            trans.Start()
            succeedElemList = ChangePavement(pavementCOl)
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString() & ex.StackTrace)
        Finally
            trans.Commit()
        End Try
        '设置楼板形状
        Try
            trans.Start()
            pavementChage.SetSlabShapeEditor()
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString() & ex.StackTrace)
        Finally
            trans.Commit()
        End Try
        '删除碰撞
        Dim fiew3d As View3D = RevitClass.Create3DView(m_doc, "临时三维视图")
        Try
            trans.Start()
            '将和模型相交的构件删除
            RevitCPUClass.DeleteInstanceByIntersects(m_doc, succeedElemList, fiew3d, 0.164042, False)
            RevitCPUClass.UnjoinAllGeometry(m_doc, succeedElemList, fiew3d)
        Catch ex As Exception
        Finally
            trans.Commit()
        End Try
        '显示图层

        Call PublicMethod.LayerVisibleAndTagCreate(3, Me.cbShow.Checked, Me.cboTag.Checked, New List(Of String) From {"道面"}, succeedElemList)

        pv.EndProgress()
        Me.Focus()
        Dim endTime As DateTime = DateTime.Now
        Dim t2 As TimeSpan = endTime.Subtract(starttime)
        TaskDialog.Show("提示", "成功识别" & succeedElemList.Count.ToString() & "个板" & vbCrLf & "时间：" & t2.Hours & "时" & t2.Minutes & "分" & t2.Seconds & "秒")

        ' The inspection window opens after the result message here, using this run's mReFailList.
        If chb_Inspect.Checked = True AndAlso mReFailList IsNot Nothing AndAlso mReFailList.Count > 0 Then
            Dim oCurrentForm As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms("InspectForm")
            If oCurrentForm Is Nothing OrElse oCurrentForm.IsDisposed Then
                Dim mForm As New InspectForm
                mForm.Init(mReFailList, "道面")
                If mForm.IsExistErr = True Then
                    m_RevitHandler.mIObj = mForm
                    Dim ownerHandler As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                    mForm.Show(System.Windows.Forms.Control.FromHandle(ownerHandler))
                End If
            Else
                oCurrentForm.Activate()
                oCurrentForm.WindowState = FormWindowState.Normal
            End If
            Call AnalogButton.AnalogButton.SetOk()
        End If
    End Sub

    ''' <summary>
    ''' Builds pavement data around one picked point for the focused floor row. The 3D point is
    ''' reduced to a 2D PointDouble for PavementChangeMain.
    ''' </summary>
    Private Function PointChange(pickPoint As XYZ) As List(Of PavementDataClass)
        mReFailList = New List(Of InspectClass)
        Dim row As FloorDataClass = CType(GridView1.GetRow(GridView1.FocusedRowHandle), FloorDataClass)
        Dim mPavement As New ComPavementClass
        mPavement.Init(ZFCol, ZLCol, Nothing, AllLayerCol, Me)
        mPavement.InitData(row.FloorName, row.Ply)
        mPavement.PointChange(pickPoint)
        ' Only X and Y of the picked point are passed on, so the point's elevation does not affect
        ' which pavements are found.
        Dim point2dD As CadLib.PointDouble = TransformGraphy.XYToPointDouble(pickPoint)
        Dim pavementCOl As List(Of PavementDataClass) = mPavement.PavementChangeMain(point2dD)
        Return pavementCOl
    End Function


    ''' <summary>
    ''' Runs edits raised through m_RevitHandler. An integer value selects the action by its
    ''' RevitEventType, and a CellValueChangedEventArgs applies a grid edit to the matching floor
    ''' type.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' The event names do not describe what the form does with them: CalWaterHiddenData is box
        ' retyping, CalBuildingNumData adds a row, ReadRoomData copies a row, and ReadStairWayData
        ' deletes one.
        If TypeOf obj Is Integer AndAlso CInt(obj) = RevitEventType.SetSelect Then '选中
            Call PublicMethod.LayerVisibleAndTagCreate(CInt(obj), Me.cbShow.Checked, Me.cboTag.Checked, New List(Of String) From {"道面"}, succeedElemList)
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = RevitEventType.ModelChangeUpdateData Then '修改单个类型
            Call SingleModifiType()
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = RevitEventType.CalWaterHiddenData Then '修改多个类型
            Call PickBoxModifi()
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = RevitEventType.CalBuildingNumData Then '新建行数据
            ' Finds the first free "XJDM<n>" name. If "XJDM1" and "XJDM2" exist, pNumber ends at 3
            ' and the new row is "XJDM3".
            Dim prefix As String = "XJDM"
            Dim pNumber As Integer = 1
            Dim start As Integer = 0
            ' Setting i to -1 restarts the scan from row 0 after each match, so names can match in
            ' any order. start keeps the row index of the last match, or 0 if nothing matched.
            For i As Integer = 0 To FloorDatas.Count - 1
                Dim item As FloorDataClass = FloorDatas(i)
                Select Case item.FloorName
                    Case prefix & pNumber.ToString()
                        pNumber += 1
                        start = i
                        ' Because the scan restarts after each match, it ends only when a full
                        ' pass finds no row named with the current pNumber.
                        i = -1
                End Select
            Next

            prefix = prefix + pNumber.ToString()
            Dim newType As FloorType
            Dim trans As Transaction = New Transaction(m_doc, "new create")
            Try
                trans.Start()
                newType = CreateDetailElement.NewFloorType(m_doc, 200 / 304.8, prefix, False)
                ' The new 200 mm type is inserted at start, which puts it just above the
                ' highest-numbered existing XJDM row.
                FloorDatas.Insert(start, New FloorDataClass(newType.Id.IntegerValue, prefix, "200"))
                GridControl1.DataSource = FloorDatas
            Catch ex As Exception
            Finally
                trans.Commit()
            End Try
            GridView1.ClearSelection()
            GridView1.FocusedRowHandle = start
            GridView1.SelectRow(start)
            GridView1.RefreshData()

        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = RevitEventType.ReadRoomData Then
            ' Copying needs a focused visible column, a focused row and exactly one selected row;
            ' any other state returns with no change.
            If Not (GridView1.FocusedColumn IsNot Nothing AndAlso GridView1.FocusedColumn.VisibleIndex >= 0) OrElse GridView1.FocusedRowHandle < 0 Then
                Return
            End If
            Dim startRow As Integer = GridView1.FocusedRowHandle
            Dim sehande() As Integer = GridView1.GetSelectedRows()
            If sehande Is Nothing OrElse sehande.Length = 0 Then
                Return
            End If
            ' Exits when more than one row is selected, so the loop below always handles exactly
            ' one row.
            If sehande.Length > 1 Then
                Return
            End If
            '新建构造类型
            Dim newFloorType As FloorType
            Dim trans As Transaction = New Transaction(m_doc, "copy type")
            Try
                trans.Start()
                For Each rowHandle As Integer In sehande
                    Dim row As FloorDataClass = CType(GridView1.GetRow(rowHandle), FloorDataClass)
                    Dim prefix As String = row.FloorName
                    Dim index As Integer = 1
                    ' Picks the first free "-<n>" suffix for the copied name. For row "A" with
                    ' "A-1" already present, index becomes 2 and the copy is "A-2", with the same
                    ' thickness.
                    For i As Integer = 0 To FloorDatas.Count - 1
                        Dim item As FloorDataClass = FloorDatas(i)
                        Select Case item.FloorName
                            Case prefix & "-" & index.ToString()
                                index += 1
                                i = -1
                        End Select
                    Next
                    prefix = prefix & "-" & index.ToString()
                    newFloorType = CreateDetailElement.NewFloorType(m_doc, CInt(row.Ply) / 304.8, prefix, False)
                    Dim newRow As FloorDataClass = New FloorDataClass(newFloorType.Id.IntegerValue, prefix, row.Ply)
                    ' Inserting at rowHandle + 1 treats the grid row handle as the FloorDatas
                    ' index, which holds only while the grid shows the list unsorted and
                    ' unfiltered.
                    FloorDatas.Insert(rowHandle + 1, newRow)
                    GridView1.ClearSelection()
                    GridView1.FocusedRowHandle = (rowHandle + 1)
                    GridView1.SelectRow((rowHandle + 1))
                Next
            Catch ex As Exception
            Finally
                trans.Commit()
            End Try
            GridView1.RefreshData()
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = RevitEventType.ReadStairWayData Then
            If Not (GridView1.FocusedColumn IsNot Nothing AndAlso GridView1.FocusedColumn.VisibleIndex >= 0) OrElse GridView1.FocusedRowHandle < 0 Then
                Return
            End If
            ' The grid row is removed first. The matching Revit floor type is then looked up by Id
            ' and deleted, and if no type matches, only the row goes.
            Dim index As Integer = GridView1.FocusedRowHandle
            Dim destRow As FloorDataClass = CType(GridView1.GetRow(index), FloorDataClass)
            GridView1.DeleteRow(index)
            GridView1.ClearSelection()
            GridView1.FocusedRowHandle = index
            GridView1.SelectRow(index)
            GridView1.RefreshData()
            Dim floors As Dictionary(Of String, Element) = RevitCPUClass.GetFloorType()
            ' Floor types are matched by integer element Id, not by name, so a rename in the grid
            ' does not stop the match.
            Dim radius As Element = floors.Values.ToList().Find(Function(x) x.Id.IntegerValue = destRow.Id)
            If radius Is Nothing Then
                Return
            End If
            Dim trans As Transaction = New Transaction(m_doc, "delete type")
            Try
                trans.Start()
                m_doc.Delete(radius.Id)
            Catch ex As Exception
            Finally
                trans.Commit()
            End Try
        ElseIf TypeOf obj Is Integer AndAlso CInt(obj) = RevitEventType.CacheModelData Then '保存数据集
            CacheUIDataToSql()

        ElseIf TypeOf obj Is DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs Then '改变列表中的数值
            ' Name edits are checked against every other row before the Revit type is renamed; the
            ' first clash stops the loop and leaves the type's name unchanged.
            Dim evemt As CellValueChangedEventArgs = TryCast(obj, CellValueChangedEventArgs)
            If evemt.Column.FieldName = "FloorName" Then
                ' RowCount covers the rows the grid currently shows, and SetName skips the edited
                ' row itself.
                For i As Integer = 0 To Me.GridView1.RowCount - 1
                    If SetName(evemt, i, Me.GridView1) = False Then
                        Return
                    End If
                Next
                Dim destRow As FloorDataClass = CType(GridView1.GetRow(evemt.RowHandle), FloorDataClass)
                Dim floors As Dictionary(Of String, Element) = RevitCPUClass.GetFloorType()
                Dim radius As Element = floors.Values.ToList().Find(Function(x) x.Id.IntegerValue = destRow.Id)
                If radius Is Nothing Then
                    Return
                End If
                Dim trans As Transaction = New Transaction(m_doc, "modifi name")
                Try
                    trans.Start()
                    ' Renames the Revit floor type to the new grid name; an exception is swallowed
                    ' and the Finally commits.
                    radius.Name = destRow.FloorName
                Catch ex As Exception
                Finally
                    trans.Commit()
                End Try
            ElseIf evemt.Column.FieldName = "Ply" Then
                ' A Ply edit rebuilds the type as one structural layer whose width is the new
                ' thickness; for example, "250" gives 250 / 304.8 ≈ 0.820 ft.
                Dim destRow As FloorDataClass = CType(GridView1.GetRow(evemt.RowHandle), FloorDataClass)
                Dim floors As Dictionary(Of String, Element) = RevitCPUClass.GetFloorType()
                Dim radius As Element = floors.Values.ToList().Find(Function(x) x.Id.IntegerValue = destRow.Id)
                If radius Is Nothing Then
                    Return
                End If
                Dim trans As Transaction = New Transaction(m_doc, "modifi poly")
                Try
                    trans.Start()
                    Dim dfCompound As CompoundStructure = CType(radius, FloorType).GetCompoundStructure()
                    Dim lists As List(Of CompoundStructureLayer) = New List(Of CompoundStructureLayer)()
                    ' Any existing layers are replaced by this single layer, so the type is left
                    ' with one layer only.
                    Dim v As CompoundStructureLayer = New CompoundStructureLayer()
                    v.Width = CDbl(destRow.Ply) / 304.8
                    v.[Function] = MaterialFunctionAssignment.Structure
                    lists.Add(v)
                    dfCompound.SetLayers(lists)
                    ' Index 0 is the only layer in the rebuilt structure.
                    dfCompound.StructuralMaterialIndex = 0
                    CType(radius, FloorType).SetCompoundStructure(dfCompound)
                Catch ex As Exception
                Finally
                    trans.Commit()
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Keeps asking the user to pick one floor and retypes it to the focused row's name and
    ''' thickness. The loop ends when picking throws, as it does when the user cancels, or when no
    ''' row is focused.
    ''' </summary>
    Private Sub SingleModifiType()
        ' The transaction is opened before each pick. A non-floor pick continues the loop, and the
        ' Finally commits that empty transaction first.
        While True
            If GridView1.FocusedRowHandle = -1 Then
                MsgBox("请先选择楼板列表", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            Dim tran As Transaction = New Transaction(m_doc, "change type")
            Try
                tran.Start()
                Dim refe As Reference = Nothing
                Try
                    ' PickObject throws when the pick is cancelled, and the Return here is the
                    ' normal way out of the loop.
                    refe = PubModule.commandData.Application.ActiveUIDocument.Selection.PickObject(ObjectType.Element, "请选择一个板")
                Catch ex As Exception
                    Return
                End Try
                If refe Is Nothing Then
                    Exit Sub
                End If
                Dim row As FloorDataClass = CType(GridView1.GetRow(GridView1.FocusedRowHandle), FloorDataClass)
                Dim ele As Element = m_doc.GetElement(refe.ElementId)
                ' Anything other than a Floor is ignored and the user is asked to pick again.
                If TypeOf ele IsNot Floor Then
                    Continue While
                End If
                Dim floor1 As Floor = CType(ele, Floor)
                Dim category As String = RevitDBOClass.GetPropertyValue(floor1, "构件类型", m_doc)
                Dim newType As FloorType = CreateDetailElement.NewFloorType(m_doc, CInt(row.Ply) / 304.8, row.FloorName, False)
                RevitCPUClass.SetCptTypeProperty(newType, category)
                floor1.ChangeTypeId(newType.Id)
                ' The success message repeats after every retyped floor until the user ticks the
                ' option that sets NoDiag.
                If NoDiag = False Then
                    Dim msg As MsgBoxForm = New MsgBoxForm
                    msg.Init("类型更改成功")
                    msg.TopMost = True
                    If msg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        NoDiag = msg.NoDialog
                    End If
                End If
            Catch ex As Exception
            Finally
                tran.Commit()
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Box version of SingleModifiType. It retypes every floor in each rectangle to the focused
    ''' row's type, one transaction per rectangle, until picking throws.
    ''' </summary>
    Private Sub PickBoxModifi()
        If GridView1.FocusedRowHandle = -1 Then
            MsgBox("请先选择楼板列表", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        While True
            Dim ele As List(Of Element) = Nothing
            Try
                ' SelectFilterFloor limits the rectangle to Floor elements; a rectangle that picks
                ' nothing gives an empty list, not Nothing.
                ele = PubModule.commandData.Application.ActiveUIDocument.Selection.PickElementsByRectangle(New SelectFilterFloor(), "请窗选一个或多个板").ToList()
            Catch ex As Exception
                Return
            End Try
            If ele Is Nothing Then
                Exit Sub
            End If
            Dim eleList As List(Of Element) = New List(Of Element)()
            For Each item As Element In ele
                Dim docElem As Element = m_doc.GetElement(item.Id)
                If TypeOf docElem IsNot Floor Then
                    Continue For
                Else
                    eleList.Add(docElem)
                End If
            Next
            ' An empty rectangle does not end the command; the prompt is shown again.
            If eleList.Count = 0 Then
                Continue While
            End If
            Dim row As FloorDataClass = CType(GridView1.GetRow(GridView1.FocusedRowHandle), FloorDataClass)
            Dim trans As Transaction = New Transaction(m_doc, "change type")
            Try
                trans.Start()
                For Each item As Element In eleList
                    Dim floorElem = CType(item, Floor)
                    Dim category As String = RevitDBOClass.GetPropertyValue(floorElem, "构件类型", m_doc)
                    ' The new type's thickness is converted from the Ply text in millimetres to
                    ' feet. The floor's component-type value is then copied onto the type before
                    ' the floor switches to it.
                    Dim newType As FloorType = CreateDetailElement.NewFloorType(m_doc, CInt(row.Ply) / 304.8, row.FloorName, False)
                    RevitCPUClass.SetCptTypeProperty(newType, category)
                    floorElem.ChangeTypeId(newType.Id)
                Next
                If NoDiag = False Then
                    Dim msg As MsgBoxForm = New MsgBoxForm
                    msg.Init("类型更改成功")
                    msg.TopMost = True
                    If msg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        NoDiag = msg.NoDialog
                    End If
                End If
            Catch ex As Exception
            Finally
                trans.Commit()
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Toggling the show option raises SetSelect so layer visibility is reapplied to the last
    ''' converted floors.
    ''' </summary>
    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(RevitEventType.SetSelect)
    End Sub

    ''' <summary>
    ''' Raises CalBuildingNumData, which ChangeModel handles by adding a new XJDM floor type and
    ''' row.
    ''' </summary>
    Private Sub btnNewRow_Click(sender As System.Object, e As EventArgs) Handles btnNewRow.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(RevitEventType.CalBuildingNumData)
    End Sub

    ''' <summary>
    ''' Raises ReadRoomData, which ChangeModel handles by copying the single selected row and its
    ''' floor type.
    ''' </summary>
    Private Sub btnCopy_Click(sender As System.Object, e As EventArgs) Handles btnCopy.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(RevitEventType.ReadRoomData)
    End Sub

    ''' <summary>
    ''' Raises ReadStairWayData, which ChangeModel handles by deleting the focused row and its floor
    ''' type.
    ''' </summary>
    Private Sub btnDelete_Click(sender As System.Object, e As EventArgs) Handles btnDelete.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(RevitEventType.ReadStairWayData)
    End Sub

    ''' <summary>
    ''' Raises CalWaterHiddenData, which ChangeModel handles with PickBoxModifi.
    ''' </summary>
    Private Sub btnPickboxModified_Click(sender As Object, e As EventArgs) Handles btnPickboxModified.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(RevitEventType.CalWaterHiddenData)
    End Sub

    ''' <summary>
    ''' The edit event itself is passed through m_RevitHandler, so ChangeModel applies the name or
    ''' thickness change to the Revit type.
    ''' </summary>
    Private Sub GridView1_CellValueChanged(sender As System.Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanged
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(e)
    End Sub

    ''' <summary>
    ''' Returns False only when row i has the same non-empty name as the edited row, after showing a
    ''' message and moving focus back to the edited cell.
    ''' </summary>
    Private Function SetName(e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs, i As Integer, gridview As DevExpress.XtraGrid.Views.Grid.GridView) As Boolean
        ' The edited row is not compared with itself, and rows with empty names never clash.
        If e.RowHandle = i Then
            Return True
        ElseIf gridview.GetRowCellValue(i, "FloorName") Is Nothing OrElse String.IsNullOrEmpty(gridview.GetRowCellValue(i, "FloorName").ToString()) Then
            Return True
        ElseIf gridview.GetRowCellValue(e.RowHandle, "FloorName") Is Nothing OrElse String.IsNullOrEmpty(gridview.GetRowCellValue(e.RowHandle, "FloorName").ToString()) Then
            Return True
        ElseIf gridview.GetRowCellValue(i, "FloorName").ToString() = gridview.GetRowCellValue(e.RowHandle, "FloorName").ToString() Then
            MessageBox.Show("不允许构件名称重复")
            gridview.Focus()
            gridview.FocusedRowHandle = e.RowHandle
            gridview.FocusedColumn = e.Column
            Return False
        End If
        Return True
    End Function

    Private Sub btn_Point_Click(sender As Object, e As EventArgs) Handles btn_Point.Click
        m_Handler.EventRaise(EnumButtonType.PointChange)  '进行点选转化
    End Sub

    Private Sub text_area_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles text_area.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.NumberDecimal)
    End Sub

    Private Sub text_area_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles text_area.Leave
        ' Any text that fails NumberMatch with these arguments becomes "300", so ChangePavement
        ' always gets a value that CDbl can parse.
        If Not InputTextDecideClass.NumberMatch(text_area.Text, 5, False, False) Then
            text_area.Text = "300"
        End If
    End Sub

    ''' <summary>
    ''' The highlight colours and bold font are set again on every focus change, giving focused and
    ''' selected rows a dark blue background with white text.
    ''' </summary>
    Private Sub GridView1_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        Me.GridView1.Appearance.SelectedRow.BackColor = System.Drawing.Color.DarkBlue ' 选中行背景色
        Me.GridView1.Appearance.FocusedRow.BackColor = System.Drawing.Color.DarkBlue '当前焦点所在行
        Me.GridView1.Appearance.FocusedRow.Font = New System.Drawing.Font("Tahoma", 9, System.Drawing.FontStyle.Bold)
        Me.GridView1.Appearance.FocusedRow.ForeColor = System.Drawing.Color.White ' Font前景色
        Me.GridView1.Appearance.SelectedRow.ForeColor = System.Drawing.Color.White
    End Sub

    ''' <summary>
    ''' Selection filter for PickElementsByRectangle that accepts Floor elements only.
    ''' </summary>
    Public Class SelectFilterFloor
        Implements ISelectionFilter

        Public Function AllowElement(elem As Autodesk.Revit.DB.Element) As Boolean Implements ISelectionFilter.AllowElement
            Return TypeOf elem Is Floor
        End Function

        ''' <summary>
        ''' Every reference is accepted, so the filtering depends on AllowElement alone.
        ''' </summary>
        Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
            Return True
        End Function
    End Class
End Class
