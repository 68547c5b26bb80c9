' Lists the piping and mechanical systems of a Revit document in a grid, lets the user tick and
' edit them, and turns the ticked ones into system nodes in the plumbing and HVAC editors. Both
' constructors call GetPipeSystemList, which builds one PipeSystemModel per system and attaches
' the ids of pipes, ducts and family instances to it by system name. The bound List(Of
' PipeSystemModel) in GridControl1.DataSource is the state every handler reads back and edits.
' PlumSys and HvacSys must be assigned before systems are created or the form closes.
Imports RaldaZa.AzBase3D
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports RaldaZa.AzBase3D.BaseData
Imports Autodesk.Revit.DB

Public Class PickRevitSystem
    Public Property ElecSys As ElecSystemEditor
    Public Property HvacSys As HvacSystemEdit
    Public Property PlumSys As PlumbingSystemEdit
    Dim mDoc As Document
    Dim mUiDoc As Autodesk.Revit.UI.UIDocument
    ''' <summary>
    ''' Receives the analysed list in btnAddAndSet_Click; only the second constructor sets this
    ''' field and mExEvent.
    ''' </summary>
    Dim execEventPickRevitSystem As ExecuteEventnPickRevitSetSystemLoop
    Dim mExEvent As Autodesk.Revit.UI.ExternalEvent
    Public Sub New(ByVal uiDoc As Autodesk.Revit.UI.UIDocument)
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        mDoc = uiDoc.Document
        mUiDoc = uiDoc
        Call GetPipeSystemList()
    End Sub
    Public Sub New(ByVal doc As Document, ByVal exEvent As Autodesk.Revit.UI.ExternalEvent, ByVal eventPickRevitSystem As ExecuteEventnPickRevitSetSystemLoop)
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        execEventPickRevitSystem = eventPickRevitSystem
        mExEvent = exEvent
        mDoc = doc
        Call GetPipeSystemList()
    End Sub

    Private Sub PickRevitSystem_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub GetPipeSystemList()
        Dim collection As New List(Of Element)
        ' System instances, not types: each one becomes a grid row.
        collection.AddRange((New FilteredElementCollector(mDoc)).OfClass(GetType(Plumbing.PipingSystem)).WhereElementIsNotElementType().ToElements)
        collection.AddRange((New FilteredElementCollector(mDoc)).OfClass(GetType(Mechanical.MechanicalSystem)).WhereElementIsNotElementType().ToElements)

        Dim collection2 As New List(Of Element)
        collection2.AddRange((New FilteredElementCollector(mDoc)).OfClass(GetType(Plumbing.Pipe)).WhereElementIsNotElementType.ToElements)
        collection2.AddRange((New FilteredElementCollector(mDoc)).OfClass(GetType(Mechanical.Duct)).WhereElementIsNotElementType.ToElements)
        ' Family instances are included so that fittings and equipment carrying a system name also
        ' add to a row's ElemIds.
        collection2.AddRange((New FilteredElementCollector(mDoc)).OfClass(GetType(FamilyInstance)).WhereElementIsNotElementType.ToElements)
        Dim retSystemList As New List(Of PipeSystemModel)
        Dim pd As PipeSystemModel
        For Each elem In collection
            ' The system's type element supplies the abbreviation used as SystemCategory, the
            ' classification and the type name passed to the model, while the row's Name comes
            ' from the instance.
            Dim elemLevelId = elem.GetTypeId()
            Dim levelEle = mDoc.GetElement(elemLevelId)
            Dim levelName = levelEle.Name
            Dim systemCategory = levelEle.Parameter(BuiltInParameter.RBS_DUCT_PIPE_SYSTEM_ABBREVIATION_PARAM).AsString
            pd = New PipeSystemModel(systemCategory, levelName)
            pd.ClassifyName = levelEle.Parameter(BuiltInParameter.SYSTEM_CLASSIFICATION_PARAM).AsString
            pd.Name = elem.Name
            retSystemList.Add(pd)
        Next

        For Each elem In collection2
                ' The system name value may list several names, e.g. "A,B"; only "A" is matched
                ' against system names. Elements whose name matches no listed system are dropped.
                Dim pp = elem.Parameter(BuiltInParameter.RBS_SYSTEM_NAME_PARAM)
            If Not IsNothing(pp) Then
                If (pp.HasValue) AndAlso (Not String.IsNullOrEmpty(pp.AsString)) Then
                    Dim tempName = pp.AsString
                    If (tempName.IndexOf(",") >= 0) Then
                        tempName = tempName.Split(",")(0)
                    End If
                    ' If two systems share a name, elements always attach to the first one in the
                    ' list.
                    Dim temp_pm = retSystemList.FirstOrDefault(Function(u) u.Name = tempName)
                    If Not IsNothing(temp_pm) Then
                        ' Material comes from the first attached element that has a pipe segment
                        ' value; later elements leave it as is, but every matched element's id is
                        ' still added.
                        If String.IsNullOrEmpty(temp_pm.SectionMaterial) Then
                            Dim sectionParam = elem.Parameter(BuiltInParameter.RBS_PIPE_SEGMENT_PARAM)
                            If Not (IsNothing(sectionParam)) AndAlso (sectionParam.HasValue) AndAlso (Not String.IsNullOrEmpty(sectionParam.AsValueString)) AndAlso
                                (Not temp_pm.SectionMaterial.Contains(sectionParam.AsValueString)) Then
                                temp_pm.SectionMaterial = sectionParam.AsValueString
                            End If

                        End If
                        temp_pm.ElemIds.Add(elem.Id)
                    End If
                End If
            End If
        Next
        ' Binding this list makes it the source that AnalysisSelectSystem and the button handlers
        ' cast back.
        GridControl1.DataSource = retSystemList
    End Sub

    Private Function AnalysisSelectSystem(ByVal isOverwrite As Boolean) As List(Of PipeSystemModel)
        ' The rows edited in the grid are these same objects, so ticks and batch edits are already
        ' in them.
        Dim retSysList = CType(GridControl1.DataSource, List(Of PipeSystemModel))
        ' This lazy query rereads IsSelect each time it is enumerated.
        Dim selectRetSysList = retSysList.Where(Function(u) u.IsSelect)
        Dim categoryList = selectRetSysList.Select(Function(u) u.SystemCategory).Distinct().ToList()
        ' These group nodes stay set across all systems of one category, so only the first system
        ' of a category creates its group. For example, ticked plumbing rows A and B in category
        ' "WS" with overwrite off give one new "WS" group holding both.
        Dim projectSys As AzSystemBase = Nothing
        Dim hvacProjSys As AzSystemBase = Nothing
        For Each cate In categoryList
            Debug.WriteLine(cate)
            For Each sys In selectRetSysList.Where(Function(u) u.SystemCategory = cate)
                Select Case sys.SpecialityCategory
                    Case AzSpecialityCategory.水暖工程
                        If isOverwrite Then
                            ' With overwrite, an existing top-level group whose name equals the
                            ' category is reused instead of creating a duplicate.
                            projectSys = PlumSys.SystemManager.ChildDatas.FirstOrDefault(Function(x) x.Name = cate)
                        End If

                        If IsNothing(projectSys) Then
                            projectSys = New AzSystemBase(PlumSys.SystemManager, cate, 0)
                            PlumSys.SystemManager.AddChildData(projectSys)
                        End If
                        Dim pipesys As PlumbingProjectSystem = Nothing
                        If isOverwrite Then
                            pipesys = CType(projectSys.ChildDatas.FirstOrDefault(Function(x) x.Name = sys.Name), PlumbingProjectSystem)
                        End If
                        If IsNothing(pipesys) Then
                            ' Without overwrite, or when no child of that name exists, a new
                            ' system node is always created, even if one with the same name is
                            ' already there.
                            pipesys = New PlumbingProjectSystem(projectSys.SystemManager, sys.Name, 0)
                        End If
                        pipesys.SpecialityType = sys.SpecialityType
                        pipesys.SystemType = sys.SystemType
                        ' An empty value on the row keeps the node's current material, which
                        ' matters when an existing node is reused.
                        If Not String.IsNullOrEmpty(sys.SectionMaterial) Then
                            pipesys.Material = sys.SectionMaterial
                        End If
                        If Not String.IsNullOrEmpty(sys.JunctionType) Then
                            pipesys.JunctionType = sys.JunctionType
                        End If
                        ' The node's ID is written back onto the row, so the returned list links
                        ' each row to its system node.
                        sys.SystemId = pipesys.ID
                        projectSys.AddChildData(pipesys, True)
                    ' A separate group variable is used so that a category holding both plumbing
                    ' and HVAC rows gets a group in each editor.
                    Case AzSpecialityCategory.通风空调
                        If isOverwrite Then
                            hvacProjSys = Me.HvacSys.SystemManager.ChildDatas.FirstOrDefault(Function(x) x.Name = cate)
                        End If

                        If IsNothing(hvacProjSys) Then
                            hvacProjSys = New AzSystemBase(Me.HvacSys.SystemManager, cate, 0)
                            Me.HvacSys.SystemManager.AddChildData(hvacProjSys)
                        End If
                        Dim hvacsys As HvacProjectSystem = Nothing
                        If (isOverwrite) Then
                            hvacsys = CType(hvacProjSys.ChildDatas.FirstOrDefault(Function(x) x.Name = sys.Name), HvacProjectSystem)
                        End If
                        If IsNothing(hvacsys) Then
                            hvacsys = New HvacProjectSystem(hvacProjSys.SystemManager, sys.Name, 0)
                        End If
                        hvacsys.SpecialityType = sys.SpecialityType
                            hvacsys.SystemType = sys.SystemType
                            If Not String.IsNullOrEmpty(sys.SectionMaterial) Then
                                hvacsys.Material = sys.SectionMaterial
                            End If
                            sys.SystemId = hvacsys.ID
                        hvacProjSys.AddChildData(hvacsys, True)
                End Select
            Next
            ' Resetting here makes the next category look up or create its own groups.
            projectSys = Nothing
            hvacProjSys = Nothing
        Next
        ' All rows are returned, not only the ticked ones; unticked rows keep whatever SystemId
        ' they already had.
        Return retSysList
    End Function
    Private Sub btnNoSelectAll_Click(sender As Object, e As EventArgs) Handles btnNoSelectAll.Click
        Dim retSysList = CType(GridControl1.DataSource, List(Of PipeSystemModel))
        Dim selectRetSysList = retSysList
        For Each sys In selectRetSysList
            sys.IsSelect = False
        Next
        ' The models change in place, so the grid has to be told to repaint the check column.
        GridControl1.RefreshDataSource()
    End Sub

    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        Dim retSysList = CType(GridControl1.DataSource, List(Of PipeSystemModel))
        Dim selectRetSysList = retSysList
        For Each sys In selectRetSysList
            sys.IsSelect = True
        Next
        GridControl1.RefreshDataSource()
    End Sub

    Private Sub GridView1_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        ' Negative handles are not data rows, so the label is only updated for real rows.
        If e.FocusedRowHandle >= 0 Then
            Dim p = CType(GridView1.GetRow(e.FocusedRowHandle), PipeSystemModel)
            lbShow.Text = String.Format("选中了{0}个线", p.ElemIds.Count)
        End If
    End Sub

    Private Sub btnAddAndSet_Click(sender As Object, e As EventArgs) Handles btnAddAndSet.Click
        ' Yes passes True to AnalysisSelectSystem, reusing groups and systems with matching names;
        ' No creates new nodes; Cancel changes nothing.
        Dim isOverwrite = MsgBox("选是，覆盖管道系统；代表已经创建过的管道系统将放置于新的系统下;" & vbCrLf &
                     "选否，增量添加管道系统；代表跳过已经创建过的管道系统。", MsgBoxStyle.YesNoCancel, "ElteNex")
        If isOverwrite = MsgBoxResult.Cancel Then Exit Sub
        Dim pipeSystemModelList = AnalysisSelectSystem((isOverwrite = MsgBoxResult.Yes))
        execEventPickRevitSystem.pipeSystemModelList = pipeSystemModelList
        ' Raising the external event lets the handler work on the Revit document in a valid API
        ' context once Revit calls it, after this dialog returns.
        mExEvent.Raise()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' Unlike btnAddAndSet_Click, this only updates the editors' system trees and raises no Revit
    ''' event.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim isOverwrite = MsgBox("选是，覆盖管道系统；代表已经创建过的管道系统将放置于新的系统下;" & vbCrLf &
                                 "选否，增量添加管道系统；代表跳过已经创建过的管道系统。", MsgBoxStyle.YesNoCancel, "ElteNex")
        If isOverwrite = MsgBoxResult.Cancel Then Exit Sub
        AnalysisSelectSystem(isOverwrite = MsgBoxResult.Yes)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        MsgBox("完成", MsgBoxStyle.OkOnly, "ElteNex")
    End Sub

    ''' <summary>
    ''' Refreshes both trees on every close, whichever button was used, so both editor properties
    ''' must be set.
    ''' </summary>
    Private Sub PickRevitSystem_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        PlumSys.RefreshTreeSystem()
        HvacSys.RefreshTreeSystem()
    End Sub

    Private Sub btnUpdateConnect_Click(sender As Object, e As EventArgs) Handles btnUpdateConnect.Click
        Dim updateFrm As New UpdateConnectFrm()
        If (updateFrm.ShowDialog = DialogResult.OK) Then
            ' These are the grid's highlighted rows, not the rows ticked with IsSelect, so a batch
            ' edit can touch rows that will not be created.
            Dim selectRows As Integer() = GridView1.GetSelectedRows()
            For Each num In selectRows
                Dim p = CType(GridView1.GetRow(num), PipeSystemModel)
                ' The dialog's choice selects the field: the material setting option writes
                ' SectionMaterial, the connection type option writes JunctionType, and any other
                ' value changes nothing.
                If updateFrm.SelectValue = "管材配置" Then
                    p.SectionMaterial = updateFrm.SelectText
                ElseIf (updateFrm.SelectValue = "连接方式") Then
                    p.JunctionType = updateFrm.SelectText
                End If
            Next
            GridView1.RefreshData()

        End If
        updateFrm.Dispose()
    End Sub
End Class
