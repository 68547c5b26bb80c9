' Converts CAD layer data in the active Revit document into beam elements and lets the user tune
' how beams are recognised, through a Windows Forms dialog. On load the form restores its settings
' from a "/"-separated string kept in DataSaveClass, fills the two layer lists and the level combo
' box. A conversion (ChangZD for the whole drawing, PickBoxChange for a picked region) runs
' Change, which first recognises beams inside a transaction that is rolled back, then creates them
' in a committed transaction, then joins them to columns using a temporary 3D view. Closing the
' form rebuilds the settings string in strs, and ChangeModel(3) writes it back to storage inside
' its own transaction. Form fields such as mReFailList, succeedElemList and PickedBox carry
' results from one step to the next, so the order Change uses matters.
Imports RebarChange
Imports FuncIxreVik
Imports BaseControlLib.Progress
Imports System.Resources
Imports System.ComponentModel

Public Class GirderChangleForm
    Implements BaseFormInterFace, IModelChangeUpdata

    ''' <summary>
    ''' Recognition failures: a new list is made in GirderChangleHs, filled by ComGirderClass and
    ''' GirderChangleClass, then read by Change to decide whether to open InspectForm.
    ''' </summary>
    Dim mReFailList As New List(Of InspectClass)
    ''' <summary>
    ''' Filled together with GirderGroupIdDic by GetComponentGirderIds after beams are created;
    ''' SaveSupportInfo reads both to work out each beam's supports.
    ''' </summary>
    Dim GirderDataList As New List(Of GirderDataClass)
    Dim GirderGroupIdDic As New Dictionary(Of Integer, List(Of Integer))
    Dim ZFCol As Collection
    Dim ZLCol As Collection
    Dim AllLayerCol As Collection
    ''' <summary>
    ''' Set by PickBoxChange just before Change(True), so GirderChangleHs can limit recognition to
    ''' the picked region.
    ''' </summary>
    Dim PickedBox As Autodesk.Revit.UI.Selection.PickedBox
    Dim mDataCol As Collection
    Dim TagList As New List(Of Autodesk.Revit.DB.IndependentTag)
    ''' <summary>
    ''' Elements created by the latest conversion; replaced on each run and passed to
    ''' LayerVisibleAndTagCreate for tags and visibility.
    ''' </summary>
    Dim succeedElemList As New List(Of Autodesk.Revit.DB.Element)
    Public DataSaveClass As RevitLibIxreVik.DataSaveInDataStorage
    ''' <summary>
    ''' Filled from the level combo box on load; GirderChange and Change both index it with the
    ''' combo box's SelectedIndex.
    ''' </summary>
    Public LevelList As New List(Of Autodesk.Revit.DB.Level)
    ''' <summary>
    ''' Settings string built by CacheUIDataToSql and written by ChangeModel(3); its field order
    ''' must match the indices InitializeData reads.
    ''' </summary>
    Public strs As String = ""
    ''--- 用于保存梁表是打开或关闭状态
    Private IsOpenTable As Boolean = False

    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "梁"
        End Get
    End Property

    ''' <summary>
    ''' Keeps the given collections by reference, so Load_listzf and Load_listzl show whatever the
    ''' shared collections hold when they run.
    ''' </summary>
    Public Sub Init(ZFCol As Collection, ZLCol As Collection, AllLayerCol As Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
    End Sub

    Private Sub GirderChangleForm1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The layer lists are refreshed before the saved settings are applied, and LevelList is
        ' filled last from the level combo box.
        FormReLoad()
        InitializeData()
        LevelList = SetLevelInComboBox(m_doc, cbLevel, True)
        m_Handler.SetingClick(Me, SplitZong)
    End Sub
    Private Sub InitializeData()
        ' The stored value holds seven "/"-separated fields: prefixes, maximum length, no-size
        ' flag, show flag, min width, max width, name. For example "KL,LL/1000/1/1/100/600/KL1"
        ' fills every box; an empty value falls back to the defaults below.
        Dim sr As String = DataSaveClass.GetProperValue("梁转化设置")
        If sr = "" Then
            tbBSF.Text = "KL,LL,DL,L"
            TextBoxMaxLen.Text = 1000
            CheckIsNoSize.Checked = True
            cbShow.Checked = True
            tbMinWidth.Text = 100
            tbMaxWidth.Text = 600
            tbName.Text = "KL1"
        Else
            ' Splitting works only because txtBSF_LostFocus drops "/" from the prefix text, so the
            ' prefixes stay in field 0.
            Dim sr1 As List(Of String) = sr.Split("/").ToList
            tbBSF.Text = sr1(0)
            TextBoxMaxLen.Text = sr1(1)
            ' Any nonzero stored flag checks the box; only "0" clears it.
            If CInt(sr1(2)) = 0 Then
                CheckIsNoSize.Checked = False
            Else
                CheckIsNoSize.Checked = True
            End If
            If CInt(sr1(3)) = 0 Then
                cbShow.Checked = False
            Else
                cbShow.Checked = True
            End If
            tbMinWidth.Text = sr1(4)
            tbMaxWidth.Text = sr1(5)
            tbName.Text = sr1(6)
        End If
    End Sub


    Private Sub Load_listzf()

        '窗体图层标注加载
        ListZF.Items.Clear()
        Dim str As String
        If ZFCol IsNot Nothing Then
            For Each str In ZFCol
                ListZF.Items.Add(str)
            Next
        End If
        ' When both layer collections are empty, the shared AllLayerCol is cleared as well, so no
        ' stale layers remain.
        If ZLCol.Count = 0 AndAlso ZFCol.Count = 0 Then
            RevitDwgClass.AllLayerCol.Clear()
        End If
    End Sub

    Private Sub Load_listzl()

        '窗体图层边线加载
        ListZL.Items.Clear()
        Dim str As String
        If ZLCol IsNot Nothing Then
            For Each str In ZLCol
                ListZL.Items.Add(str)
            Next
        End If
        ' Same clean-up as in Load_listzf, so it happens whichever list loads last.
        If ZLCol.Count = 0 AndAlso ZFCol.Count = 0 Then
            RevitDwgClass.AllLayerCol.Clear()
        End If
    End Sub


    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        m_Handler.EventRaise(EnumButtonType.GetZF)
    End Sub

    Private Sub BtnGetZL_Click(sender As Object, e As EventArgs) Handles BtnGetZL.Click
        m_Handler.EventRaise(EnumButtonType.GetZL)
    End Sub

    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        ' SetOk runs before the selection check, so it is called even when nothing is selected.
        AnalogButton.AnalogButton.SetOk()
        If ListZF.SelectedIndex < 0 Then
            Exit Sub
        Else
            m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.delListBox)
        End If
    End Sub

    Private Sub BtnDelLine_Click(sender As Object, e As EventArgs) Handles BtnDelLine.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZL.SelectedIndex < 0 Then
            Exit Sub
        Else
            m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.delListBox)
        End If
    End Sub
    Private Sub BtnDelZfAll_Click(sender As Object, e As EventArgs) Handles BtnDelZfAll.Click
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.delAllListBox)
    End Sub

    Private Sub BtnDelZlAll_Click(sender As Object, e As EventArgs) Handles BtnDelZlAll.Click
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.delAllListBox)
    End Sub


    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        m_Handler.EventRaise(EnumButtonType.SelectChange)
    End Sub


    Private Sub BtnSure_Click(sender As Object, e As EventArgs) Handles BtnSure.Click
        m_Handler.EventRaise(EnumButtonType.comparison)
    End Sub

    ''' <summary>
    ''' Results come back through the four ByRef lists. bn False runs recognition over the whole
    ''' drawing (ChangleZD) and bn True only inside PickedBox. CInt on the text boxes throws on
    ''' non-numeric text, and Change's Catch reports it.
    ''' </summary>
    Private Sub GirderChangleHs(ByVal bn As Boolean, ByRef linelastcol As List(Of Girder), ByRef noSizeLineCol As List(Of Girder), ByRef arcLastCol As List(Of ArcGirder), ByRef noSizeArcCol As List(Of ArcGirder))
        mReFailList = New List(Of InspectClass)
        Dim GridSortInfo As Dictionary(Of String, String()) = GetGriderSortInfo()

        Dim cwComGirderClass As New ComGirderClass
        cwComGirderClass.Init(ZFCol, ZLCol, Nothing, AllLayerCol)
        cwComGirderClass.SetCol(CInt(TextBoxMaxLen.Text), CInt(tbMinWidth.Text), CInt(tbMaxWidth.Text), CheckIsNoSize.Checked, GridSortInfo, "次梁", mReFailList, tbName.Text)
        If bn = False Then
            cwComGirderClass.ChangleZD()
        Else
            cwComGirderClass.PickBoxChange(PickedBox)
        End If
        ' Straight lines and arcs are returned separately, each split into beams with a recognised
        ' size and beams without one.
        Dim girderRecognitionData As ComGirderChangeClass.GirderRecognitionDataClass = cwComGirderClass.ComGirder()
        linelastcol = girderRecognitionData.lineCol
        noSizeLineCol = girderRecognitionData.noLinecol
        arcLastCol = girderRecognitionData.arcCol
        noSizeArcCol = girderRecognitionData.noArcCol
    End Sub

    ''' <summary>
    ''' Builds Revit beams from the recognised lists, keeps the failed elements in mDataCol, and
    ''' fills GirderDataList and GirderGroupIdDic for support analysis.
    ''' </summary>
    Private Function GirderChange(ByVal linelastcol As List(Of Girder), ByVal noSizeLineCol As List(Of Girder), ByVal arcLastCol As List(Of ArcGirder), ByVal noSizeArcCol As List(Of ArcGirder)) As List(Of Autodesk.Revit.DB.Element)
        Dim cwGirderC As New GirderChangleClass
        cwGirderC.minWidth = tbMinWidth.Text
        cwGirderC.maxWidth = tbMaxWidth.Text
        cwGirderC.mReFailList = mReFailList
        ' A SelectedIndex of 1 or more takes the level one position earlier (index 2 gives
        ' LevelList(1)); index 0 uses LevelList(0).
        If cbLevel.SelectedIndex - 1 >= 0 Then
            cwGirderC.UsedLevel = LevelList(cbLevel.SelectedIndex - 1)
        Else
            cwGirderC.UsedLevel = LevelList(cbLevel.SelectedIndex)
        End If
        Dim GirderSortInfo As Dictionary(Of String, String()) = GetGriderSortInfo()

        Dim mDataList As List(Of Autodesk.Revit.DB.Element) = cwGirderC.ChangleGirder(linelastcol, noSizeLineCol, arcLastCol, noSizeArcCol, CheckIsNoSize.Checked, GirderSortInfo)
        mDataCol = cwGirderC.GetComponentFailEle()
        cwGirderC.GetComponentGirderIds(GirderDataList, GirderGroupIdDic)
        Return mDataList
    End Function

    ''' <summary>
    ''' Only "框架梁" gets the user's prefixes, split on ASCII comma, full-width comma or "、"; for
    ''' example "KL，LL、L" gives {"KL","LL","L"}. The other three keys all share one array holding a
    ''' single empty string.
    ''' </summary>
    Private Function GetGriderSortInfo() As Dictionary(Of String, String())
        Dim GirderSortInfo As New Dictionary(Of String, String())
        Dim skre As String() = tbBSF.Text.Split(","c, "，"c, "、"c)
        ' Split returns an array even for empty text, so this key is always added.
        If skre IsNot Nothing Then
            GirderSortInfo.Add("框架梁", skre)
        End If
        skre = {""}
        If skre IsNot Nothing Then
            GirderSortInfo.Add("连梁", skre)
        End If
        If skre IsNot Nothing Then
            GirderSortInfo.Add("次梁", skre)
        End If
        If skre IsNot Nothing Then
            GirderSortInfo.Add("独立梁", skre)
        End If
        Return GirderSortInfo
    End Function

    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBoxMaxLen.Leave
        ' Invalid maximum-length input goes back to the default of 1000.
        If InputTextDecideClass.FloatNumberMatch(TextBoxMaxLen.Text, 999, False, True) = False Then
            TextBoxMaxLen.Text = 1000
        End If
    End Sub

    Private Sub GirderForm_FormClosed(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' The settings are cached before the busy check, so strs is up to date even when the close
        ' is cancelled.
        CacheUIDataToSql()
        ' A close that arrives while a handler event is still running is cancelled, and the form
        ' stays open.
        If m_Handler.IsEventRun() Then
            e.Cancel = True
            Exit Sub
        End If
        ' With this form as target, event 3 is raised; ChangeModel handles 3 by saving strs, and
        ' the window-close event follows.
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
        m_Handler.EventRaise(EnumButtonType.WindowClose)
    End Sub
    ''' <summary>
    ''' Builds strs in the same field order InitializeData splits: prefixes, max length, two 0/1
    ''' flags, min width, max width, name.
    ''' </summary>
    Private Sub CacheUIDataToSql()
        strs = tbBSF.Text
        strs = strs + "/" + TextBoxMaxLen.Text
        If CheckIsNoSize.Checked = True Then
            strs = strs + "/" + "1"
        Else
            strs = strs + "/" + "0"
        End If
        If cbShow.Checked = True Then
            strs = strs + "/" + "1"
        Else
            strs = strs + "/" + "0"
        End If

        strs = strs + "/" + tbMinWidth.Text
        strs = strs + "/" + tbMaxWidth.Text
        strs = strs + "/" + tbName.Text
    End Sub
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        ' Conversion needs at least one layer in ListZL; otherwise the user is told and False is
        ' returned.
        If ListZL.Items.Count = 0 Then
            MsgBox("请先提取边线图层。", MsgBoxStyle.Information, "提示")
            Return False
        Else
            Change(False)
            Return True
        End If
    End Function


    ''' <summary>
    ''' After reloading the layer lists, raises event 4 (open the beam table) when the table was
    ''' requested, otherwise event 2, which ChangeModel passes to LayerVisibleAndTagCreate.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        Load_listzl()
        If IsOpenTable Then
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(4)
        Else
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(2)
        End If
    End Sub
    ''' <summary>
    ''' Runs the whole conversion: recognition, creation, column joining, tagging, then reports the
    ''' count and time. bn True means a picked region, and the result then goes to the status prompt
    ''' instead of a dialog.
    ''' </summary>
    Public Sub Change(ByVal bn As Boolean)
        Dim UsedLevel As Autodesk.Revit.DB.Level = LevelList(cbLevel.SelectedIndex)
        Dim createdNum As Integer = 0
        Dim lineCol As New List(Of Girder)
        Dim noLineCol As New List(Of Girder)
        Dim arcCol As New List(Of ArcGirder)
        Dim noArcCol As New List(Of ArcGirder)
        Dim a As DateTime = Now

        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("正在进行梁转化")
        ' One Transaction object is started three times; each use ends with RollBack or Commit
        ' before the next Start.
        Dim tx As New Autodesk.Revit.DB.Transaction(m_doc, "Import CAD")

        Try
            tx.Start()
            m_doc.ActiveView.EnableRevealHiddenMode()
            ' Recognition runs inside a transaction that the Finally always rolls back, so
            ' document changes made while recognising (such as reveal-hidden mode) are discarded,
            ' while the in-memory beam lists stay filled.
            GirderChangleHs(bn, lineCol, noLineCol, arcCol, noArcCol)

        Catch ex As Exception
            Autodesk.Revit.UI.TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
        Finally
            tx.RollBack()
        End Try

        '---- 开始转化
        Try
            ' Creation commits in Finally even after an exception, so beams created before a
            ' failure are kept; succeedElemList then keeps its previous contents.
            tx.Start()
            succeedElemList = GirderChange(lineCol, noLineCol, arcCol, noArcCol)
            createdNum = succeedElemList.Count
        Catch ex As Exception
            Me.Focus()
            Autodesk.Revit.UI.TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
        Finally
            tx.Commit()
        End Try
        If succeedElemList.Count > 0 Then
            ' Post-processing runs only when at least one beam was created. Errors in this block
            ' are reported, the temporary view is removed and the transaction still commits.
            Dim V3D As Autodesk.Revit.DB.View3D = RevitLibIxreVik.RevitClass.Create3DView(m_doc, "临时三维视图")
            Try
                tx.Start()
                RevitCPUClass.SetModelAnalysis(succeedElemList)
                ' Both calls get the new beams, the temporary 3D view and the same 0.164042
                ' tolerance used for columns; bn is passed on to the intersect-deletion step.
                RevitCPUClass.DeleteInstanceByIntersectsToCurve(m_doc, succeedElemList, V3D, 0.164042, bn)
                BeamToColumn(V3D, succeedElemList)
                RevitCPUClass.UnjoinAllGeometry(m_doc, succeedElemList, V3D)
                m_doc.Delete(V3D.Id)
            Catch ex As Exception
                Autodesk.Revit.UI.TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
                If V3D IsNot Nothing AndAlso V3D.IsValidObject Then
                    m_doc.Delete(V3D.Id)
                End If
            Finally
                tx.Commit()
            End Try

        End If
        ' Tags and visibility are updated with code 3 even when no beam was created.
        LayerVisibleAndTagCreate(3, cbShow.Checked, False, New List(Of String) From {"梁"}, succeedElemList)
        MarqueeProgress.close()
        Dim b As DateTime = Now
        Dim subT As TimeSpan = b.Subtract(a)
        ' A full-drawing run shows a dialog such as "成功识别12个梁" with hours, minutes and seconds,
        ' and may open InspectForm; a picked-region run only sets the status prompt.
        If bn = False Then
            Me.Focus()
            Autodesk.Revit.UI.TaskDialog.Show("提示", "成功识别" + createdNum.ToString + "个梁" + vbCrLf + "时间：" & subT.Hours & "时" & subT.Minutes & "分" & subT.Seconds & "秒")
            ' With no recognition failures there is nothing to inspect, so the method ends here.
            If mReFailList Is Nothing = True OrElse mReFailList.Count = 0 Then
                Exit Sub
            End If

            Dim form1 As Form = Application.OpenForms("InspectForm")
            ' An open InspectForm is brought forward instead of opening a second one.
            If form1 Is Nothing OrElse form1.IsDisposed = True Then        ''防止重复点击出界面
                Dim dy As New InspectForm
                dy.Init(mReFailList, "梁")

                ' The inspection window is shown only when Init found errors, owned by the main
                ' window of the current process.
                If dy.IsExistErr = True Then
                    m_RevitHandler.mIObj = dy
                    Dim h As IntPtr = Process.GetCurrentProcess().MainWindowHandle
                    dy.Show(Control.FromHandle(h))

                End If
            Else
                form1.Activate()
                form1.WindowState = FormWindowState.Normal
            End If
            AnalogButton.AnalogButton.SetOk()
        Else
            m_Handler.statusPrompt = "成功识别" + createdNum.ToString + "个梁，时间：" & subT.Hours & "时" & subT.Minutes & "分" & subT.Seconds & "秒"
        End If

    End Sub

    ''' <summary>
    ''' For each piece of each recognised beam, finds which new beams touch it and stores three
    ''' comma-joined id lists as parameters: the spliced pieces, the supports and the deleted
    ''' supports.
    ''' </summary>
    Private Sub SaveSupportInfo(ByVal V3D As Autodesk.Revit.DB.View3D)
        ' Ids are first renumbered to match list positions (0, 1, 2…).
        For Index As Integer = 0 To GirderDataList.Count - 1 Step 1
            Dim girderInfo As GirderDataClass = GirderDataList(Index)
            girderInfo.id = Index
        Next
        For Each girderInfo As GirderDataClass In GirderDataList
            Dim GirderIdList As List(Of Integer) = girderInfo.GirderIdList
            Dim eroListEle As New List(Of Autodesk.Revit.DB.Element)
            Dim SplicingGirderIdList As New List(Of Autodesk.Revit.DB.ElementId)
            For Each eroId As Integer In GirderIdList
                eroListEle.Add(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(eroId)))
                SplicingGirderIdList.Add(New Autodesk.Revit.DB.ElementId(eroId))
            Next
            For Each eroId As Integer In GirderIdList
                Dim ErOEle As Autodesk.Revit.DB.Element = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(eroId))
                Dim bounding As Autodesk.Revit.DB.BoundingBoxXYZ = ErOEle.BoundingBox(V3D)
                ' The piece's box grows by 0.164042 in X and Y only; Z is left as it is.
                Dim offset As New Autodesk.Revit.DB.XYZ(0.164042, 0.164042, 0.164042)
                bounding.Min = New Autodesk.Revit.DB.XYZ(bounding.Min.X - offset.X, bounding.Min.Y - offset.Y, bounding.Min.Z)
                bounding.Max = New Autodesk.Revit.DB.XYZ(bounding.Max.X + offset.X, bounding.Max.Y + offset.Y, bounding.Max.Z)
                Dim filter As New Autodesk.Revit.DB.BoundingBoxIntersectsFilter(New Autodesk.Revit.DB.Outline(bounding.Min, bounding.Max))
                Dim filter1 As New Autodesk.Revit.DB.BoundingBoxIsInsideFilter(New Autodesk.Revit.DB.Outline(bounding.Min, bounding.Max))
                ' An element counts as a neighbour when its box either crosses or lies inside the
                ' grown box.
                Dim filter2 As New Autodesk.Revit.DB.LogicalOrFilter(filter, filter1)
                Dim idlist As New List(Of Autodesk.Revit.DB.ElementId)
                For Each ele As Autodesk.Revit.DB.Element In succeedElemList
                    idlist.Add(ele.Id)
                Next
                ' Only the elements created in this run are searched, and the beam's own spliced
                ' pieces are left out.
                Dim veList As List(Of Autodesk.Revit.DB.Element) = (New Autodesk.Revit.DB.FilteredElementCollector(m_doc, idlist)).WherePasses(filter2).Excluding(SplicingGirderIdList).ToList()
                Dim VeidList As New List(Of Integer)
                For Each ele As Autodesk.Revit.DB.Element In veList
                    VeidList.Add(ele.Id.IntegerValue)
                Next
                Dim supportId As New List(Of Integer)
                Dim DeletesupportId As New List(Of Integer)
                ' The Dictionary indexer throws when this piece has no entry in
                ' GirderSupportIdDic.
                Dim seSupportId As List(Of Integer) = girderInfo.GirderSupportIdDic(eroId)
                Dim selGroupId As New List(Of Integer)
                For Each gId As Integer In seSupportId
                    Dim selgIdList As New List(Of Integer)
                    If GirderGroupIdDic.TryGetValue(gId, selgIdList) = False Then
                        Continue For
                    End If
                    selGroupId.AddRange(selgIdList)
                Next

                ' Neighbours that belong to a support group become supports and are removed from
                ' VeidList; whatever remains there becomes a deleted support.
                For Each gId As Integer In selGroupId

                    If VeidList.Contains(gId) = False Then
                        Continue For
                    End If
                    VeidList.Remove(gId)
                    supportId.Add(gId)
                Next
                ' Supports already known for this piece are appended after the ones found
                ' geometrically.
                supportId.AddRange(girderInfo.SupportIdDic(eroId))
                DeletesupportId.AddRange(VeidList)

                '保存该梁的支座
                Dim supportIdStr As String = ""
                ' Joins with commas and no trailing comma: {5, 9} gives "5,9", and an empty list
                ' gives "".
                For Index As Integer = 0 To supportId.Count - 1 Step 1
                    If Index = supportId.Count - 1 Then
                        supportIdStr = supportIdStr + supportId.Item(Index).ToString
                    Else
                        supportIdStr = supportIdStr + supportId.Item(Index).ToString + ","
                    End If
                Next
                '保存该梁的删除支座
                Dim DeleteSupportIdStr As String = ""
                For Index As Integer = 0 To DeletesupportId.Count - 1 Step 1
                    If Index = DeletesupportId.Count - 1 Then
                        DeleteSupportIdStr = DeleteSupportIdStr + DeletesupportId.Item(Index).ToString
                    Else
                        DeleteSupportIdStr = DeleteSupportIdStr + DeletesupportId.Item(Index).ToString + ","
                    End If
                Next
                '保存该梁的拼接梁
                Dim SplicingGirderIdStr As String = ""
                For Index As Integer = 0 To SplicingGirderIdList.Count - 1 Step 1
                    If Index = SplicingGirderIdList.Count - 1 Then
                        SplicingGirderIdStr = SplicingGirderIdStr + SplicingGirderIdList.Item(Index).ToString
                    Else
                        SplicingGirderIdStr = SplicingGirderIdStr + SplicingGirderIdList.Item(Index).ToString + ","
                    End If
                Next
                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(ErOEle, "拼接梁", SplicingGirderIdStr, m_doc)
                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(ErOEle, "删除支座", DeleteSupportIdStr, m_doc)
                RevitLibIxreVik.RevitDBOClass.SetPropertyValue(ErOEle, "梁支座", supportIdStr, m_doc)
            Next
        Next
    End Sub

    Public Sub PickBoxChange(pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' Boxes whose corner distance is under 1 are ignored, so a click without a drag does not
        ' start a conversion.
        If CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
            Exit Sub
        End If
        PickedBox = pickBox
        If ListZL.Items.Count = 0 Then
            MsgBox("请先提取边线图层。", MsgBoxStyle.Information, "提示")
            Exit Sub
        Else
            Change(True)
        End If
    End Sub
    ''' <summary>
    ''' Picking a single point does nothing in this form.
    ''' </summary>
    Public Sub PickPointChange(pickPoint As Autodesk.Revit.DB.XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click, Label1.Click
        m_Handler.SetingClick(Me, SplitZong)
    End Sub

    ''' <summary>
    ''' Value 3 saves strs under "梁转化设置" in its own transaction and rolls back on error; 4 opens the
    ''' beam-table form; any other value goes to LayerVisibleAndTagCreate with the show-checkbox
    ''' state.
    ''' </summary>
    Public Sub ChangeModel(ByVal obj As Object) Implements IModelChangeUpdata.ChangeModel
        If CInt(obj) = 3 Then '更新I参数
            Dim tx As New Autodesk.Revit.DB.Transaction(m_doc, "保存数据")
            Try
                tx.Start()
                DataSaveClass.SetPropertyValue("梁转化设置", strs)
                tx.Commit()
            Catch ex As Exception
                tx.RollBack()
                MsgBox(ex.StackTrace() + ex.Message)
            End Try
        ElseIf CInt(obj) = 4 Then
            OpenTable()
        Else
            LayerVisibleAndTagCreate(CInt(obj), cbShow.Checked, False, New List(Of String) From {"梁"}, succeedElemList)
        End If
    End Sub

    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        ' Toggling the show option raises event 2, which reaches ChangeModel's last branch to
        ' refresh tag visibility.
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub

    Private Sub BeamToColumn(ByVal V3D As Autodesk.Revit.DB.View3D, ByVal ElemList As List(Of Autodesk.Revit.DB.Element))
        If V3D Is Nothing Then Exit Sub
        ' Reveal-hidden mode is enabled only while the columns are collected and is undone by the
        ' rollback; the collected list stays usable after that.
        Dim tx As New Autodesk.Revit.DB.SubTransaction(m_doc)
        tx.Start()
        m_doc.ActiveView.EnableRevealHiddenMode()
        ' Both structural columns and ordinary columns visible in the active view are gathered
        ' into one list.
        Dim colList As List(Of Autodesk.Revit.DB.Element) = (New Autodesk.Revit.DB.FilteredElementCollector(m_doc, m_doc.ActiveView.Id)).OfClass(GetType(Autodesk.Revit.DB.FamilyInstance)).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_StructuralColumns).ToList

        Dim stcolList As List(Of Autodesk.Revit.DB.Element) = (New Autodesk.Revit.DB.FilteredElementCollector(m_doc, m_doc.ActiveView.Id)).OfClass(GetType(Autodesk.Revit.DB.FamilyInstance)).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_Columns).ToList

        colList.AddRange(stcolList)
        tx.RollBack()
        For Each ele As Autodesk.Revit.DB.Element In colList
            ' For each column, the new beams meeting it within the 0.164042 tolerance are found,
            ' then joined to that column.
            Dim beams As List(Of IList(Of Autodesk.Revit.DB.Element)) = RevitCPUClass.GetBeamsOrWall(m_doc, ele, ElemList, V3D, 0.164042, "Beam")

            RevitCPUClass.BeamOrWallToColumn(m_doc, beams, ele, 0.164042)
        Next
    End Sub

    ''' <summary>
    ''' Invalid minimum width resets to 100; a value above the current maximum is rejected, cleared
    ''' and refocused.
    ''' </summary>
    Private Sub tbMinWidh_Leave(sender As Object, e As EventArgs) Handles tbMinWidth.Leave
        Dim tb As TextBox = TryCast(sender, TextBox)
        If InputTextDecideClass.FloatNumberMatch(tb.Text, 999, False, True) = False Then
            tb.Text = "100"
        Else
            ' CDbl on tbMaxWidth throws if that box is empty.
            If CDbl(tb.Text) > CDbl(tbMaxWidth.Text) Then
                MsgBox("不可大于最大宽度，请重新输入", MsgBoxStyle.Information, "错误信息")
                tb.Text = Nothing
                tb.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Invalid maximum width resets to 600; a value below the current minimum is rejected, cleared
    ''' and refocused.
    ''' </summary>
    Private Sub tbManWidh_Leave(sender As Object, e As EventArgs) Handles tbMaxWidth.Leave
        Dim tb As TextBox = TryCast(sender, TextBox)
        If InputTextDecideClass.FloatNumberMatch(tb.Text, 999, False, True) = False Then
            tb.Text = "600"
            tb.Focus()
        Else
            If CDbl(tb.Text) < CDbl(tbMinWidth.Text) Then
                MsgBox("不可小于最小宽度，请重新输入", MsgBoxStyle.Information, "错误信息")
                tb.Text = Nothing
                tb.Focus()
            End If
        End If
    End Sub

    Private Sub comparisonBtn_Click(sender As Object, e As EventArgs)
        m_Handler.EventRaise(EnumButtonType.comparison)
    End Sub

    Private Sub TextBoxMaxLen_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxMaxLen.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.JustDouble)
    End Sub

    Private Sub tbMinWidth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbMinWidth.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.Calculation)
    End Sub

    Private Sub tbMaxWidth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbMaxWidth.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.Calculation)
    End Sub

    ''' <summary>
    ''' 梁转化完，调到梁表转化的窗体
    ''' </summary>
    Private Sub btnGriderTable_Click(sender As Object, e As EventArgs) Handles btnTable.Click
        AnalogButton.AnalogButton.SetOk()
        AnalogButton.AnalogButton.SetOk()
        ' The form is hidden and the shared layer collections are cached under "梁" so SetCache can
        ' restore them later.
        Me.Visible = False
        Cache.SaveCacheData("梁", RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol, RevitDwgClass.CADGroupCol)
        m_RevitHandler.mIObj = Me
        ' The flag makes the next FormReLoad raise event 4 again; OpenTable clears it.
        IsOpenTable = True
        m_RevitHandler.EventRaise(4)
    End Sub

    ''' <summary>
    ''' Makes the selected DWG visible, clears the shared layer collections, and opens
    ''' TableChangeForm with BeamForm set to this form so it can come back through SetCache.
    ''' </summary>
    Public Sub OpenTable()
        ''设置为当前不为打开表的窗体
        IsOpenTable = False
        Dim openGirderTableTx As New Autodesk.Revit.DB.Transaction(m_doc, "visible")
        Try
            openGirderTableTx.Start()
            RevitDwgClass.SetSelectedDwgVisible(True)
        Catch ex As Exception

        Finally
            ' Commit runs even when making the DWG visible fails, because the Catch is empty.
            openGirderTableTx.Commit()
        End Try
        LogTextClass.WriteLogText("梁表转化")
        RevitDwgClass.InitData(commandData)
        Dim TableClass As New TableChangeForm
        RevitDwgClass.ZFCol.Clear()
        RevitDwgClass.ZLCol.Clear()
        RevitDwgClass.AllLayerCol.Clear()
        ' The handler is detached while the type list is rebuilt, so clearing and refilling the
        ' items does not run it; setting SelectedIndex to 0 after reattaching runs it once for
        ' "梁表".
        RemoveHandler TableClass.ComboBoxLX.SelectedIndexChanged, AddressOf TableClass.ComboBoxLX_SelectedIndexChanged
        TableClass.ComboBoxLX.Items.Clear()
        TableClass.ComboBoxLX.Items.Add("梁表")
        TableClass.ComboBoxLX.Items.Add("柱表")
        TableClass.ComboBoxLX.Items.Add("门窗洞表")
        AddHandler TableClass.ComboBoxLX.SelectedIndexChanged, AddressOf TableClass.ComboBoxLX_SelectedIndexChanged
        TableClass.ComboBoxLX.SelectedIndex = 0
        TableClass.btnCopy.Visible = False
        TableClass.Text = "梁表转化"
        TableClass.BeamForm = Me
        Dim h As IntPtr = Process.GetCurrentProcess().MainWindowHandle

        m_Handler.m_FormType = FormType.TableChange
        m_Handler.m_Form = TableClass
        TableClass.Show(Control.FromHandle(h))
    End Sub

    ''' <summary>
    ''' Counterpart of OpenTable: restores the collections cached under "梁", rebinds them through
    ''' Init, refreshes tags with code 2 and makes this form the handler's current form again.
    ''' </summary>
    Public Sub SetCache()
        LogTextClass.WriteLogText("梁转化")
        RevitDwgClass.InitData(commandData)
        Cache.SetCacheData("梁")
        Init(RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.AllLayerCol)
        LayerVisibleAndTagCreate(2, cbShow.Checked, False, New List(Of String) From {"梁"}, succeedElemList)

        Visible = True

        m_Handler.m_FormType = FormType.ModelChange
        m_Handler.m_Form = Me
    End Sub

    Private Sub txtBSF_LostFocus(sender As Object, e As EventArgs) Handles tbBSF.LostFocus
        ' Accepts ",", "，", "、", "/" and "\" as separators and rejoins the non-blank parts with
        ' ASCII commas; for example "KL，LL、、L" becomes "KL,LL,L". Blank input goes back to
        ' "KL,LL,DL,L".
        Dim txt As String() = tbBSF.Text.Split(",", "，", "、", "/", "\")
        Dim si As New List(Of String)
        For i As Integer = 0 To txt.Length - 1 Step 1
            ' Only the blank test trims spaces; the kept entries are stored as typed.
            If txt(i).Trim(" ") = "" Then
                Continue For
            End If
            si.Add(txt(i))
        Next
        If si.Count > 0 Then
            tbBSF.Text = si(0)
            For i As Integer = 1 To si.Count - 1 Step 1
                tbBSF.Text = tbBSF.Text + "," + si(i)
            Next
        Else
            tbBSF.Text = "KL,LL,DL,L"
        End If

    End Sub

    Private Sub tbName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbName.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.Name)
    End Sub

    Private Sub tbName_LostFocus(sender As Object, e As EventArgs) Handles tbName.LostFocus
        ' An empty beam name falls back to "KL1", so the stored settings never hold an empty name
        ' field.
        If String.IsNullOrEmpty(tbName.Text) = True Then
            tbName.Text = "KL1"
        End If
    End Sub
End Class
