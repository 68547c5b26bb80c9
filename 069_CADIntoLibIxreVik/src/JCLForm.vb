' Converts imported CAD drawing layers into Revit foundation beams, driven from a settings form.
' The user loads layer names into ZFCol and ZLCol, then runs a whole-drawing conversion (ChangZD)
' or a picked-box conversion (PickBoxChange); both go to Change. Change recognises girder geometry
' in a transaction that is rolled back and creates elements in one that is committed. It then
' post-processes the new elements against curves and columns in a temporary 3D view and writes
' support parameters. Revit-side requests go through m_RevitHandler.EventRaise with mIObj set to
' this form; ChangeModel saves settings for code 3 and refreshes visibility and tags for any other
' code.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports BaseControlLib.Progress
Imports CADIntoLibIxreVik.BaseComponet
Imports FuncIxreVik
Imports RebarChange
Imports BaseControlLib
Imports RevitLibIxreVik
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.UI
Imports AnalogButton
Imports RevitCPUClass
Public Class JCLForm
    Implements BaseFormInterFace
    Implements IModelChangeUpdata
    ''' <summary>
    ''' Must be assigned before the form loads, because InitializeData reads from it during Load and
    ''' ChangeModel writes to it.
    ''' </summary>
    Public DataSaveClass As DataSaveInDataStorage

    ''' <summary>
    ''' Layer-name collections handed in by Init: ZFCol fills ListZF and ZLCol fills ListZL, and
    ''' both are also passed to ComGirderClass.
    ''' </summary>
    Private ZFCol As Collection
    Private ZLCol As Collection
    Private AllLayerCol As Collection
    ''' <summary>
    ''' Last box accepted by PickBoxChange; only read when Change runs with bn = True.
    ''' </summary>
    Private PickedBox As Autodesk.Revit.UI.Selection.PickedBox
    Private beforeNameStr As String = ""
    ''' <summary>
    ''' Recognition failures, replaced by a new list on every JclChangle. The same list object is
    ''' given to ComGirderClass and GirderChangleClass and is later shown in InspectForm.
    ''' </summary>
    Private mReFailList As List(Of InspectClass)
    '新
    Private GirderDataList As New List(Of GirderDataClass)

    ''' <summary>
    ''' Filled by GetComponentGirderIds together with GirderDataList; SaveSupportInfo looks it up by
    ''' support id to get girder element ids.
    ''' </summary>
    Private GirderGroupIdDic As New Dictionary(Of Integer, List(Of Integer))
    ''' <summary>
    ''' Elements created by the last conversion; ChangeModel also uses it for the visibility and tag
    ''' refresh.
    ''' </summary>
    Private succeedElemList As New List(Of Element)
    Public LevelList As New List(Of Level)
    ''' <summary>
    ''' Settings string built by CacheUIDataToSql and written to storage by ChangeModel(3).
    ''' </summary>
    Public strs As String = ""

    Public ReadOnly Property ClassName() As String Implements BaseFormInterFace.ClassName
        Get
            Return "基础梁"
        End Get
    End Property

    ''' <summary>
    ''' Must be called before the form loads, since Load fills the list boxes from these
    ''' collections.
    ''' </summary>
    Public Sub Init(ZFCol As Collection, ZLCol As Collection, AllLayerCol As Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
    End Sub
    ''' <summary>
    ''' FormReLoad fills the layer lists and InitializeData restores saved settings. LevelList comes
    ''' from the same call that fills cbLevel, which is what lets ChangeGirder index LevelList with
    ''' cbLevel.SelectedIndex.
    ''' </summary>
    Private Sub GirderChangleForm1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.FormReLoad()
        InitializeData()
        LevelList = PublicMethod.SetLevelInComboBox(PubModule.m_doc, cbLevel, False)
        FuncIxreVik.PubModule.m_Handler.SetingClick(Me, SplitZong)
    End Sub
    Private Sub InitializeData()
        ' Saved format is six slash-separated fields: max size, name prefix, no-size flag (1/0),
        ' min width, max width and beam name. For example "1000//1/100/600/JKL1" splits into
        ' "1000", "", "1", "100", "600" and "JKL1". An empty value falls back to the defaults
        ' below.
        Dim si As String = DataSaveClass.GetProperValue("基础梁转化设置")
        If si = "" Then
            Me.tMaxSize.Text = 1000
            Me.tNameBefore.Text = ""
            checkIsNoSize.Checked = True
            Me.tbMinWidth.Text = 100
            Me.tbMaxWidth.Text = 600
            Me.tbName.Text = "JKL1"
        Else
            ' Needs at least six fields, and a "/" inside the prefix or name would shift every
            ' later index.
            Dim strs As List(Of String) = si.Split("/"c).ToList()
            Me.tMaxSize.Text = strs(0)
            Me.tNameBefore.Text = strs(1)
            If CInt(strs(2)) = 0 Then
                checkIsNoSize.Checked = False
            Else
                checkIsNoSize.Checked = True
            End If
            Me.tbMinWidth.Text = strs(3)
            Me.tbMaxWidth.Text = strs(4)
            Me.tbName.Text = strs(5)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds ListZF from ZFCol; a Nothing collection leaves the list empty.
    ''' </summary>
    Private Sub Load_listzf()
        Me.ListZF.Items.Clear()
        Dim zf As String
        If ZFCol IsNot Nothing Then
            For Each zf In ZFCol
                Me.ListZF.Items.Add(zf)
            Next
        End If
    End Sub
    Private Sub Load_listzl()
        Me.ListZL.Items.Clear()
        Dim zl As String
        If ZLCol IsNot Nothing Then
            For Each zl In ZLCol
                Me.ListZL.Items.Add(zl)
            Next
        End If
    End Sub
    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        m_Handler.EventRaise(EnumButtonType.Button1)
    End Sub
    Private Sub BtnGetZL_Click(sender As Object, e As EventArgs) Handles BtnGetZL.Click
        m_Handler.EventRaise(EnumButtonType.Button2)
    End Sub
    ''' <summary>
    ''' Single delete needs a selected entry. Button7 (single) and Button8 (all) tell deleteListBox
    ''' which mode to use, and it is given RevitDwgClass.ZFCol rather than this form's field.
    ''' </summary>
    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        AnalogButton.AnalogButton.SetOk()
        If Me.ListZF.SelectedIndex < 0 Then Exit Sub
        m_Handler.deleteListBox(Me.ListZF, RevitDwgClass.ZFCol, EnumButtonType.Button7)
    End Sub
    Private Sub BtnDelLine_Click(sender As Object, e As EventArgs) Handles BtnDelLine.Click
        AnalogButton.AnalogButton.SetOk()
        If Me.ListZL.SelectedIndex < 0 Then Exit Sub
        m_Handler.deleteListBox(Me.ListZL, RevitDwgClass.ZLCol, EnumButtonType.Button7)
    End Sub
    ''' <summary>
    ''' Delete-all needs no selection.
    ''' </summary>
    Private Sub BtnDelZfAll_Click(sender As Object, e As EventArgs) Handles BtnDelZfAll.Click
        m_Handler.deleteListBox(Me.ListZF, RevitDwgClass.ZFCol, EnumButtonType.Button8)
    End Sub
    Private Sub BtnDelZlAll_Click(sender As Object, e As EventArgs) Handles BtnDelZlAll.Click
        m_Handler.deleteListBox(Me.ListZL, RevitDwgClass.ZLCol, EnumButtonType.Button8)
    End Sub
    Private Sub BtnSure_Click(sender As Object, e As EventArgs) Handles BtnSure.Click
        m_Handler.EventRaise(EnumButtonType.Button11)
    End Sub
    ''' <summary>
    ''' Recognition only: ComGirderClass is configured from the form values and scanned over the
    ''' whole drawing (bn False, ChangleZD) or the stored PickedBox (bn True). Its result comes back
    ''' split into sized and no-size line and arc girders through the ByRef lists.
    ''' </summary>
    Private Sub JclChangle(bn As Boolean,
                           ByRef linelastcol As List(Of Girder),
                            ByRef noSizeLineCol As List(Of Girder),
                            ByRef arcLastCol As List(Of ArcGirder),
                            ByRef noSizeArcCol As List(Of ArcGirder))
        mReFailList = New List(Of InspectClass)
        Dim comgirder As New ComGirderClass()
        comgirder.Init(Me.ZFCol, Me.ZLCol, Nothing, AllLayerCol)
        ' CInt throws on non-numeric text, which Change catches and shows. It also rounds decimal
        ' text half to even, so "600.5" becomes 600.
        comgirder.SetCol(CInt(Me.tMaxSize.Text), CInt(Me.tbMinWidth.Text), CInt(Me.tbMaxWidth.Text), checkIsNoSize.Checked,
                            Nothing, "基础梁", mReFailList, Me.tbName.Text)
        If bn = False Then
            comgirder.ChangleZD()
        Else
            comgirder.PickBoxChange(PickedBox)
        End If

        Dim dt As ComGirderChangeClass.GirderRecognitionDataClass = comgirder.ComGirder()
        linelastcol = dt.lineCol
        noSizeLineCol = dt.noLinecol
        arcLastCol = dt.arcCol
        noSizeArcCol = dt.noArcCol

    End Sub
    ''' <summary>
    ''' Creates Revit elements from the recognised lists on the level chosen in cbLevel. It then
    ''' fills GirderDataList and GirderGroupIdDic for SaveSupportInfo and returns the created
    ''' elements.
    ''' </summary>
    Private Function ChangeGirder(ByVal linelastcol As List(Of Girder),
                                  ByVal noSizeLineCol As List(Of Girder),
                                  ByVal arcLastCol As List(Of ArcGirder),
                                  ByVal noSizeArcCol As List(Of ArcGirder)) As List(Of Element)
        Dim girderchange As New GirderChangleClass()

        ' An empty prefix box keeps the previous beforeNameStr here instead of clearing it.
        If String.IsNullOrEmpty(tNameBefore.Text) = False Then
            beforeNameStr = tNameBefore.Text
        End If
        girderchange.beforeNameStr = beforeNameStr
        girderchange.minWidth = CInt(tbMinWidth.Text)
        girderchange.maxWidth = CInt(tbMaxWidth.Text)
        girderchange.mReFailList = mReFailList
        ' SelectedIndex must be a valid index into LevelList; with no selection (-1) this throws,
        ' and Change catches it.
        girderchange.InitData("", LevelList(cbLevel.SelectedIndex), True)
        Dim ElementList As List(Of Element) = girderchange.ChangleGirder(linelastcol, noSizeLineCol, arcLastCol, noSizeArcCol, checkIsNoSize.Checked, Nothing)
        girderchange.GetComponentGirderIds(GirderDataList, GirderGroupIdDic)
        Return ElementList
    End Function
    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        m_Handler.EventRaise(EnumButtonType.Button13)
    End Sub
    ''' <summary>
    ''' Resets the max size to 1000 whenever FloatNumberMatch rejects the text.
    ''' </summary>
    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles tMaxSize.Leave
        If InputTextDecideClass.FloatNumberMatch(tMaxSize.Text, 999, False, False) = False Then
            tMaxSize.Text = 1000
        End If
    End Sub
    ''' <summary>
    ''' Handles FormClosing despite its name. Settings are cached first, and the close is cancelled
    ''' while a handler event is still running. Otherwise code 3 is sent with this form as target,
    ''' matching the save branch of ChangeModel, and Button12 is raised.
    ''' </summary>
    Private Sub JCLForm_FormClosed(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        CacheUIDataToSql()
        If m_Handler.IsEventRun Then
            e.Cancel = True
        Else
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(3)
            m_Handler.EventRaise(EnumButtonType.Button12)
        End If
    End Sub

    ''' <summary>
    ''' Serialises the six settings in the order InitializeData reads them; with the defaults this
    ''' gives "1000//1/100/600/JKL1". It only fills strs, and storage happens in ChangeModel(3).
    ''' </summary>
    Private Sub CacheUIDataToSql()
        strs = tMaxSize.Text
        strs += "/" + tNameBefore.Text
        If checkIsNoSize.Checked Then
            strs += "/1"
        Else
            strs += "/0"
        End If
        strs += "/" + tbMinWidth.Text
        strs += "/" + tbMaxWidth.Text
        strs += "/" + tbName.Text
    End Sub
    Private Sub TextNameBefore_TextChanged(sender As Object, e As EventArgs) Handles tNameBefore.TextChanged
        beforeNameStr = tNameBefore.Text
    End Sub

    ''' <summary>
    ''' Whole-drawing conversion; it refuses with a prompt when ListZL holds no edge layer.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        If Me.ListZL.Items.Count = 0 Then
            MsgBox("请先提取边线图层。", MsgBoxStyle.Information, "提示")
            Return False
        Else
            Call Change(False)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Refreshes both layer lists and sends code 2; in ChangeModel any code other than 3 goes to
    ''' LayerVisibleAndTagCreate.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        Load_listzl()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub

    Public Sub PickBoxChange(ByVal pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' Ignores degenerate boxes whose corners are less than 1 apart, such as a click without a
        ' drag; the stored PickedBox is left unchanged in that case.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then Exit Sub
        Me.PickedBox = pickBox
        If Me.ListZL.Items.Count = 0 Then
            MsgBox("请先提取边线图层。", MsgBoxStyle.Information, "提示")
            Exit Sub
        Else
            Call Change(True)
        End If
    End Sub

    ''' <summary>
    ''' Three phases share m_Trans. The first enables reveal-hidden mode and recognises, then always
    ''' rolls back, so document changes are discarded while the filled lists survive. The second
    ''' creates beams and always commits, even after an exception. The third runs only when elements
    ''' were created.
    ''' </summary>
    Private Sub Change(ByVal bn As Boolean)

        Dim date1 As Date = Date.Now
        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("正在进行基础梁转化")
        Dim m_Trans As Transaction = New Transaction(PubModule.m_doc, "Import CAD")
        Dim number As Integer = 0

        Dim linelastcol As New List(Of Girder)
        Dim noSizeLineCol As New List(Of Girder)
        Dim arcLastCol As New List(Of ArcGirder)
        Dim noSizeArcCol As New List(Of ArcGirder)
        Try
            m_Trans.Start()
            PubModule.m_doc.ActiveView.EnableRevealHiddenMode()
            JclChangle(bn, linelastcol, noSizeLineCol, arcLastCol, noSizeArcCol)
        Catch ex As Exception
            Me.Focus()
            Autodesk.Revit.UI.TaskDialog.Show("提示", ex.Message.ToString() + ex.StackTrace)
        Finally
            m_Trans.RollBack()
        End Try

        Try
            m_Trans.Start()
            '识别
            succeedElemList = ChangeGirder(linelastcol, noSizeLineCol, arcLastCol, noSizeArcCol)
            ' If ChangeGirder throws, this assignment is skipped, so number stays 0 and
            ' succeedElemList keeps whatever it held before.
            number = succeedElemList.Count

        Catch ex As Exception
            Me.Focus()
            Autodesk.Revit.UI.TaskDialog.Show("提示", ex.Message.ToString() + ex.StackTrace)
        Finally
            m_Trans.Commit()
        End Try

        If succeedElemList.Count > 0 Then
            ' The temporary view supplies the view-based bounding boxes and geometry checks below,
            ' and Finally deletes it before the commit.
            Dim view3d As View3D = RevitLibIxreVik.RevitClass.Create3DView(PubModule.m_doc, "临时三维视图")
            Try
                m_Trans.Start()
                RevitCPUClass.SetModelAnalysis(succeedElemList)
                ' 0.164042 is a length in feet, Revit's internal unit, and the same value is used
                ' for the column checks and for SaveSupportInfo's box padding.
                RevitCPUClass.DeleteInstanceByIntersectsToCurve(PubModule.m_doc, succeedElemList, view3d, 0.164042, bn)
                ' Support info is read after the column and unjoin steps, so it reflects the
                ' elements as they stand at that point.
                BeamToColumn(view3d, succeedElemList)
                RevitCPUClass.UnjoinAllGeometry(PubModule.m_doc, succeedElemList, view3d)
                SaveSupportInfo(view3d)
            Catch ex As Exception
                Me.Focus()
                Autodesk.Revit.UI.TaskDialog.Show("提示", ex.Message.ToString() + ex.StackTrace)
            Finally
                If view3d IsNot Nothing Then PubModule.m_doc.Delete(view3d.Id)
                m_Trans.Commit()
            End Try
        End If
        ' Runs after every conversion, even when nothing was created.
        PublicMethod.LayerVisibleAndTagCreate(3, cbShow.Checked, False, New List(Of String) From {"基础梁"}, succeedElemList)
        MarqueeProgress.close()
        Dim date2 As Date = Date.Now
        Dim date3 As TimeSpan = date2.Subtract(date1)
        ' Whole-drawing runs report in a dialog and may open the inspection form, while box runs
        ' only set a status line. Elapsed time is shown as hours, minutes and seconds, so 75 s
        ' appears as 0时1分15秒.
        If bn = False Then
            Me.Focus()
            Autodesk.Revit.UI.TaskDialog.Show("提示", "成功识别" + number.ToString() + "个基础梁" + vbCrLf + "时间：" + date3.Hours.ToString() + "时" + date3.Minutes.ToString() + "分" + date3.Seconds.ToString() + "秒")
            If mReFailList Is Nothing OrElse mReFailList.Count = 0 Then Return
            ' An open InspectForm is reused and brought forward. A new one is shown only when Init
            ' reports errors, and it is owned by the Revit main window.
            Dim inspectform As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms("InspectForm")
            If inspectform Is Nothing OrElse inspectform.IsDisposed Then
                Dim Inspectfrm As New InspectForm()
                Inspectfrm.Init(mReFailList, "基础梁")
                If Inspectfrm.IsExistErr Then
                    m_RevitHandler.mIObj = Inspectfrm

                    Dim handle As IntPtr = Process.GetCurrentProcess.MainWindowHandle
                    Inspectfrm.Show(System.Windows.Forms.Control.FromHandle(handle))
                End If
            Else
                inspectform.Activate()
                inspectform.WindowState = FormWindowState.Normal
            End If
            AnalogButton.AnalogButton.SetOk()
        Else
            m_Handler.statusPrompt = "成功识别" + number.ToString() + "个基础梁，时间：" + date3.Hours.ToString() + "时" + date3.Minutes.ToString() + "分" + date3.Seconds.ToString() + "秒"
        End If
    End Sub

    ''' <summary>
    ''' Writes three text parameters on every element of each girder group: "拼接梁" lists the group's
    ''' own ids, "梁支座" its supports and "删除支座" the remaining nearby converted elements.
    ''' </summary>
    Private Sub SaveSupportInfo(V3D As View3D)
        ' Renumbers each entry's id to its list position, 0 to n-1.
        For i As Integer = 0 To GirderDataList.Count - 1 Step 1
            Dim giredrdata As GirderDataClass = GirderDataList(i)
            giredrdata.id = i
        Next
        For Each girderData As GirderDataClass In GirderDataList
            Dim girderIds As List(Of Integer) = girderData.GirderIdList
            Dim girderElems As New List(Of Element)
            Dim girderEleIds As New List(Of ElementId)
            For Each id As Integer In girderIds
                girderElems.Add(PubModule.m_doc.GetElement(New ElementId(id)))
                girderEleIds.Add(New ElementId(id))
            Next
            For Each id As Integer In girderIds
                Dim element1 As Element = PubModule.m_doc.GetElement(New ElementId(id))
                ' The box is taken in the temporary 3D view and padded by 0.164042 in X and Y
                ' only, with Z left as is. For example, an X range of 10 to 12 becomes 9.835958 to
                ' 12.164042.
                Dim BB As BoundingBoxXYZ = element1.BoundingBox(V3D)
                Dim Vpoint1 As XYZ = New XYZ(0.164042, 0.164042, 0.164042)
                BB.Min = New XYZ(BB.Min.X - Vpoint1.X, BB.Min.Y - Vpoint1.Y, BB.Min.Z)
                BB.Max = New XYZ(BB.Max.X + Vpoint1.X, BB.Max.Y + Vpoint1.Y, BB.Max.Z)
                Dim Filter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(New Outline(BB.Min, BB.Max))
                Dim Filter1 As BoundingBoxIsInsideFilter = New BoundingBoxIsInsideFilter(New Outline(BB.Min, BB.Max))
                Dim LO As LogicalOrFilter = New LogicalOrFilter(Filter, Filter1)
                Dim ElemIdList As New List(Of ElementId)
                For Each elem As Element In succeedElemList
                    ElemIdList.Add(elem.Id)
                Next
                ' Candidates are limited to this run's converted elements whose box intersects or
                ' lies inside the padded outline, minus the group's own elements.
                Dim ElemList As List(Of Element) = New FilteredElementCollector(PubModule.m_doc, ElemIdList).WherePasses(LO).Excluding(girderEleIds).ToList()
                Dim ElemIds1 As New List(Of Integer)
                For Each elem As Element In ElemList
                    ElemIds1.Add(elem.Id.IntegerValue)
                Next
                Dim supportsId As New List(Of Integer)
                Dim Ids As New List(Of Integer)
                Dim supportIds As List(Of Integer) = girderData.GirderSupportIdDic(id)
                Dim mayDeleteID As New List(Of Integer)
                ' Support ids without an entry in GirderGroupIdDic are skipped; the rest
                ' contribute their group member ids.
                For Each supportid As Integer In supportIds
                    Dim girderGroupIds As New List(Of Integer)
                    If (GirderGroupIdDic.TryGetValue(supportid, girderGroupIds) = False) Then
                        Continue For
                    End If
                    mayDeleteID.AddRange(girderGroupIds)
                Next
                ' Nearby ids that belong to a support's group move from ElemIds1 into supportsId,
                ' so each id ends up in only one of the two strings. A duplicate in mayDeleteID is
                ' moved once, because the second Contains check fails.
                For Each groupid As Integer In mayDeleteID
                    If ElemIds1.Contains(groupid) = False Then
                        Continue For
                    End If
                    ElemIds1.Remove(groupid)
                    supportsId.Add(groupid)
                Next
                ' Supports from SupportIdDic are appended after the group-derived ones.
                supportsId.AddRange(girderData.SupportIdDic(id))
                Ids.AddRange(ElemIds1)
                Dim strid As String = ""
                ' Comma join: [5, 7, 9] gives "5,7,9" and an empty list gives "".
                For j As Integer = 0 To supportsId.Count - 1 Step 1
                    If j = supportsId.Count - 1 Then
                        strid = strid + supportsId(j).ToString()
                        Exit For
                    End If
                    strid = strid + supportsId(j).ToString() + ","
                Next
                Dim upstrid As String = ""
                For j As Integer = 0 To Ids.Count - 1 Step 1
                    If j = Ids.Count - 1 Then
                        upstrid = upstrid + Ids(j).ToString()
                        Exit For
                    End If
                    upstrid = upstrid + Ids(j).ToString() + ","
                Next
                Dim JoinGroupID As String = ""
                For j As Integer = 0 To girderElems.Count - 1 Step 1
                    If j = girderElems.Count - 1 Then
                        JoinGroupID = JoinGroupID + girderElems(j).Id.ToString()
                        Exit For
                    End If
                    JoinGroupID = JoinGroupID + girderElems(j).Id.ToString() + ","
                Next
                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(element1, "拼接梁", JoinGroupID, PubModule.m_doc)
                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(element1, "删除支座", upstrid, PubModule.m_doc)
                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(element1, "梁支座", strid, PubModule.m_doc)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Collects structural and architectural columns in the active view, with reveal-hidden mode
    ''' enabled inside a SubTransaction that is rolled back once collection is done. Each column is
    ''' then passed with the new beams to the RevitCPUClass helpers. Returns early when there is no
    ''' view or no elements.
    ''' </summary>
    Private Sub BeamToColumn(V3D As View3D, ElemList As List(Of Element))
        If V3D Is Nothing OrElse ElemList.Count = 0 Then Exit Sub
        Dim m_transaction = New SubTransaction(PubModule.m_doc)
        m_transaction.Start()
        PubModule.m_doc.ActiveView.EnableRevealHiddenMode()
        Dim UpElemList As List(Of Element) = New FilteredElementCollector(PubModule.m_doc, PubModule.m_doc.ActiveView.Id) _
                                             .OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToList()
        Dim ColElemList As List(Of Element) = New FilteredElementCollector(PubModule.m_doc, PubModule.m_doc.ActiveView.Id) _
                                             .OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns).ToList()
        UpElemList.AddRange(ColElemList)
        m_transaction.RollBack()

        For Each Elem As Element In UpElemList
            Dim BeamElemsListAll As List(Of IList(Of Element)) = RevitCPUClass.GetBeamsOrWall(PubModule.m_doc, Elem, ElemList, V3D, 0.164042, "Beam")
            RevitCPUClass.BeamOrWallToColumn(PubModule.m_doc, BeamElemsListAll, Elem, 0.164042)
        Next
    End Sub

    ''' <summary>
    ''' Point picks are ignored by this form.
    ''' </summary>
    Public Sub PickPointChange(ByVal pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click, Label1.Click
        FuncIxreVik.PubModule.m_Handler.SetingClick(Me, SplitZong)
    End Sub

    ''' <summary>
    ''' Code 3 saves strs in its own transaction, so CacheUIDataToSql must have run first. Any other
    ''' code is passed as the mode to LayerVisibleAndTagCreate for succeedElemList.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If CInt(obj) = 3 Then
            Dim tran As New Transaction(PubModule.m_doc, "保存数据")
            Try
                tran.Start()
                DataSaveClass.SetPropertyValue("基础梁转化设置", strs)
                tran.Commit()
            Catch ex As Exception
                tran.RollBack()
                MsgBox(ex.StackTrace + ex.Message)
            End Try
        Else
            PublicMethod.LayerVisibleAndTagCreate(obj, cbShow.Checked, False, New List(Of String) From {"基础梁"}, succeedElemList)
        End If
    End Sub

    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub
    ''' <summary>
    ''' Invalid text resets to 100, and valid text above the max width is cleared and refocused (700
    ''' against a max of 600, for example). CDbl on tbMaxWidth assumes that box holds a number.
    ''' </summary>
    Private Sub tbMinWidh_Leave(sender As Object, e As EventArgs) Handles tbMinWidth.Leave
        Dim e1 As System.Windows.Forms.TextBox = TryCast(sender, System.Windows.Forms.TextBox)
        If InputTextDecideClass.FloatNumberMatch(e1.Text, 999, False, True) = False Then

            e1.Text = "100"


        Else
            If CDbl(e1.Text) > CDbl(Me.tbMaxWidth.Text) Then
                MsgBox("不可大于最大宽度，请重新输入", MsgBoxStyle.Information, "错误信息")
                e1.Text = Nothing
                e1.Focus()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Mirror of the min check: invalid text becomes 600, and a value below the min width is
    ''' cleared and refocused.
    ''' </summary>
    Private Sub tbMaxWidth_Leave(sender As Object, e As EventArgs) Handles tbMaxWidth.Leave
        Dim e1 As System.Windows.Forms.TextBox = TryCast(sender, System.Windows.Forms.TextBox)
        If InputTextDecideClass.FloatNumberMatch(e1.Text, 999, False, True) = False Then
            e1.Text = "600"


        Else
            If CDbl(e1.Text) < CDbl(Me.tbMinWidth.Text) Then
                MsgBox("不可小于最小宽度，请重新输入", MsgBoxStyle.Information, "错误信息")
                e1.Text = Nothing
                e1.Focus()
            End If

        End If

    End Sub

    Private Sub tMaxSize_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tMaxSize.KeyPress
        '管理键入，可输入小数点，数字
        RebarChange.InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.FloatInput)
    End Sub

    Private Sub tbMinWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbMinWidth.KeyPress
        '管理键入，可输入小数点，数字
        RebarChange.InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.FloatInput)
    End Sub

    Private Sub tbMaxWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbMaxWidth.KeyPress
        '管理键入，可输入小数点，数字
        RebarChange.InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.FloatInput)
    End Sub

    ''' <summary>
    ''' Name fields use the string filter rather than the float one.
    ''' </summary>
    Private Sub tNameBefore_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tNameBefore.KeyPress
        RebarChange.InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.StringInput)
    End Sub

    Private Sub tbName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbName.KeyPress
        RebarChange.InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.StringInput)
    End Sub

    ''' <summary>
    ''' An emptied beam name falls back to JKL1, the same default InitializeData uses.
    ''' </summary>
    Private Sub tbName_LostFocus(sender As Object, e As EventArgs) Handles tbName.LostFocus
        If String.IsNullOrEmpty(tbName.Text) = True Then
            tbName.Text = "JKL1"
        End If
    End Sub

End Class
