' Drives a tabbed wizard for a Revit project's settings: project information, levels, electrical,
' plumbing and ventilation parameters, and component-type keywords. Project information is read
' from and written to properties of a "ProjectInfo" TextNoteType, falling back to the
' ProjectDocument3D's Project3DInfo, whose working copy is mProjSetInfo. Level edits come from a
' LevelTreeControl. On save they are written to Revit levels in one transaction and their sort
' numbers in a second. The constructor snapshots the project document as XML so that closing
' without saving can restore it, and isClose stops the save and close paths from prompting twice.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports AzRevitBase.AzUnitComp
Imports PeltaTia
Imports DevExpress.Utils
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzCommon3D.AzControl
Imports RaldaZa.Common3D
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.Text.RegularExpressions

Public Class ProjectSettingsFrm
    ''' <summary>
    ''' Built in the Load handler only after InitTextNoteType has filled mLevelList and
    ''' mFirstLevelId, because its constructor takes both.
    ''' </summary>
    Private levelTreeContr As LevelTreeControl

    ''' <summary>
    ''' The TextNoteType whose extensible properties hold the project information, the checked level
    ''' ids ("LevelNames") and the start level ("StartLevelId").
    ''' </summary>
    Private textT As Autodesk.Revit.DB.TextNoteType = Nothing
    Private mdoc As Autodesk.Revit.DB.Document
    Private mProjectDocument3D As RaldaZa.Az3D.Base.AzData.ProjectDocument3D
    ''' <summary>
    ''' Records the province name chosen by default when no province was stored.
    ''' </summary>
    Private mInitProvince As String = ""
    ''' <summary>
    ''' While False, the next InitElectAndPlumbAndVenti call fetches the project document again from
    ''' the manager. It is cleared after a bill or quota change is accepted.
    ''' </summary>
    Private mIsInitElectAndPlumbAndVenti As Boolean = False
    ''' <summary>
    ''' Level ids passed to the level tree. They come from Revit floors, or from the stored
    ''' "LevelNames" list when there are none.
    ''' </summary>
    Private mLevelList As List(Of Integer) = Nothing
    ''' <summary>
    ''' An Integer assigned Nothing is 0, so 0 here means "no first level found".
    ''' </summary>
    Private mFirstLevelId As Integer = Nothing

    Private _AzSysDataDBOperationClass As RaldaZa.Az3D.Base.AzSysDataDBOperationClass
    ''' <summary>
    ''' XML snapshot of the project document. FormClosing reloads it when the user declines to save.
    ''' </summary>
    Private mXmlDoc As Xml.XmlDocument
    ''' <summary>
    ''' Working copy of the project settings: loaded in the constructor, filled from the controls by
    ''' SavaProjectSet, and pushed back into the project document with LoadData.
    ''' </summary>
    Private mProjSetInfo As New RaldaZa.Az3D.Base.Project3DInfo


    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="doc"></param>
    Public Sub New(ByVal doc As Autodesk.Revit.DB.Document)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        PubModule.m_doc = doc
        ' The shared document is assigned before this line because every later call reads it.
        Me.mProjectDocument3D = AZCommInit.CommInit.ProjectDocment3DManager
        ' Taken before any control can change the document, so it is the restore point for closing
        ' without saving.
        mXmlDoc = Me.mProjectDocument3D.ExportToXml

        If Not mProjectDocument3D.ProjectInfo Is Nothing Then
            ' LoadData returns the filled Project3DInfo, which replaces the empty instance created
            ' with the field.
            Me.mProjSetInfo = Me.mProjSetInfo.LoadData(Me.mProjectDocument3D.ProjectInfo, Me.mProjectDocument3D.ProjectInfo.BillName, Me.mProjectDocument3D.ProjectInfo.QuotaName)
        End If

        ' Used by LoadProjectSet to query the system database.
        _AzSysDataDBOperationClass = New RaldaZa.Az3D.Base.AzSysDataDBOperationClass(AZCommInit.CommInit.GetSystemDB())
    End Sub




    ''' <summary>
    ''' 加载事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ProjectSettingsFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Must run first: it finds or creates the ProjectInfo type and fills mLevelList and
        ' mFirstLevelId, and the level tree below needs both.
        InitTextNoteType()
        btnUp.Enabled = False
        ' The data source is set before LoadProjectSet, so that its assignment of SelectedValue
        ' can find the stored ventilation value.
        cmbFGThick.DataSource = EnumHelp.EnumToKeyValue(Of VentilationAccept)()
        cmbFGThick.DisplayMember = "Key"
        cmbFGThick.ValueMember = "Value"


        Dim elevation As Double = 0
        ' Skipped when no first level was found (0). In that case the level tree is given
        ' elevation 0.
        If mFirstLevelId <> Nothing Then
            Dim firstLevel As Autodesk.Revit.DB.Level = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(mFirstLevelId))
            If Not firstLevel Is Nothing Then
                elevation = firstLevel.Elevation
            End If
        End If

        levelTreeContr = New LevelTreeControl(m_doc, elevation, mLevelList)
        ' Adding the provinces raises cmbProvince's index change, which fills the bill and quota
        ' lists before the stored names are selected in them.
        LoadProjectSet()
        InitElectAndPlumbAndVenti()
        ElectAndPlumbAndVentiSetInit()
        TypeSet()
        ' Marks the tab that is open at load time with its selected image.
        TagSelectImgKey(Me.tagContSet.SelectedTab.ImageKey)
    End Sub

    ''' <summary>
    ''' 加载其他参数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadElectAndPlumbAndVentiSet()
        ' Runs whenever a non-project tab is opened and before saving. It compares the bill, quota
        ' and ventilation choices with the stored ones. Province alone is not compared, but it is
        ' stored when any of the three differs.
        If ((Not mProjSetInfo.QuotaName = cmbQuotae.SelectedItem) OrElse (Not mProjSetInfo.BillName = cmbBill.SelectedItem)) OrElse
            (Not mProjSetInfo.VentilAccept = cmbFGThick.SelectedValue) Then
            If MsgBox("使用当前定额时会覆盖通风参数，点击确认覆盖当前通风参数，点击取消恢复原定额配置", MsgBoxStyle.OkCancel, "提示") = MsgBoxResult.Ok Then
                ' OK path: the new choices are stored, pushed into the project document, and the
                ' document is rebuilt so that its ventilation parameters follow the new quota.
                mProjSetInfo.QuotaName = cmbQuotae.SelectedItem
                mProjSetInfo.BillName = cmbBill.SelectedItem
                mProjSetInfo.VentilAccept = CByte(cmbFGThick.SelectedValue)
                mProjSetInfo.Province = cmbProvince.SelectedItem
                mProjectDocument3D.ProjectInfo.LoadData(mProjSetInfo, "", "")
                AZCommInit.CommInit.AnewInitProjectDocment3D()
                ' The settings are loaded again after AnewInitProjectDocment3D, so the rebuilt
                ' state carries the new choices.
                mProjectDocument3D.ProjectInfo.LoadData(mProjSetInfo, "", "")
                ' Clearing the flag makes InitElectAndPlumbAndVenti fetch the manager's document
                ' again. ElectAndPlumbAndVentiSetInit then rebinds the three parameter editors to
                ' it.
                mIsInitElectAndPlumbAndVenti = False
                InitElectAndPlumbAndVenti()
                ElectAndPlumbAndVentiSetInit()
            Else
                ' Cancel path: the combos are put back to the stored values, so the next
                ' comparison finds no difference and does not prompt again.
                cmbQuotae.SelectedItem = mProjSetInfo.QuotaName
                cmbBill.SelectedItem = mProjSetInfo.BillName
                cmbFGThick.SelectedValue = CInt(mProjSetInfo.VentilAccept)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 选项改变事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tagContSet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tagContSet.SelectedIndexChanged
        ' The tab's Name picks the button states. The first tab disables Up and the last disables
        ' Next, which keeps the SelectTab index steps in range.
        Dim selectTagName As String = tagContSet.SelectedTab.Name
        Dim selectPage As TabPage = tagContSet.SelectedTab
        TagSelectImgKey(selectPage.ImageKey)
        Select Case selectTagName
            Case "tabPagProjectSet"
                btnUp.Enabled = False
                btnNext.Enabled = True
            Case "tabPagLevelSet"
                btnUp.Enabled = True
                btnNext.Enabled = True
                levelTreeContr.Dock = System.Windows.Forms.DockStyle.Fill
                ' Docks the shared level tree in this page each time the page is opened.
                selectPage.Controls.Add(levelTreeContr)
                ' Leaving the project tab for any later tab runs the bill and quota check, so a
                ' changed bill or quota is confirmed before its parameters are shown.
                LoadElectAndPlumbAndVentiSet()

            Case "tabPagElectricalAppliances"
                btnUp.Enabled = True
                btnNext.Enabled = True
                LoadElectAndPlumbAndVentiSet()
                InitElectAndPlumbAndVenti()
            Case "tabPagPlumbing"
                btnUp.Enabled = True
                btnNext.Enabled = True
                LoadElectAndPlumbAndVentiSet()
                InitElectAndPlumbAndVenti()
            Case "tabPagVentilation"
                btnUp.Enabled = True
                btnNext.Enabled = True
                LoadElectAndPlumbAndVentiSet()
                InitElectAndPlumbAndVenti()
            Case "tabPagTypeSet"
                btnUp.Enabled = True
                btnNext.Enabled = False
                LoadElectAndPlumbAndVentiSet()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' 选项图片改变
    ''' </summary>
    ''' <param name="selectImgKey"></param>
    ''' <remarks></remarks>
    Private Sub TagSelectImgKey(ByVal selectImgKey As String)
        ' Image keys are read as a base, an optional "_v" selected marker, and a suffix from the
        ' last "_". For example, "proj_1" on the selected tab becomes "proj_v_1", and "proj_v_1"
        ' on any other tab becomes "proj_1".
        Dim tagImgKey As String = ""
        Dim oldTagImgKey As String = ""
        For Each tagPag As TabPage In tagContSet.TabPages

            tagImgKey = tagPag.ImageKey
            If tagImgKey.LastIndexOf("_") > 0 Then
                tagImgKey = tagImgKey.Substring(0, tagImgKey.LastIndexOf("_"))
                ' The suffix keeps its leading "_".
                oldTagImgKey = tagPag.ImageKey.Substring(tagPag.ImageKey.LastIndexOf("_"))
            End If
        
            ' selectImgKey is the selected tab's key read before this loop changes it, so the
            ' comparison matches that tab.
            If tagPag.ImageKey = selectImgKey Then
                tagPag.ImageKey = tagImgKey & "_v" & oldTagImgKey
            Else
                tagPag.ImageKey = tagImgKey.Replace("_v", "") & oldTagImgKey
            End If
        Next
    End Sub

    ''' <summary>
    ''' 下一个
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' The button is disabled on the last tab, so the index does not pass the end.
        tagContSet.SelectTab(tagContSet.SelectedIndex + 1)
    End Sub

    ''' <summary>
    ''' 上一个
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click


        ' The button is disabled on the first tab, so the index does not go below 0.
        tagContSet.SelectTab(tagContSet.SelectedIndex - 1)
    End Sub


    ''' <summary>
    ''' 保存设置
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Stays -1 when the level tree reports no change. That value is then what SavaProjectSet
        ' receives as the first level id.
        Dim firstLevelId As Integer = -1
        ' Settles any pending bill or quota change before the rest is saved.
        LoadElectAndPlumbAndVentiSet()
        Dim levelIdsStr As String = ""
        Dim levelNewIdsStr As String = ""
        Dim isChangeLevelInfo As Boolean = levelTreeContr.IsChangeLevelInfo
        Dim isBuildingName As Boolean = levelTreeContr.IsBuildingName
        If isChangeLevelInfo Then

            ' Maps each level to the sort number stored on it, or to "" for levels that are not
            ' checked. Filled in the first transaction and written in the second.
            Dim dicTreeNodeIdAndLevelId As New Dictionary(Of ElementId, String)
            Dim transstatus As TransactionStatus = TransactionStatus.Committed

            Using tran As New Transaction(m_doc, "操作标高")
                tran.Start()

                Dim firstBottomElevation As Double = levelTreeContr.GetFirstBottomElevation
                Dim treeNodelist As List(Of TreeNode) = levelTreeContr.GetTreeNodeElevationList()
                ' Built from the same tree nodes, so it holds an entry for every checked elevation
                ' looked up at the dictSortNumber access below.
                Dim dicSortNumber As Dictionary(Of Double, Integer) = SetSortNumber()
                Dim nRes As Double = 0

                Dim fec As New FilteredElementCollector(m_doc)
                fec.OfClass(GetType(ViewPlan))
                Dim iviews As IList(Of Element) = fec.ToElements()
                Dim defaultElementid As ElementId
                Dim defaultViewFamilyTypeId As ElementId
                Dim viewindex As Integer = 0
                ' Chooses the view family type for plan views of new levels. The type named "平面视图
                ' 2" is preferred, otherwise the type of the first plan view found.
                For Each v As ViewPlan In iviews
                    Dim drafter As ViewFamilyType = TryCast(m_doc.GetElement(v.GetTypeId()), ViewFamilyType)
                    If drafter Is Nothing Then
                        Continue For
                    End If
                    If viewindex = 0 Then
                        defaultViewFamilyTypeId = drafter.Id
                    End If

                    If drafter.Name = "平面视图 2" Then
                        defaultElementid = drafter.Id
                    End If

                    viewindex = viewindex + 1
                Next
                If defaultElementid Is Nothing Then
                    defaultElementid = defaultViewFamilyTypeId
                End If

                viewindex = 0
                ' Gives each level that already exists a temporary indexed name first. A name the
                ' next loop assigns then does not clash with a name still held by another level in
                ' the list, because Revit level names must be unique.
                For Each ti As TreeNode In treeNodelist
                    If Not String.IsNullOrEmpty(ti.Tag.ToString) Then
                        Dim levelId As New ElementId(CInt(ti.Tag.ToString))
                        Dim curLevel As Level = m_doc.GetElement(levelId)
                        curLevel.Name = String.Format("标高{0}", viewindex)
                        viewindex += 1
                    End If
                Next

                For Each ti As TreeNode In treeNodelist
                    ' A node's text holds the elevation before the first "|" and the name after
                    ' it. For example, "3.6|二层" gives elevText "3.6|", textName "二层" and nRes 3.6.
                    Dim elevText As String = ti.Text.Substring(0, ti.Text.IndexOf("|") + 1)
                    Dim textName As String = ti.Text.Substring(ti.Text.IndexOf("|") + 1)
                    Dim m As Match = Regex.Match(elevText, "-?\d+(\.\d+)?")
                    nRes = CDbl(m.ToString())

                    Dim curLevel As Level

                    ' A node with an empty Tag is a new level. Otherwise the Tag is the id of an
                    ' existing level.
                    If String.IsNullOrEmpty(ti.Tag.ToString) Then
                        ' Metres to feet: 3.6 × 1000 / 304.8 ≈ 11.81 feet. A new plan view is
                        ' created for the new level with the chosen view family type.
                        curLevel = Level.Create(m_doc, nRes * 1000 / 304.8)
                        curLevel.Name = textName
                        Call ViewPlan.Create(m_doc, defaultElementid, curLevel.Id)
                    Else
                        Dim levelId As New ElementId(CInt(ti.Tag.ToString))
                        curLevel = m_doc.GetElement(levelId)
                        ' The elevation is set in feet, with the same conversion as for new
                        ' levels.
                        curLevel.Elevation = nRes * 1000 / 304.8
                        curLevel.Name = textName
                    End If

                    ' The level at the tree's bottom elevation is the first level here. The second
                    ' transaction may replace it with the level whose sort number is 1.
                    If firstBottomElevation = nRes Then
                        firstLevelId = curLevel.Id.IntegerValue
                    End If
                    If ti.Checked Then
                        ' Builds a comma list with a trailing comma, such as "312,318,". When the
                        ' list is read back, the empty piece is skipped.
                        levelIdsStr = levelIdsStr & String.Format("{0},", curLevel.Id)
                        ' The Integer sort number becomes a String in the dictionary. A level
                        ' entered twice would make Add throw.
                        dicTreeNodeIdAndLevelId.Add(curLevel.Id, dicSortNumber(nRes))
                    Else
                        dicTreeNodeIdAndLevelId.Add(curLevel.Id, "")
                    End If
                Next

                Dim levelStatus As TransactionStatus = tran.Commit()

            End Using


            Using trans2 As New Transaction(m_doc, "设置排序")
                trans2.Start()
                Try
                    For Each item As KeyValuePair(Of ElementId, String) In dicTreeNodeIdAndLevelId
                        Dim levelElem As Element = m_doc.GetElement(item.Key)
                        ' Attaches the "LevelDefinition" storage to the level before SortNumber is
                        ' written, so the property exists on the level.
                        Dim expStorList As Entity = RevitLib.RevitDBOClass.GetEntity("LevelDefinition", m_doc, Nothing, "")
                        Dim blRes As Boolean = RevitLib.RevitDBOClass.AddProperty(levelElem, expStorList)
                        RevitLib.RevitDBOClass.SetPropertyValue(levelElem, "SortNumber", item.Value, m_doc)
                        If Not String.IsNullOrEmpty(item.Value.Trim) Then
                            ' Sort number 1 is the lowest checked level at or above the bottom
                            ' elevation. It becomes the stored start level, and the level sort
                            ' dictionary is rebuilt from it.
                            If CDbl(item.Value) = 1 Then
                                firstLevelId = item.Key.IntegerValue
                                AZCommInit.CommInit.BaseProperty.AnewInitAllLevelSortDic(item.Key)
                            End If
                        End If

                    Next
                    ' Both values go onto the ProjectInfo type, where InitTextNoteType reads them
                    ' back when the document has no floor definitions.
                    AZCommInit.CommInit.PropertyOperate.SetPropertyValue(textT, "LevelNames", levelIdsStr)
                    AZCommInit.CommInit.PropertyOperate.SetPropertyValue(textT, "StartLevelId", CStr(firstLevelId))

                    ' transstatus is Committed, so the form closes only when this commit succeeds.
                    ' isClose is set first so that FormClosing does not prompt.
                    If transstatus = trans2.Commit() Then
                        If isClose = False Then
                            isClose = True
                            Me.Close()
                        End If
                    Else
                        MessageBox.Show("设置排序失败", "提示")
                    End If
                Catch ex As Exception
                    MessageBox.Show("设置排序失败", "提示")
                End Try
            End Using

        End If
        ' Runs whether or not levels changed. Close above does not leave this method, so the
        ' settings and type keys below are still saved.
        SavaProjectSet(CStr(firstLevelId), levelIdsStr)
        Dim listZongHeKey As List(Of RaldaZa.Az3D.Base.ClassificationKey) = Me.gcCpt.DataSource
        ' Only keys with a keyword are kept, so rows left blank in the grid are not saved.
        Dim lis3 As List(Of RaldaZa.Az3D.Base.ClassificationKey) = listZongHeKey.Where(Function(x) Not String.IsNullOrWhiteSpace(x.KeyWord)).ToList()

        AZCommInit.CommInit.AzXmlConfig3D().CptTypeMatchKeyList = lis3
        AZCommInit.CommInit.SaveXmlClassificationKeyConvert()

        ' Refreshes the snapshot so that it matches what was just saved.
        mXmlDoc = Me.mProjectDocument3D.ExportToXml

        ' Already True when this handler was called from FormClosing or closed above, which
        ' prevents a second Close.
        If isClose = False Then
            isClose = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' 关闭
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' FormClosing decides whether to save or restore.
        Me.Close()


    End Sub

    ''' <summary>
    ''' 初始工程信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitTextNoteType()

        ' Reuses the first ProjectInfo type if one exists. Otherwise one is created and given the
        ' ProjectInfo properties inside its own transaction.
        Dim textTList As List(Of Element) = AZCommInit.CommInit.PropertyOperate.GetElementType("ProjectInfo")
        If textTList.Count <> 0 Then
            textT = textTList.Item(0)
        Else
            Dim trans As New Transaction(PubModule.m_doc, "创建TextNoteType")
            trans.Start()
            textT = PeltaTia.FamilyClass.GetTextNoteTypeElementType(PubModule.m_doc, "ProjectInfo")
            AZCommInit.CommInit.PropertyOperate.AddProperty(textT, "ProjectInfo")
            trans.Commit()
        End If

        ' Properties stored on the type win. Each empty field then falls back to the value in
        ' mProjSetInfo. The construction-area field has no fallback.
        gcmc.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "Name")
        gcdz.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "Address")
        jsdw.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "ConstructionUnit")
        sjdw.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "DesignOrganization")
        sgdw.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "ConstructionOrganization")
        gclb.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "ProjectCategory")
        bzdw.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "OrganizationUnit")
        dtp1.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "CompileDate")
        bzry.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "OrganizePersonnel")
        bzrzh.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "CertificateNumber")
        jzmj.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "ConstructionArea")
        gzmkd.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "Width")
        kwgd.Text = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "Level")
        If String.IsNullOrEmpty(gcmc.Text) Then
            gcmc.Text = mProjSetInfo.Name
        End If
        If String.IsNullOrEmpty(gcdz.Text) Then
            gcdz.Text = mProjSetInfo.Address
        End If
        If String.IsNullOrEmpty(jsdw.Text) Then
            jsdw.Text = mProjSetInfo.ConstructionUnit
        End If
        If String.IsNullOrEmpty(sjdw.Text) Then
            sjdw.Text = mProjSetInfo.DesignOrganization
        End If
        If String.IsNullOrEmpty(sgdw.Text) Then
            sgdw.Text = mProjSetInfo.ConstructionOrganization
        End If
        If String.IsNullOrEmpty(gclb.Text) Then
            gclb.Text = mProjSetInfo.ProjectCategory
        End If
        If String.IsNullOrEmpty(bzdw.Text) Then
            bzdw.Text = mProjSetInfo.OrganizationUnit
        End If
        If String.IsNullOrEmpty(dtp1.Text) Then
            dtp1.Text = mProjSetInfo.CompileDate
        End If
        If String.IsNullOrEmpty(bzry.Text) Then
            bzry.Text = mProjSetInfo.OrganizePersonnel
        End If
        If String.IsNullOrEmpty(bzrzh.Text) Then
            bzrzh.Text = mProjSetInfo.CertificateNumber
        End If
        If String.IsNullOrEmpty(gzmkd.Text) Then
            gzmkd.Text = mProjSetInfo.Width
        End If
        If String.IsNullOrEmpty(kwgd.Text) Then
            kwgd.Text = mProjSetInfo.Level
        End If

        ' These two always come from mProjSetInfo, not from the type.
        Me.hvacParamEdit.ComboBoxEdit1.Text = mProjSetInfo.TuyereCalculation
        Me.cmbDecimal.SelectedItem = mProjSetInfo.DecimalPlaces.ToString

        ' Revit floor definitions give the level ids. The floor numbered 1 becomes the first
        ' level.
        Dim floorList As List(Of RevitLib.FloorDefinition) = RevitLib.RevitDBOClass.GetRevitFloor(PubModule.m_doc)

        If mLevelList Is Nothing Then
            mLevelList = New List(Of Integer)
        End If
        For Each nfloor As RevitLib.FloorDefinition In floorList
            If nfloor.Number = 1 Then
                mFirstLevelId = nfloor.mElementId.IntegerValue
            End If

            mLevelList.Add(nfloor.mElementId.IntegerValue)
        Next

        ' With no floor definitions, the ids come from the stored comma list instead. For example,
        ' "312,318," yields 312 and 318, and each string is converted to Integer as it is added.
        If mLevelList.Count = 0 Then
            Dim levelListStr As String = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "LevelNames")
            If Not String.IsNullOrEmpty(levelListStr) Then
                Dim levelArray() As String = levelListStr.Split(","c)
                For Each s As String In levelArray
                    If Not String.IsNullOrEmpty(s) Then
                        mLevelList.Add(s)
                    End If
                Next
            End If

            Integer.TryParse(AZCommInit.CommInit.PropertyOperate.GetPropertyValue(textT, "StartLevelId"), mFirstLevelId)
        End If

        Dim fileTitle As String = m_doc.Title.ToString
        ' The document title without ".rvt" is the project name of last resort.
        Dim projectName As String = fileTitle.Replace(".rvt", "")
        If String.IsNullOrEmpty(gcmc.Text.Trim) Then
            gcmc.Text = projectName
        End If

    End Sub

    ''' <summary>
    ''' 保存工程信息
    ''' </summary>
    ''' <param name="firstId">首层标高ID</param>
    ''' <remarks></remarks>
    Private Sub SavaProjectSet(ByVal firstId As String, ByVal levelIdsStr As String)
        mProjSetInfo.Name = gcmc.Text
        mProjSetInfo.Address = gcdz.Text
        mProjSetInfo.ConstructionUnit = jsdw.Text
        mProjSetInfo.DesignOrganization = sjdw.Text
        mProjSetInfo.ConstructionOrganization = sgdw.Text
        mProjSetInfo.ProjectCategory = gclb.Text
        mProjSetInfo.OrganizationUnit = bzdw.Text
        mProjSetInfo.CompileDate = dtp1.Text
        mProjSetInfo.OrganizePersonnel = bzry.Text
        mProjSetInfo.CertificateNumber = bzrzh.Text
        mProjSetInfo.DecimalPlaces = CInt(Me.cmbDecimal.SelectedItem)
        ' SelectedValue is the enum's numeric value. Enum.Parse accepts its text form, and the
        ' parsed value is narrowed to a Byte.
        mProjSetInfo.VentilAccept = CByte([Enum].Parse(GetType(VentilationAccept), CStr(Me.cmbFGThick.SelectedValue)))
        mProjSetInfo.BillName = cmbBill.SelectedItem
        If cmbBill.SelectedItem Is Nothing Then
            mProjSetInfo.BillName = ""
        Else
            mProjSetInfo.BillName = CStr(cmbBill.SelectedItem)
        End If

        ' An empty selection is stored as "", not Nothing.
        If Me.cmbQuotae.SelectedItem Is Nothing Then
            mProjSetInfo.QuotaName = ""
        Else
            mProjSetInfo.QuotaName = CStr(cmbQuotae.SelectedItem)
        End If

        mProjSetInfo.Width = gzmkd.Text
        mProjSetInfo.Level = kwgd.Text
        mProjSetInfo.TuyereCalculation = Me.hvacParamEdit.ComboBoxEdit1.Text

        ' The bill and quota tags of the project document follow the saved names.
        mProjectDocument3D.BillQuotaManager.BillTag = mProjSetInfo.BillName
        mProjectDocument3D.BillQuotaManager.QuotaTag = mProjSetInfo.QuotaName

        mProjectDocument3D.ProjectInfo.LoadData(mProjSetInfo, "", "")

    End Sub

    ''' <summary>
    ''' 加载工程信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadProjectSet()

        Dim aw As DataTable = _AzSysDataDBOperationClass.GetProvinceList("")

        Dim billList As List(Of String) = New List(Of String)
        Dim provinceName As String = ""

        Dim enumValue = EnumHelp.EnumToKeyValue(Of Province)()


        ' Lists each province of the enum except the undefined one and the four names excluded
        ' here.
        For Each provinceItem As System.Collections.Generic.KeyValuePair(Of String, Integer) In enumValue
            If provinceItem.Value = Province.未定义 Then

            Else
                provinceName = provinceItem.Key
                If provinceName = "贵州" OrElse provinceName = "云南" OrElse provinceName = "江苏" _
                    OrElse provinceName = "安徽" Then

                Else

                    cmbProvince.Items.Add(provinceName)
                End If

            End If
        Next

        If String.IsNullOrEmpty(mProjSetInfo.Province) Then
            ' The numeric value of Province.上海 is used as the list index, so the selection lands
            ' on whatever name sits at that position after the exclusions above.
            cmbProvince.SelectedIndex = Province.上海
            mInitProvince = cmbProvince.Text
        Else
            ' Selecting a province raises the index change, which refills the bill and quota
            ' lists. The stored names are then selected in the new lists.
            cmbProvince.SelectedItem = mProjSetInfo.Province
        End If

        Dim billName As String = mProjSetInfo.BillName
        Dim quotaName As String = mProjSetInfo.QuotaName

        cmbFGThick.SelectedValue = CInt(mProjSetInfo.VentilAccept)

        If Not String.IsNullOrEmpty(mProjSetInfo.BillName) Then
            cmbBill.SelectedItem = mProjSetInfo.BillName
        End If

        If Not String.IsNullOrEmpty(mProjSetInfo.QuotaName) Then
            cmbQuotae.SelectedItem = mProjSetInfo.QuotaName
        End If

        ' Repeated without the empty check. An empty stored quota selects the blank quota entry,
        ' which is always present.
        cmbBill.SelectedItem = mProjSetInfo.BillName
        cmbQuotae.SelectedItem = mProjSetInfo.QuotaName
        cmbDecimal.SelectedItem = mProjSetInfo.DecimalPlaces
    End Sub


    Private Sub cmbProvince_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProvince.SelectedIndexChanged
        cmbQuotae.Items.Clear()
        cmbBill.Items.Clear()

        ' Bill files are the .rvt names under ElteNex\清单类型; a name is listed if it contains the
        ' selected province or "贵州".
        Dim billNames As List(Of String) = FileHelpClass.DirectoryAllFileName(AZCommInit.CommInit.SystPath & "ElteNex\清单类型", "rvt", False)

        For Each billName As String In billNames
            If billName.Contains(cmbProvince.SelectedItem.ToString) OrElse billName.Contains("贵州") Then
                cmbBill.Items.Add(billName)
            End If
        Next
        If cmbBill.Items.Count > 0 Then
            cmbBill.SelectedIndex = 0
        End If

        ' Quota files match on the selected province only.
        Dim quotaNames As List(Of String) = FileHelpClass.DirectoryAllFileName(AZCommInit.CommInit.SystPath & "ElteNex\定额类型", "rvt", False)

        For Each quotaName As String In quotaNames
            If quotaName.Contains(cmbProvince.SelectedItem.ToString) Then
                cmbQuotae.Items.Add(quotaName)
            End If
        Next
        ' The blank entry lets no quota be chosen. Because of it the list is never empty, so index
        ' 0 selects the first match, or the blank entry when none match.
        cmbQuotae.Items.Add("")
        If cmbQuotae.Items.Count > 0 Then
            cmbQuotae.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' 设置下拉框内容
    ''' </summary>
    ''' <param name="provinceName"></param>
    ''' <param name="billName"></param>
    ''' <param name="quotaName"></param>
    ''' <remarks></remarks>
    Public Sub SetCmbValue(ByVal provinceName As String, ByVal billName As String, ByVal quotaName As String)
        ' The province is set first because its change refills the bill and quota lists. The bill
        ' and quota names are then looked up in the new lists.
        If Not String.IsNullOrEmpty(provinceName) Then
            cmbProvince.SelectedItem = provinceName
        End If
        If Not String.IsNullOrEmpty(billName) Then
            cmbBill.SelectedItem = billName
        End If
        If Not String.IsNullOrEmpty(quotaName) Then
            cmbQuotae.SelectedItem = quotaName
        End If
    End Sub

    ''' <summary>
    ''' 获取下拉框内容
    ''' </summary>
    ''' <param name="provinceName"></param>
    ''' <param name="billName"></param>
    ''' <param name="quotaName"></param>
    ''' <remarks></remarks>
    Public Sub GetCmbValue(ByRef provinceName As String, ByRef billName As String, ByRef quotaName As String)
        ' Each value is the selected item, or Nothing when no item is selected.
        provinceName = cmbProvince.SelectedItem
        billName = cmbBill.SelectedItem
        quotaName = cmbQuotae.SelectedItem
    End Sub

    Private Sub InitElectAndPlumbAndVenti()
        ' Fetches the manager's current document on the first call and after the flag is cleared.
        ' Later calls keep the cached reference.
        If Not mIsInitElectAndPlumbAndVenti Then
            mProjectDocument3D = Nothing
            mProjectDocument3D = AZCommInit.CommInit.ProjectDocment3DManager
        End If
        mIsInitElectAndPlumbAndVenti = True

    End Sub

    Private Sub ElectAndPlumbAndVentiSetInit()
        ' All three editors are bound to the same CalculateParameter object, so a change made in
        ' one is seen by the others.
        elecParamEdit.DataSource = mProjectDocument3D.CalculateParameter
        elecParamEdit.Refresh()

        plumbingParamEdit.DataSource = mProjectDocument3D.CalculateParameter
        plumbingParamEdit.Refresh()
      
        hvacParamEdit.DataSource = mProjectDocument3D.CalculateParameter
        hvacParamEdit.Refresh()

    End Sub

    Private Sub ElectAndPlumbAndVentiSet()

    End Sub


    ''' <summary>
    ''' 设置排序序号
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SetSortNumber() As Dictionary(Of Double, Integer)
        ' Gives checked levels at or above the bottom elevation numbers 1, 2, 3... going up, and
        ' those below it -1, -2... going down. For example, with bottom 0 and checked levels -6,
        ' -3, 0, 3.6 and 7.2, the result is 0→1, 3.6→2, 7.2→3, -3→-1 and -6→-2.
        Dim bottomElevation As Double = levelTreeContr.GetFirstBottomElevation()

        Dim lstTreeNode As List(Of TreeNode) = levelTreeContr.GetTreeNodeElevationList()

        Dim dicSortNumber As New Dictionary(Of Double, Integer)
        Dim levelList As New List(Of Double)
        Dim orderIndex As Integer
        Dim m As Match

        ' Unchecked nodes get no number. Two checked nodes at the same elevation would make Add
        ' throw.
        For Each ni As TreeNode In lstTreeNode
            If ni.Checked Then
                Dim elevText As String = ni.Text.Substring(0, ni.Text.IndexOf("|") + 1)
                Dim textName As String = ni.Text.Substring(ni.Text.IndexOf("|") + 1)
                m = Regex.Match(elevText, "-?\d+(\.\d+)?")
                Dim nRes As Double = CDbl(m.ToString())
                levelList.Add(nRes)
            End If
        Next

        orderIndex = 1
        For Each lv As Double In levelList.Where(Function(x) x >= bottomElevation).OrderBy(Function(x) x)
            dicSortNumber.Add(lv, orderIndex)
            orderIndex += 1
        Next

        orderIndex = -1
        For Each lv As Double In levelList.Where(Function(x) x < bottomElevation).OrderByDescending(Function(x) x)
            dicSortNumber.Add(lv, orderIndex)
            orderIndex -= 1
        Next

        Return dicSortNumber
    End Function


    ''' <summary>
    ''' Creates or updates the levels from the tree in one sub-transaction and writes their sort
    ''' numbers in a second. It returns the comma list of checked level ids and sets firstLevelId to
    ''' the level at the bottom elevation. A SubTransaction needs a transaction already open on the
    ''' document.
    ''' </summary>
    Private Function SaveLevelSet(Optional ByRef firstLevelId As Integer = -1) As String


        Dim bottomElevation As Double = levelTreeContr.GetFirstBottomElevation()

        Dim lstTreeNode As List(Of TreeNode) = levelTreeContr.GetTreeNodeElevationList()

        Dim dicSortNumber As Dictionary(Of Double, Integer) = SetSortNumber()

        Dim levelIdsStr As String = ""
        Dim defaultElementid As ElementId
        Dim defaultViewFamilyTypeId As ElementId
        Dim fec As New FilteredElementCollector(m_doc)
        fec.OfClass(GetType(ViewPlan))
        Dim iviews As IList(Of Element) = fec.ToElements()
        Dim viewindex As Integer = 0
        For Each v As ViewPlan In iviews
            Dim drafter As ViewFamilyType = TryCast(m_doc.GetElement(v.GetTypeId()), ViewFamilyType)
            If drafter Is Nothing Then
                Continue For
            End If
            If viewindex = 0 Then
                defaultViewFamilyTypeId = drafter.Id
            End If

            If drafter.Name = "平面视图 2" Then
                defaultElementid = drafter.Id
            End If

            viewindex = viewindex + 1
        Next
        If defaultElementid Is Nothing Then
            defaultElementid = defaultViewFamilyTypeId
        End If

        Dim dicNewLevel As New Dictionary(Of Element, String)
        ' The level storage is attached in this first sub-transaction, so it is in place before
        ' SortNumber is written in the next one.
        Dim beforeLevel As SubTransaction = New SubTransaction(m_doc)
        beforeLevel.Start()
        For Each ni As TreeNode In lstTreeNode

            Dim elevText As String = ni.Text.Substring(0, ni.Text.IndexOf("|") + 1)
            Dim textName As String = ni.Text.Substring(ni.Text.IndexOf("|") + 1)
            Dim m As Match = Regex.Match(elevText, "-?\d+(\.\d+)?")
            Dim nRes As Double = CDbl(m.ToString())
            Debug.WriteLine(textName)


            Dim curLevel As Level
            Dim levelId As ElementId
            If String.IsNullOrEmpty(ni.Tag.ToString) Then
                curLevel = Level.Create(m_doc, nRes * 1000 / 304.8)
                curLevel.Name = textName
                Call ViewPlan.Create(m_doc, defaultElementid, curLevel.Id)
            Else
                levelId = New ElementId(CInt(ni.Tag.ToString))
                curLevel = m_doc.GetElement(levelId)
                curLevel.Elevation = nRes * 1000 / 304.8
                curLevel.Name = textName
            End If

            If bottomElevation = nRes Then
                firstLevelId = curLevel.Id.IntegerValue
            End If

            Dim expStorList As Entity = RevitLib.RevitDBOClass.GetEntity("LevelDefinition", m_doc, Nothing, "")
            Dim blRes As Boolean = RevitLib.RevitDBOClass.AddProperty(curLevel, expStorList)
            If ni.Checked Then
                levelIdsStr = levelIdsStr & String.Format("{0},", curLevel.Id)

                dicNewLevel.Add(curLevel, dicSortNumber(nRes))
            Else
                dicNewLevel.Add(curLevel, "")
            End If

        Next
        beforeLevel.Commit()
        Dim afterLevel As SubTransaction = New SubTransaction(m_doc)
        afterLevel.Start()

        For Each p As KeyValuePair(Of Element, String) In dicNewLevel
            RevitLib.RevitDBOClass.SetPropertyValue(p.Key, "SortNumber", p.Value, m_doc)
        Next

        afterLevel.Commit()
        Return levelIdsStr

    End Function

    Private Sub TypeSet()
        ' Builds one grid row per classification item of each specialty, in OrderId order. A saved
        ' key with the same specialty, name and group is reused so that its keyword shows.
        ' Otherwise a blank key is made.
        Dim liConvert As List(Of RaldaZa.Az3D.Base.ClassificationKey) = AZCommInit.CommInit.AzXmlConfig3D().CptTypeMatchKeyList
        Dim listZongHeKey As New List(Of RaldaZa.Az3D.Base.ClassificationKey)
        Dim k2 As RaldaZa.Az3D.Base.ClassificationKey

        For Each item As RaldaZa.Az3D.Base.SpecialtyItem In AZCommInit.CommInit.AzXmlConfig3D().SpecialtysByCptTypeList.OrderBy(Function(x) x.OrderId)

            ' Records each specialty's OrderId for the grid's custom sort. A repeated specialty
            ' name keeps its first OrderId.
            If Not mDicSortCptGroup.ContainsKey(item.Name) Then
                mDicSortCptGroup.Add(item.Name, item.OrderId)
            End If

            For Each k3 As RaldaZa.Az3D.Base.ClassificationItem In item.ClassificationItemList

                k2 = liConvert.FirstOrDefault(Function(x) x.Speciality = item.Name AndAlso x.Name = k3.Name AndAlso x.GroupName = k3.GroupName)
                If k2 Is Nothing Then
                    k2 = New RaldaZa.Az3D.Base.ClassificationKey
                    k2.Speciality = item.Name
                    k2.GroupName = k3.GroupName
                    k2.Name = k3.Name
                    k2.OrderId = 0
                    k2.KeyWord = String.Empty
                End If

                listZongHeKey.Add(k2)
            Next
        Next

        Me.gcCpt.DataSource = listZongHeKey
        ' Shows every group open after binding.
        GridView1.ExpandAllGroups()
    End Sub

    Private Sub SaveTypeSet()
        ' Same filtering as the end of btnSave_Click, reading the list from the grid view instead
        ' of the grid control.
        Dim keyList As List(Of RaldaZa.Az3D.Base.ClassificationKey) = Me.GridView1.DataSource
        Dim lis3 As List(Of RaldaZa.Az3D.Base.ClassificationKey) = keyList.Where(Function(x) Not String.IsNullOrWhiteSpace(x.KeyWord)).ToList()

        AZCommInit.CommInit.AzXmlConfig3D().CptTypeMatchKeyList = lis3
        AZCommInit.CommInit.SaveXmlClassificationKeyConvert()
    End Sub

    Private mDicSortCptGroup As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Groups are sorted by specialty OrderId instead of by text. For example, with A→3 and B→1, B
    ''' sorts before A. If either value is missing or unknown, the default comparison is used.
    ''' </summary>
    Private Sub GridView1_CustomColumnSort(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventArgs) Handles GridView1.CustomColumnSort
        If Not e.Value1 Is Nothing AndAlso Not e.Value2 Is Nothing Then
            If mDicSortCptGroup.ContainsKey(e.Value1.ToString) AndAlso mDicSortCptGroup.ContainsKey(e.Value2.ToString) Then
                e.Result = mDicSortCptGroup(e.Value1.ToString).CompareTo(mDicSortCptGroup(e.Value2.ToString))
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub btnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        GridView1.ExpandAllGroups()
    End Sub

    Private Sub btnUnExpand_Click(sender As Object, e As EventArgs) Handles btnUnExpand.Click
        GridView1.CollapseAllGroups()
    End Sub

    Private Sub txtDecimal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Allows digits, Backspace and "-" only. Every other key is swallowed.
        If Not (Char.IsNumber(e.KeyChar)) AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub cmbBill_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBill.SelectedIndexChanged

    End Sub
    Private Sub btnSave_BackgroundImageLayoutChanged(sender As Object, e As EventArgs) Handles btnSave.BackgroundImageLayoutChanged

    End Sub

    ''' <summary>
    ''' True once a save-and-close or a confirmed close is under way. It keeps FormClosing from
    ''' prompting and the save handler from calling Close again.
    ''' </summary>
    Private isClose As Boolean = False


    Private Sub ProjectSettingsFrm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Yes saves through the save button's handler, with isClose already True so it does not
        ' close again. No reloads the snapshot, which undoes bill, quota and ventilation changes
        ' made while the form was open.
        If isClose = False Then
            If MessageBox.Show("确定要关闭吗？关闭前保存设置吗?", "提示", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                isClose = True
                btnSave_Click(Nothing, Nothing)
            Else
                AZCommInit.CommInit.AnewInitProjectDocment3D(mXmlDoc, False)
            End If
        End If
        Try
            ' Runs on every close, whether or not anything was saved.
            AZCommInit.CommInit.BaseProperty.AnewInitAllLevelSortDic()
        Catch ex As Exception
            MessageBox.Show("初始化标高字典失败", "提示")
        End Try
        mXmlDoc = Nothing
        
    End Sub

    Private OldValue As String = ""

    Private Sub gzmkd_Click(sender As Object, e As EventArgs) Handles gzmkd.Click, gzmkd.Enter
        ' OldValue is shared by both width boxes and is captured when a box is entered or clicked.
        OldValue = gzmkd.Text
    End Sub

    Private Sub kwgd_Click(sender As Object, e As EventArgs) Handles kwgd.Click, kwgd.Enter
        OldValue = kwgd.Text
    End Sub

    Private Sub gzmkd_Leave(sender As Object, e As EventArgs) Handles gzmkd.Leave
        ' Accepts a positive integer with an optional leading "+" and no leading zero: "120" and
        ' "+5" pass, while "0", "012", "1.5" and an empty box fail. On failure the text captured
        ' when the box was last entered or clicked is restored.
        Dim m As Match = Regex.Match(gzmkd.Text, "^(^\+?[1-9][0-9]*$)")
        If m.Success = False Then
            MsgBox("输入格式不对，请输入正整数", MsgBoxStyle.OkOnly, "提示")
            gzmkd.Text = OldValue
        End If
    End Sub

    Private Sub kwgd_Leave(sender As Object, e As EventArgs) Handles kwgd.Leave
        ' Same positive-integer rule as gzmkd_Leave. It restores the shared OldValue, which holds
        ' this box's text when this box was the last one entered or clicked.
        Dim m As Match = Regex.Match(kwgd.Text, "^(^\+?[1-9][0-9]*$)")
        If m.Success = False Then
            MsgBox("输入格式不对，请输入正整数", MsgBoxStyle.OkOnly, "提示")
            kwgd.Text = OldValue
        End If
    End Sub
End Class
