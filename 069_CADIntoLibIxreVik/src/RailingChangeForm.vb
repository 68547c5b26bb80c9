' Converts railing linework from an imported CAD drawing into Revit railings, using the railing
' layers the user picks, a railing type name and box selections of regions. Buttons set this form
' as m_RevitHandler.mIObj and raise a numeric code, and ChangeModel branches on that code: 1 runs
' the box-pick loop, 2 picks a type name from CAD text, 3 and 4 refresh layer visibility, and 5
' saves settings. Each accepted box goes through GetZL, which keeps railing-layer elements
' overlapping the box and passes them to AnalyseZL. AnalyseZL groups straight segments by
' collinearity into LineCol and arcs by shared centre into ArcCol, and Change hands both to
' RailingChange. Settings are kept as one slash-separated string, written at close through code 5
' and read back at load.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RebarChange
Imports RevitLibIxreVik
Imports BaseControlLib.Progress
Imports FuncIxreVik
Imports ComponentFunctionLib
Imports GraphicsMathLib
Imports CadLib
Imports RevitCXConversionLib
Imports AnalogButton.AnalogButton

Public Class RailingChangeForm
    Implements FuncIxreVik.BaseFormInterFace, IModelChangeUpdata
    ''' <summary>
    ''' ZFCol, ZLCol, GJCol, AllLayerCol and CADGroupCol are the caller's Collection objects, not
    ''' copies, so the pruning in the TextChanged handlers changes the caller's sets too.
    ''' </summary>
    Private ZFCol As Collection '辅助图层集合
    Private ZLCol As Collection '栏杆图层集合
    Private GJCol As Collection  '管井
    Private AllLayerCol As Collection '所有选择的图层
    Private CADGroupCol As Collection '选择的组合图块
    Private PickedBox As Autodesk.Revit.UI.Selection.PickedBox
    Private bzTextCol As New Collection
    Private bzLineCol As New Collection
    Private LineDic As New Dictionary(Of String, Collection)
    Private ArcDic As New Dictionary(Of String, Collection)
    ''' <summary>
    ''' A Collection of Collections; each inner collection is a group of RailingLineShape items, and
    ''' its first item is the reference that later segments are tested against.
    ''' </summary>
    Private LineCol As New Collection
    ''' <summary>
    ''' Groups RailingArcShape items the same way, keyed by the centre of each group's first arc.
    ''' </summary>
    Private ArcCol As New Collection
    Public DataSaveClass As DataSaveInDataStorage
    ''' <summary>
    ''' Settings in the form name/height/offset/flag, built by CacheUIDataToSql and written by code
    ''' 5 in ChangeModel.
    ''' </summary>
    Public strs As String = ""

    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "栏杆"
        End Get
    End Property

    ''' <summary>
    ''' Must run before the form loads, because Load_listzf, Load_listzl and GetZL read these
    ''' collections.
    ''' </summary>
    Public Sub Init(ZFCol As Collection, ZLCol As Collection, GJCol As Collection, AllLayerCol As Collection, CADGroupCol As Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.GJCol = GJCol
        Me.AllLayerCol = AllLayerCol
        Me.CADGroupCol = CADGroupCol
    End Sub


    ''' <summary>
    ''' Fills both layer boxes from the collections, then raises code 3 to refresh layer display.
    ''' </summary>
    ' Railings are picked by box in ChangeModel; the handler's point and box picks have nothing to do here.
    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub
    Public Sub PickBoxChange(pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
    End Sub
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        Load_listzl()
        SetControlEnable(True) '按钮激活
        ' Every raise in this form sets mIObj to this form first; the number passed selects the
        ' branch of ChangeModel that runs.
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
    End Sub

    '设置控件的enable
    Private Sub SetControlEnable(isEnable As Boolean)
        Me.btnPickBox.Enabled = isEnable
        Me.btnTQLayer.Enabled = isEnable
        Me.btnTQFLayer.Enabled = isEnable
        Me.btnTQName.Enabled = isEnable

    End Sub
    ''' <summary>
    ''' The obj argument is the code passed to EventRaise by the buttons and handlers below.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If CInt(obj) = 1 Then
            ' If IsViewChange rejects the active view, the buttons are restored and no picking
            ' starts.
            If (Not m_Handler.IsViewChange(m_doc.ActiveView)) Then
                SetControlEnable(True)
                Exit Sub
            End If
            ' An empty railing layer box means there are no layers to filter the boxed geometry
            ' by.
            If String.IsNullOrEmpty(txbLayer.Text) Then
                MsgBox("请先提取栏杆图层", MsgBoxStyle.Information, "提示")
                SetControlEnable(True)
                Exit Sub
            End If
            Dim isFirst = True
            Dim bChangeSucess As Boolean = False
            ' The loop has only one exit, the Catch: an exception from PickBox, such as the one
            ' raised when the user cancels the pick. A box that is Nothing or too small just
            ' repeats the prompt.
            Do
                Try
                    Dim box As Autodesk.Revit.UI.Selection.PickedBox = RevitDwgClass.PickBox("")
                    If box IsNot Nothing Then
                        ' A box whose diagonal is under 1 unit is treated as a stray click and
                        ' ignored.
                        If BaseComponet.CalcDistance(box.Max, box.Min) < 1 Then
                            Continue Do
                        End If
                        ' Groups are cleared before the first accepted box after each conversion.
                        If isFirst Then
                            ColClear()
                            isFirst = False
                        End If
                        Me.PickedBox = box
                        ' Adds the railing-layer geometry that overlaps this box to LineCol and
                        ' ArcCol.
                        GetZL(True)
                        bChangeSucess = True
                    End If
                Catch ex As Exception
                    SetControlEnable(True)
                    Exit Do
                End Try
                ' Conversion runs after each accepted box, so every box becomes its own
                ' conversion.
                If bChangeSucess Then
                    Change(True, True)
                    bChangeSucess = False
                    isFirst = True
                End If
            Loop
        ElseIf CInt(obj) = 2 Then
            ' Code 2 uses the first text object found, trimmed, as the railing type name.
            Dim strs As List(Of TextObjectBlock) = GetPickUpText()
            If strs IsNot Nothing AndAlso strs.Count > 0 Then
                CADChangeBase.Replaced(strs(0))
                Dim name As String = strs(0).TextStr.Trim
                Me.cbeName.Text = name
            End If
            SetControlEnable(True)
        ElseIf CInt(obj) = 3 OrElse CInt(obj) = 4 Then
            ' Codes 3 and 4 take the same path: layer edits raise 3 and the show checkbox raises
            ' 4, and both reapply visibility from cbShow.
            PublicMethod.LayerVisibleAndTagCreate(2, Me.cbShow.Checked, False, Nothing, Nothing)
        ElseIf CInt(obj) = 5 Then
            ' Code 5 writes strs under the settings key inside its own transaction; on failure the
            ' transaction is rolled back and the error is shown.
            Dim tran = New Transaction(m_doc, "保存数据")
            Try
                tran.Start()
                DataSaveClass.SetPropertyValue("栏杆转化设置", strs)
                tran.Commit()
            Catch ex As Exception
                tran.RollBack()
                MsgBox(ex.StackTrace + ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Tiqu returns the picked point and fills layerCol with layer names. It returns Nothing when
    ''' no point is picked, and the caller treats that like an empty list. Text objects on the first
    ''' layer are kept when IsVisible accepts their outline rectangle against a point offset from
    ''' the pick.
    ''' </summary>
    Private Function GetPickUpText() As List(Of TextObjectBlock)
        Dim layerCol As New Collection
        Dim ps As XYZ = RevitDwgClass.Tiqu(layerCol, True, False, True, True)
        If ps Is Nothing Then Return Nothing
        ' Collection indexes start at 1, so this reads the first layer name only.
        Dim layerName As String = layerCol(1)
        Dim CadTextlist As Collection = RevitDwgClass.AllLayerCol(layerName)
        Dim strs = New List(Of TextObjectBlock)
        For Each obj2 In CadTextlist
            If Not TypeOf obj2 Is CADTextData Then Continue For
            Dim cadtext As CADTextData = CType(obj2, CADTextData)
            Dim TxtPt = GetMovePt(ps, cadtext.Angle, cadtext.Height)
            Dim textgraphy = CADConvertClass.GetGraphyByGJElem(obj2)
            Dim text = CType(textgraphy, CadLib.TextObjectBlock)
            Dim ptts = GetTextToPs(text)
            Dim textbox As CadLib.GraphicsBlock = PsToGraphicsBlock(ptts)
            If LayerObjectClass.IsVisible(textbox, TxtPt) Then
                CADChangeBase.Replaced(text)
                strs.Add(text)
            End If
        Next
        Return strs
    End Function
    ''' <summary>
    ''' Joins each pair of neighbouring points into a segment and combines them into one block. The
    ''' five points from GetTextToPs give four segments, a closed rectangle.
    ''' </summary>
    Private Function PsToGraphicsBlock(ps As PointDouble()) As GraphicsBlock
        Dim LineArr(ps.Length - 2) As GraphicsBlock
        For index = 0 To ps.Length - 2
            LineArr(index) = LayerObjectClass.ConstructGraphy(ps(index), ps(index + 1))
        Next
        Return LayerObjectClass.ConstructGraphy(LineArr)
    End Function
    '通过一个图形对象插入其点位置
    Private Function GetMovePt(pt As XYZ, ang As Double, width As Double) As PointDouble
        Dim ps1 As PointDouble = TransformGraphy.XYToPointDouble(pt)
        ps1 = ComponentMath.GetExtendPt(ps1, ang - 45, 400)
        Return ps1
    End Function
    '获取文字的四个点,暂时不能处理旋转
    Public Shared Function GetTextToPs(text As TextObjectBlock) As PointDouble()

        Dim p0 As PointDouble = New PointDouble(text.X, text.Y)
        Dim width As Double = text.MBR.XMax
        Dim height As Double = text.MBR.YMax
        Dim ps(4) As PointDouble
        ps(0) = p0
        ps(1) = ComponentMath.GetExtendPt(ps(0), text.Angle, width)
        ps(2) = ComponentMath.GetExtendPt(ps(1), text.Angle + 90, height)
        ps(3) = ComponentMath.GetExtendPt(ps(0), text.Angle + 90, height)
        ps(4) = ps(0)
        Return ps
    End Function
    '提取框选的东西
    Private Sub GetZL(bn As Boolean)
        If ZLCol Is Nothing Then Exit Sub
        If ZLCol.Count = 0 Then Exit Sub
        For ii = 1 To ZLCol.Count
            Dim layerName As String = ZLCol(ii)
            If AllLayerCol.Contains(layerName) AndAlso Not AllLayerCol(layerName) Is Nothing Then
                If Not bn Then
                    Dim graphic As CadLib.GraphicsBlock
                    Dim mElemCol As Collection = Nothing
                    mElemCol = AllLayerCol(layerName)
                    If mElemCol Is Nothing OrElse mElemCol.Count = 0 Then Continue For
                    For i = 1 To mElemCol.Count
                        graphic = CADConvertClass.GetGraphyByElem(mElemCol(i))
                        AnalyseZL(graphic, layerName)
                    Next
                Else
                    Dim mElemCol As Collection = AllLayerCol(layerName)
                    If mElemCol Is Nothing OrElse mElemCol.Count = 0 Then Continue For
                    For i = 1 To mElemCol.Count
                        Dim graphic As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(mElemCol(i))
                        ' A line from the box's Min to Max corners is converted only to get the
                        ' box's bounding rectangle in CAD graphics terms.
                        Dim boxLine = Autodesk.Revit.DB.Line.CreateBound(PickedBox.Min, PickedBox.Max)
                        Dim mbr As CadLib.MBRDoubleVar = CADConvertClass.GetGraphyByElem(boxLine).DblMbr
                        If GraphicsMathLib.OverlayClass.IsGraphyOverMbr(graphic, mbr) Then '与爆炸的外包盒是p否有重叠
                            AnalyseZL(graphic, layerName)
                        End If
                    Next
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Sorts one graphic into the line or arc groups, and recurses into unions so nested parts are
    ''' grouped too.
    ''' </summary>
    Private Sub AnalyseZL(obj As CadLib.GraphicsBlock, layerName As String)
        If TypeOf obj Is CadLib.PolyLineBlock Then
            Dim polyline = CType(obj, CadLib.PolyLineBlock)
            ' Polylines shorter than 45 are dropped before grouping.
            If obj.CalcLen < 45 Then Exit Sub
            Dim it As New RailingLineShape
            it.id += 1
            ' Only the first two vertices are used, so each polyline is treated as one straight
            ' segment.
            it.pt1 = polyline.ps(0)
            it.pt2 = polyline.ps(1)
            it.Angle = ComponentMath.GetLineAngle(polyline.ps(0), polyline.ps(1))
            it.lineObj = CType(obj, CadLib.PolyLineBlock)
            ComponentMath.OrderLine(it.pt1, it.pt2)
            ' The new segment joins the first group whose reference segment passes
            ' LineProjectionline with tolerance 5. It is tested only against each group's first
            ' item, so the grouping depends on the order segments arrive. If no group matches, it
            ' starts a new one.
            For index = 1 To LineCol.Count
                Dim col As Collection = LineCol.Item(index)
                Dim ang As Double = CType(col.Item(1), RailingLineShape).Angle
                Dim line As CadLib.PolyLineBlock = CType(col.Item(1), RailingLineShape).lineObj
                Dim pts As PointDouble = New PointDouble
                Dim pte As PointDouble = New PointDouble
                pts = CType(col.Item(1), RailingLineShape).pt1
                pte = CType(col.Item(1), RailingLineShape).pt2
                ComponentMath.OrderLine(pts, pte)

                If CADComponentMath.LineProjectionline(it.pt1, it.pt2, pts, pte, 5) = False Then
                    Continue For
                Else
                    col.Add(it)
                    Exit Sub
                End If
            Next
            Dim newcol As New Collection
            newcol.Add(it)
            LineCol.Add(newcol)
        ElseIf TypeOf obj Is CadLib.ArcBlock Then
            Dim item As New RailingArcShape
            item.id += 1
            obj.GetBegEndPoint(item.pt1, item.pt2)
            item.OriginPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            item.Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' Start and end are swapped and subtracted from 360, which reverses the angle
            ' direction: a CAD arc from 30 to 120 is stored as 240 to 330.
            item.StartAngle = 360 - CType(obj, ArcBlock).EndAng
            item.EndAngle = 360 - CType(obj, ArcBlock).StartAng
            item.arcObj = CType(obj, ArcBlock)
            Dim OriginPt As PointDouble
            ' Arcs whose centres IsSamePoint treats as equal go into the same group; otherwise the
            ' arc starts a new group.
            For index = 1 To ArcCol.Count
                Dim col As Collection = ArcCol.Item(index)
                OriginPt = CType(col.Item(1), RailingArcShape).OriginPt
                If ComponentMath.IsSamePoint(item.OriginPt, OriginPt) = True Then
                    col.Add(item)
                    Exit Sub
                End If
            Next
            Dim newcol As New Collection
            newcol.Add(item)
            ArcCol.Add(newcol)
        ElseIf TypeOf obj Is CadLib.UnionBlock Then
            ' Union members are read with indexes 1 to Count.
            Dim dd As Integer = CType(obj, CadLib.UnionBlock).data.Count
            For index = 1 To dd
                AnalyseZL(CType(obj, CadLib.UnionBlock).data(index), layerName)
            Next
        End If
    End Sub

    Private Sub ColClear()
        LineCol.Clear()
        ArcCol.Clear()
    End Sub
    ''' <summary>
    ''' Conversion needs a valid view, a floor level for it and a level above that floor; each
    ''' missing one stops the run before anything is hidden.
    ''' </summary>
    Private Sub Change(bn As Boolean, Optional IsContinuous As Boolean = False)
        If (Not m_Handler.IsViewChange(m_doc.ActiveView)) Then Exit Sub
        Dim floorLevel As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If floorLevel Is Nothing Then Exit Sub
        Dim nextFloor As Level = RevitCPUClass.GetNextFloorLevel(m_doc, floorLevel)
        If nextFloor Is Nothing Then
            TaskDialog.Show("提示", "请添加相应的楼层")
            Exit Sub
        End If
        ' With bn True and nothing grouped, the user is asked to box-select the extracted layers
        ' instead of converting.
        If bn AndAlso LineCol.Count = 0 AndAlso ArcCol.Count = 0 Then
            MsgBox("请窗选已提取图层", MsgBoxStyle.Information, "提示")
        Else
            Me.Hide()
            MarqueeProgress.Start()
            MarqueeProgress.SetTipInfo("正在进行栏杆转化，请稍等。")
            Dim time1 As DateTime = DateTime.Now
            Dim num As Integer
            ' Exceptions are caught and ignored; if RailingChaneMain throws, num keeps its default
            ' 0 and the message reports 0 railings.
            Try
                num = RailingChaneMain()

                ' Caches the layer selections under this form's ClassName, taken from
                ' RevitDwgClass's collections.
                Cache.SaveCacheData(ClassName, RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol, RevitDwgClass.CADGroupCol)
            Catch ex As Exception

            Finally
            End Try

            MarqueeProgress.close()
            Dim time2 As DateTime = DateTime.Now
            Dim time As TimeSpan = time2.Subtract(time1)

            MessageBox.Show("成功识别" & num & "处栏杆。" & vbCrLf & "时间：" & time.Hours & "时" & time.Minutes & "分" & time.Seconds & "秒", "提示")


            Me.Visible = True
            Me.Focus()
            ' Re-enters box picking so the user can continue with the next region.
            btnPickBox_Click(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Passes the groups, the type name and the raw height and offset texts to RailingChange, and
    ''' returns the count of railings it reports.
    ''' </summary>
    Private Function RailingChaneMain() As Integer
        Dim railingChange As New RailingChange
        railingChange.Init(LineCol, ArcCol, Me.cbeName.Text, Me.cbeHeight.Text, txboffset.Text)
        railingChange.Recognition()
        Return railingChange.GetRailingNumber()
    End Function

    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        Return False
    End Function

    ''' <summary>
    ''' Merges ZFCol into the comma list without duplicates, so text "A" with ZFCol {A,B} becomes
    ''' "A,B". The TextChanged handler is detached while this runs so the edits do not prune ZFCol.
    ''' The "可不提" placeholder counts as empty, and an empty result disables the box and shows the
    ''' placeholder.
    ''' </summary>
    Private Sub Load_listzf()
        RemoveHandler txbFLayer.TextChanged, AddressOf txbFLayer_TextChanged
        If ZFCol IsNot Nothing Then
            For Each layerName As String In ZFCol
                If String.IsNullOrEmpty(txbFLayer.Text) OrElse txbFLayer.Text = "可不提" Then
                    txbFLayer.Text = layerName
                Else
                    Dim layers As String() = txbFLayer.Text.ToString.Split(",")
                    If layers.Contains(layerName) Then Continue For
                    txbFLayer.Text = txbFLayer.Text & "," & layerName
                End If
            Next
        End If
        If Not String.IsNullOrEmpty(txbFLayer.Text) AndAlso txbFLayer.Text <> "可不提" Then
            txbFLayer.Enabled = True
        Else
            txbFLayer.Enabled = False
            txbFLayer.Text = "可不提"
        End If
        AddHandler txbFLayer.TextChanged, AddressOf txbFLayer_TextChanged
    End Sub

    ''' <summary>
    ''' Same merge for ZLCol into txbLayer, with no placeholder and no disabling.
    ''' </summary>
    Private Sub Load_listzl()
        RemoveHandler txbLayer.TextChanged, AddressOf txbLayer_TextChanged
        If ZLCol IsNot Nothing Then
            For Each layerName As String In ZLCol
                If String.IsNullOrEmpty(txbLayer.Text) Then
                    txbLayer.Text = layerName
                Else
                    Dim layers As String() = txbLayer.Text.ToString.Split(",")
                    If layers.Contains(layerName) Then Continue For
                    txbLayer.Text = txbLayer.Text & "," & layerName
                End If
            Next
        End If
        AddHandler txbLayer.TextChanged, AddressOf txbLayer_TextChanged
    End Sub

    ''' <summary>
    ''' Empty saved data gives the defaults. Otherwise the data is split on "/" into name, height,
    ''' offset and flag, where flag 1 checks cbShow; for example, "1100mm/1100/0/1". This is the
    ''' format CacheUIDataToSql writes.
    ''' </summary>
    Private Sub InitializeData()
        Dim data As String = DataSaveClass.GetProperValue("栏杆转化设置")
        If data = "" Then
            cbeName.Text = "1100mm"
            cbeHeight.Text = 1100
            txboffset.Text = 0
            cbShow.Checked = True
        Else
            Dim values As List(Of String) = data.Split("/").ToList()
            cbeName.Text = values(0)
            cbeHeight.Text = values(1)
            txboffset.Text = values(2)
            If CInt(values(3)) = 1 Then
                cbShow.Checked = True
            Else
                cbShow.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blank inputs fall back to 1100 and 0, and the checkbox is stored as 1 or 2. For example,
    ''' name "A", an empty height, offset 50 and unchecked give "A/1100/50/2".
    ''' </summary>
    Private Sub CacheUIDataToSql()
        strs = cbeName.Text
        If Not String.IsNullOrEmpty(cbeHeight.Text) Then
            strs = strs & "/" & cbeHeight.Text
        Else
            strs &= "/1100"
        End If
        If Not String.IsNullOrEmpty(txboffset.Text) Then
            strs = strs & "/" & txboffset.Text
        Else
            strs &= "/0"
        End If
        If cbShow.Checked Then
            strs &= "/1"
        Else
            strs &= "/2"
        End If
    End Sub

    ''' <summary>
    ''' InitializeData runs last so saved settings override the defaults and list selections set
    ''' above. Only railing types of the family named "栏杆扶手" are offered as names.
    ''' </summary>
    Private Sub RailingChangeForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        txbFLayer.Enabled = False
        txboffset.Text = "0"
        FormReLoad()
        cbeHeight.Properties.Items.Add("1050")
        cbeHeight.Properties.Items.Add("1100")
        cbeHeight.Properties.Items.Add("1200")
        ' Index 1 selects "1100" from the three heights just added.
        cbeHeight.SelectedIndex = 1
        Dim collector As New FilteredElementCollector(m_doc)
        Dim railingTypes As List(Of Element) = collector.OfClass(GetType(Architecture.RailingType)).OfCategory(BuiltInCategory.OST_StairsRailing).ToElements()
        For Each railType As Architecture.RailingType In railingTypes
            Dim familyName As String = railType.FamilyName
            If familyName = "栏杆扶手" Then cbeName.Properties.Items.Add(railType.Name)
        Next
        If cbeName.Properties.Items IsNot Nothing AndAlso cbeName.Properties.Items.Count > 0 Then cbeName.SelectedIndex = 0
        InitializeData()
    End Sub

    ''' <summary>
    ''' Disables the other buttons and raises code 1 to start the box-pick loop in ChangeModel.
    ''' </summary>
    Private Sub btnPickBox_Click(sender As Object, e As EventArgs) Handles btnPickBox.Click
        SetOk()
        If (Not m_Handler.IsViewChange(m_doc.ActiveView)) Then Exit Sub
        Me.btnTQLayer.Enabled = False
        Me.btnTQFLayer.Enabled = False
        Me.btnTQName.Enabled = False
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)
    End Sub


    ''' <summary>
    ''' Layer extraction goes through m_Handler with an EnumButtonType, not through the numeric
    ''' codes of m_RevitHandler.
    ''' </summary>
    Private Sub btnTQLayer_Click(sender As Object, e As EventArgs) Handles btnTQLayer.Click
        If (Not m_Handler.IsViewChange(m_doc.ActiveView)) Then Exit Sub
        Me.btnPickBox.Enabled = False
        Me.btnTQFLayer.Enabled = False
        Me.btnTQName.Enabled = False
        m_Handler.EventRaise(EnumButtonType.TQLayer)
    End Sub

    Private Sub btnTQFLayer_Click(sender As Object, e As EventArgs) Handles btnTQFLayer.Click
        If (Not m_Handler.IsViewChange(m_doc.ActiveView)) Then Exit Sub
        Me.btnPickBox.Enabled = False
        Me.btnTQLayer.Enabled = False
        Me.btnTQName.Enabled = False
        m_Handler.EventRaise(EnumButtonType.TQFLayer)
    End Sub

    ''' <summary>
    ''' Raises code 2 to take the railing type name from picked CAD text.
    ''' </summary>
    Private Sub btnTQName_Click(sender As Object, e As EventArgs) Handles btnTQName.Click
        If (Not m_Handler.IsViewChange(m_doc.ActiveView)) Then Exit Sub
        SetOk()
        Me.btnPickBox.Enabled = False
        Me.btnTQLayer.Enabled = False
        Me.btnTQFLayer.Enabled = False
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub


    Private Sub cbeHeight_Leave(sender As Object, e As EventArgs) Handles cbeHeight.Leave

        ' When NumberMatch rejects the height, it is reset to 1100 and focus returns to the box.
        If Not InputTextDecideClass.NumberMatch(cbeHeight.Text, 4, False, True) Then
            cbeHeight.Text = 1100
            cbeHeight.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Only digits, Backspace and the characters - * / . + get through; Enter is turned into Tab to
    ''' move on.
    ''' </summary>
    Private Sub cbeHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbeHeight.KeyPress
        If e.KeyChar <> vbBack Then
            If Not Char.IsDigit(e.KeyChar) AndAlso Not RegexFM.IsMatch(e.KeyChar.ToString, "(\-|\*|\/|\.|\+)", Nothing) Then e.Handled = True
        End If
        If e.KeyChar = vbCr Then
            SendKeys.SendWait(vbTab)
        End If
    End Sub

    Private Sub cbeName_Leave(sender As Object, e As EventArgs) Handles cbeName.Leave
    End Sub
    ''' <summary>
    ''' Prunes ZLCol to the names still in the comma list, then raises code 3. The index moves on
    ''' only when an item is kept, because Remove shifts later items down. For example, ZLCol
    ''' {A,B,C} with text "A,C" removes B at 2, and C then sits at 2. Empty text clears ZLCol.
    ''' </summary>
    Private Sub txbLayer_TextChanged(sender As Object, e As EventArgs) Handles txbLayer.TextChanged
        If (Not String.IsNullOrEmpty(txbLayer.Text)) Then
            Dim TextStringArray As String() = txbLayer.Text.Split(",") '多图层
            Dim LayerArray As New Collection
            Dim ii As Integer = 1
            While ii <= ZLCol.Count
                Dim item As String = CType(ZLCol(ii), String)
                Dim bjz As Boolean = False
                For Each itemstr In TextStringArray
                    If item = itemstr Then
                        bjz = True
                        Exit For
                    End If
                Next
                If Not bjz Then
                    ZLCol.Remove(ii)
                Else
                    ii += 1
                End If
            End While

        Else
            If ZLCol IsNot Nothing Then
                ZLCol.Clear()
            End If
        End If
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
    End Sub

    ''' <summary>
    ''' Same pruning for ZFCol. An empty box or the placeholder clears ZFCol, puts the placeholder
    ''' back and disables the box, and returns before code 3 is raised.
    ''' </summary>
    Private Sub txbFLayer_TextChanged(sender As Object, e As EventArgs) Handles txbFLayer.TextChanged
        If (Not String.IsNullOrEmpty(txbFLayer.Text) AndAlso txbFLayer.Text <> "可不提") Then
            Dim TextStringArray As String() = txbFLayer.Text.Split(",") '多图层
            Dim LayerArray As New Collection
            Dim ii As Integer = 1
            While ii <= ZFCol.Count
                Dim item As String = CType(ZFCol(ii), String)
                Dim bjz As Boolean = False
                For Each itemstr In TextStringArray
                    If item = itemstr Then
                        bjz = True
                        Exit For
                    End If
                Next
                If Not bjz Then
                    ZFCol.Remove(ii)
                Else
                    ii += 1
                End If
            End While

        Else
            If ZFCol IsNot Nothing Then
                ZFCol.Clear()
            End If
        End If
        If (String.IsNullOrEmpty(txbFLayer.Text) OrElse txbFLayer.Text = "可不提") Then
            txbFLayer.Enabled = False
            txbFLayer.Text = "可不提"
            Exit Sub
        End If

        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
    End Sub

    ''' <summary>
    ''' A click selects the whole comma-separated entry under the caret, so Backspace can remove it.
    ''' </summary>
    Private Sub txbLayer_MouseClick(sender As Object, e As MouseEventArgs) Handles txbLayer.MouseClick
        GetStringLength(txbLayer)
    End Sub
    Private Sub txbLayer_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles txbLayer.MouseDoubleClick
        GetStringLength(txbLayer)
    End Sub
    Private Sub txbFLayer_MouseClick(sender As Object, e As MouseEventArgs) Handles txbFLayer.MouseClick
        GetStringLength(txbFLayer)
    End Sub
    Private Sub txbFLayer_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles txbFLayer.MouseDoubleClick
        GetStringLength(txbFLayer)
    End Sub
    Private Sub txboffset_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txboffset.KeyPress
        If e.KeyChar <> vbBack Then
            If Not Char.IsDigit(e.KeyChar) AndAlso Not RegexFM.IsMatch(e.KeyChar.ToString, "(\-|\*|\/|\.|\+)", Nothing) Then e.Handled = True
        End If
        If e.KeyChar = vbCr Then
            SendKeys.SendWait(vbTab)
        End If
    End Sub
    ''' <summary>
    ''' When CharacterMatch rejects the offset, it is reset to 0 and focus returns to the box.
    ''' </summary>
    Private Sub txboffset_Leave(sender As Object, e As EventArgs) Handles txboffset.Leave
        If Not CharacterMatch(txboffset.Text, 4) Then
            txboffset.Text = 0
            txboffset.Focus()
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Rejects non-numeric text, a leading zero on more than one digit, and any ".", "-" or "+".
    ''' Then only the digits are kept and at most MaxLen are allowed. maxValue is MaxLen nines: 4
    ''' gives 9999, so "12345" fails with the range message. Empty text fails the IsNumeric check
    ''' first.
    ''' </summary>
    Private Function CharacterMatch(text As String, MaxLen As Integer, Optional isSymbol As Boolean = True) As Boolean
        If Not IsNumeric(text) Then
            MsgBox("输入的数据不是整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
            Return False
        End If

        If String.IsNullOrEmpty(text) OrElse (text.First = "0" AndAlso text.Length > 1) Then
            MsgBox("请输入大于0的整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
            Return False
        End If
        If text.Contains(".") OrElse text.Contains("-") Then
            MsgBox("请输入大于0的整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
            Return False
        End If
        If text.Contains("+") Then
            MsgBox("请输入大于0的整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
            Return False
        End If
        text = System.Text.RegularExpressions.Regex.Replace(text, "[^0-9]+", "")
        If text.Length <= MaxLen Then Return True
        Dim maxValue As Integer = 9
        For i = 1 To MaxLen - 1
            maxValue = maxValue * 10 + 9
        Next
        If Not isSymbol Then
            MsgBox("请输入1～" & maxValue & "范围的整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
        Else
            MsgBox("请输入-" & maxValue & "～" & maxValue & "范围的整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
        End If

        Return False
    End Function
    ''' <summary>
    ''' Finds the nearest commas before and after the caret and selects the text between them. For
    ''' example, "AB,CD,EF" with the caret at 4 finds commas at 2 and 5 and selects ",CD". A comma
    ''' exactly at the caret counts as neither. With only a comma before, the selection runs to the
    ''' end; with only one after, it runs from the start through that comma; with none, everything
    ''' is selected.
    ''' </summary>
    Private Sub GetStringLength(txb As TextBox)

        Dim ss As Integer = txb.SelectionStart
        Dim s As String = txb.Text
        Dim lastpos = s.Length - 1
        Dim arr As Char() = s.ToCharArray
        Dim indxe As Integer() = Nothing
        For index = 0 To arr.Length - 1
            If arr(index).ToString = "," Then
                If indxe Is Nothing Then
                    ReDim indxe(0)
                Else
                    ReDim Preserve indxe(UBound(indxe) + 1)
                End If
                indxe(UBound(indxe)) = index
            End If
        Next
        Dim beg As Integer = Integer.MinValue
        Dim f As Integer = Integer.MaxValue
        If indxe IsNot Nothing Then
            For index = 0 To indxe.Length - 1
                If indxe(index) < ss Then
                    If beg < indxe(index) Then beg = indxe(index)
                End If
                If indxe(index) > ss Then
                    If f > indxe(index) Then f = indxe(index)
                End If
            Next
        End If
        If beg <> Integer.MinValue AndAlso f <> Integer.MaxValue Then
            txb.Select(beg, f - beg)
        ElseIf beg <> Integer.MinValue Then
            txb.Select(beg, lastpos - beg + 1)
        ElseIf f <> Integer.MaxValue Then
            txb.Select(0, f + 1)
        Else
            txb.Select(0, lastpos + 1)
        End If
    End Sub

    ''' <summary>
    ''' strs is rebuilt before code 5 saves it. Closing is cancelled while an event is still
    ''' running, so neither the save nor CloseForm is raised then.
    ''' </summary>
    Private Sub RailingChangeForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SetOk()
        CacheUIDataToSql()
        If m_Handler.IsEventRun() Then
            e.Cancel = 1
            Exit Sub
        End If
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(5)
        m_Handler.EventRaise(EnumButtonType.CloseForm)
    End Sub

    Private Sub RailingChangeForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    ''' <summary>
    ''' Clicking the form body moves focus to the pick button, which lets the inputs' Leave checks
    ''' run.
    ''' </summary>
    Private Sub RailingChangeForm_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        btnPickBox.Select()
    End Sub

    ''' <summary>
    ''' The layer box is read-only except that Backspace removes a selection, which is normally a
    ''' whole entry from GetStringLength; TextChanged then prunes ZLCol to match.
    ''' </summary>
    Private Sub txbLayer_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txbLayer.KeyPress
        If e.KeyChar <> vbBack Then
            e.Handled = 1
        Else
            If (txbLayer.SelectionLength = 0) Then e.Handled = 1
        End If
        If e.KeyChar = vbCr Then
            SendKeys.SendWait(vbTab)
        End If
    End Sub
    ''' <summary>
    ''' Same read-only rule for the auxiliary layer box, with ZFCol pruned on change.
    ''' </summary>
    Private Sub txbFLayer_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txbFLayer.KeyPress

        If e.KeyChar <> vbBack Then
            e.Handled = 1
        Else
            If (txbFLayer.SelectionLength = 0) Then e.Handled = 1
        End If
        If e.KeyChar = vbCr Then
            SendKeys.SendWait(vbTab)
        End If
    End Sub

    ''' <summary>
    ''' Raises code 4 so layer visibility follows the checkbox.
    ''' </summary>
    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(4)
    End Sub
End Class
