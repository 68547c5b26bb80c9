' Hosts a Revit dockable pane that shows the rebar data of one selected beam in a DevExpress
' banded grid, and keeps that pane in step with the Revit selection. LoadWindosData is the entry
' point: it reads the pane and selection state, then clears the pane, reloads the current beam, or
' passes a newly picked beam to LoadGirderBandData, which refreshes the material list and calls
' init. Model changes are not made here directly; they are queued by setting m_Handler.m_Event and
' raising m_ExEvent, so they run later in Revit's API context. Shared fields such as RfeleIdList
' and levelel carry the loaded beam and level between calls, so every clearing path resets them
' together.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Media.Animation
Imports DevExpress.Xpf.Grid
Imports RebarFunc.RebarDbStirrup
Imports RebarFunc
Imports RevitLib
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.Attributes
Imports NPOI.Util

Partial Public Class GirderBandedGridViewWpf
    Inherits System.Windows.Controls.UserControl
    Implements IDockablePaneProvider
    Public curEle As List(Of Element) = New List(Of Element)
    Public app As UIApplication = Nothing
    ''' <summary>
    ''' Shared ids of the beam currently loaded; index 0 is what a data-change reload re-reads, and
    ''' a beam already listed here is not loaded again by LoadGirderBandData.
    ''' </summary>
    Public Shared RfeleIdList As List(Of ElementId) = New List(Of ElementId)
    Public eleIdList As List(Of ElementId) = New List(Of ElementId)
    Public commandData As ExternalCommandData
    Public Shared ClassNameNot As New Collection
    Public Shared IsUpdateYWBZ As Boolean = False
    ''' <summary>
    ''' The handler's m_Event must be set before m_ExEvent.Raise, because the raised event only
    ''' queues the request and the handler reads the event kind when Revit later runs it.
    ''' </summary>
    Public m_Handler As NewConvertEventHandler
    Public m_ExEvent As ExternalEvent
    Public ele As Element = Nothing
    Public Shared dialog As GirderBandedGridViewWpf = Nothing
    Public IsFk As Boolean = False
    ''' <summary>
    ''' Shared level element taken from the active plan view; it is set to Nothing whenever the pane
    ''' is cleared and dropped again if it has become invalid.
    ''' </summary>
    Public Shared levelel As Element = Nothing
    Public reObj As Collection = New Collection

    Public Shared ksCol1 As Collection = New Collection


    Public Shared IsUpdate As Boolean = False
    Public isStairGirder As Boolean = False
    Private IsCheckEnable As Boolean = True
    Public Shared MaterialGirderList As List(Of Autodesk.Revit.DB.ElementId)

Private IsBatchUpdate As Boolean = False
    Private obj As RebarFunc.NewPFBGCalss = Nothing

    Friend WithEvents menu1 As System.Windows.Controls.Menu
    Friend WithEvents MenWrite As System.Windows.Controls.MenuItem
    Friend WithEvents MenCopy As System.Windows.Controls.MenuItem
    Friend WithEvents MenPaste As System.Windows.Controls.MenuItem
    Friend WithEvents MenDel As System.Windows.Controls.MenuItem
    Friend WithEvents DelRowDel As System.Windows.Controls.MenuItem
    Friend WithEvents MenYYName As System.Windows.Controls.MenuItem
    Friend WithEvents MenCopyFloor As System.Windows.Controls.MenuItem
    Friend WithEvents MenCopyThisFloor As System.Windows.Controls.MenuItem
    Friend WithEvents MenCopyQtFloor As System.Windows.Controls.MenuItem
    Friend WithEvents MenTableStting As System.Windows.Controls.MenuItem
    Friend WithEvents MenRebar As System.Windows.Controls.MenuItem
    Friend WithEvents MenRefer As System.Windows.Controls.MenuItem
    Friend WithEvents MenDelRow As System.Windows.Controls.MenuItem
    Friend WithEvents MenCopyThisFloor1 As System.Windows.Controls.MenuItem
    Friend WithEvents MenCopyQtFloor1 As System.Windows.Controls.MenuItem
    Friend WithEvents LimbEditBtn As System.Windows.Controls.MenuItem
    Friend WithEvents DockPanel2 As System.Windows.Controls.DockPanel
    Friend WithEvents DockPanel1 As System.Windows.Controls.DockPanel
    Friend WithEvents CheckEdit1 As DevExpress.Xpf.Editors.CheckEdit
    Friend WithEvents DockPanelLabel As System.Windows.Controls.DockPanel
    Public WithEvents labSelName As System.Windows.Controls.Label
    Friend WithEvents GridBand1 As DevExpress.Xpf.Grid.GridControlBand
    Friend WithEvents BandedGridColumn24 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents BandedGridColumn22 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents gridBand2 As DevExpress.Xpf.Grid.GridControlBand
    Friend WithEvents BandedGridColumn23 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents gridBand3 As DevExpress.Xpf.Grid.GridControlBand
    Friend WithEvents BandedGridColumn1 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents BandedGridColumn2 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents BandedGridColumn3 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents gridBand4 As DevExpress.Xpf.Grid.GridControlBand
    Friend WithEvents BandedGridColumn4 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents BandedGridColumn5 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents gridBand5 As DevExpress.Xpf.Grid.GridControlBand
    Friend WithEvents BandedGridColumn6 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents BandedGridColumn7 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents BandedGridColumn8 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents gridBand6 As DevExpress.Xpf.Grid.GridControlBand
    Friend WithEvents BandedGridColumn9 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents BandedGridColumn10 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents ButtonEditSettings1 As DevExpress.Xpf.Editors.Settings.ButtonEditSettings
    Friend WithEvents BandedGridColumn11 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents BandedGridColumn12 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents BandedGridColumn13 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents ButtonEditSettings2 As DevExpress.Xpf.Editors.Settings.ButtonEditSettings
    Friend WithEvents BandedGridColumn14 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents ButtonEditSettings3 As DevExpress.Xpf.Editors.Settings.ButtonEditSettings
    Friend WithEvents gridBand7 As DevExpress.Xpf.Grid.GridControlBand
    Friend WithEvents BandedGridColumn15 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents BandedGridColumn16 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents BandedGridColumn17 As DevExpress.Xpf.Grid.GridColumn
    Friend WithEvents Button As System.Windows.Controls.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Revit calls this once when the pane is registered; it hands over this control as the pane's
    ''' content, with a default initial state.
    ''' </summary>
    Public Sub SetupDockablePane(data As DockablePaneProviderData) Implements IDockablePaneProvider.SetupDockablePane
        data.FrameworkElement = Me
        Dim initStates As DockablePaneProviderData = New DockablePaneProviderData
        data.InitialState = New Autodesk.Revit.UI.DockablePaneState()
    End Sub

    ''' <summary>
    ''' Clears the pane and queues a Delete request, but only when the document holds elements of
    ''' the class "PErebarGirder"; with none, it only sets the prompt label and leaves the shared
    ''' ids and level as they are.
    ''' </summary>
    Private Shared Sub DeleyPfsr(ByVal m_PMethodForm1 As GirderBandedGridViewWpf, ByVal doc As Document)
        Dim eleIdList As List(Of Element) = New List(Of Element)
        m_PMethodForm1.labSelName.Content = "请选择梁！"
        eleIdList.AddRange(GetRevitElementClass.GetElementByClassName(doc, "PErebarGirder"))
        If eleIdList.Count = 0 Then
            Exit Sub
        End If
        If RfeleIdList IsNot Nothing Then
            RfeleIdList.Clear()
        End If
        levelel = Nothing
        ' Raise only queues the Delete; UpdateGirderMaterial and the grid reset below run before
        ' the handler does.
        m_PMethodForm1.m_Handler.m_Event = EnumGirderEvent.Delete '进行删除事件
        m_PMethodForm1.m_ExEvent.Raise()
        UpdateGirderMaterial(doc)
        m_PMethodForm1.grid.ItemsSource = Nothing
    End Sub

    ''' <summary>
    ''' Dispatches on pane visibility and the current selection; each path either clears the pane,
    ''' reloads the current beam, or loads the newly picked one.
    ''' </summary>
    Public Shared Sub LoadWindosData(ByVal app As UIApplication, ByVal doc As Document, ByVal m_PFrom1 As RebarLib.PropertyWpfForm, ByVal m_PMethodForm1 As GirderBandedGridViewWpf)
        ' The pane is looked up by this fixed id, so it must match the id under which the pane was
        ' registered.
        Dim paneId As New DockablePaneId(New Guid("826FEA17-408D-48BA-B5B7-0D50F5F9C999"))
        Dim pane As DockablePane = app.GetDockablePane(paneId)

        If m_PMethodForm1 IsNot Nothing Then
            ' Creates the handler and external event on first use, so DeleyPfsr and later Raise
            ' calls have an event to raise.
            If m_PMethodForm1.m_Handler Is Nothing Then
                m_PMethodForm1.m_Handler = New NewConvertEventHandler
                m_PMethodForm1.m_ExEvent = ExternalEvent.Create(m_PMethodForm1.m_Handler)
            End If
        End If
        ' With the pane hidden or missing, the method always exits here: it clears only when
        ' neither of the two other dialogs is open, otherwise it leaves all state untouched.
        If pane Is Nothing OrElse (Not pane.IsShown) Then
            If Form3.ThisDialog Is Nothing AndAlso (PFSRFrm.pfsyFrm Is Nothing OrElse PFSRFrm.pfsyFrm.IsDisposed = True) Then
                If RfeleIdList IsNot Nothing Then
                    RfeleIdList.Clear()
                End If
                m_PMethodForm1.grid.ItemsSource = Nothing
                DeleyPfsr(m_PMethodForm1, doc)
            Else
                Exit Sub
            End If
            Exit Sub
        End If
        ' Only the first selected element is used; an empty selection, or a first element that is
        ' a Rebar, leaves the pane as it is, so picking bars does not switch beams.
        Dim SelectElementIds = app.ActiveUIDocument.Selection.GetElementIds()
        If SelectElementIds.Count = 0 Then Exit Sub
        Dim SelListId As List(Of ElementId) = app.ActiveUIDocument.Selection.GetElementIds().ToList
        Dim selElement As Element = doc.GetElement(SelListId(0))
        If selElement IsNot Nothing Then
            If TypeOf (selElement) Is Rebar Then
                Exit Sub
            End If
        End If

        If pane Is Nothing OrElse (Not pane.IsShown) Then
            m_PMethodForm1.labSelName.Content = "请选择梁！"
            If RfeleIdList IsNot Nothing Then
                RfeleIdList.Clear()
            End If
            levelel = Nothing
        Else
            ' Data-change reload of the beam at RfeleIdList(0). The flag is cleared only after
            ' init succeeds. If that beam no longer exists, the flag is cleared and the method
            ' exits, skipping the selection handling below.
            If RebarDbClass.IsUpdateProper Then
                If RfeleIdList.Count > 0 Then
                    Dim val = doc.GetElement(RfeleIdList(0))
                    If val Is Nothing OrElse Not val.IsValidObject Then
                        RebarDbClass.IsUpdateProper = False
                        Exit Sub
                    End If
                    UpdateGirderMaterial(doc)
                    GirderBandedGridViewWpf.init(app, doc, RfeleIdList(0), m_PMethodForm1)
                    RebarDbClass.IsUpdateProper = False
                End If
            End If

            ' Elements whose "RebarFun" value is "PErebarSlab" or "PErebarGirder" are not loaded
            ' here and leave the pane unchanged.
            Dim tempStr As String = RevitDBOClass.GetPropertyValue(selElement, "RebarFun", doc)
            If tempStr = "PErebarSlab" OrElse tempStr = "PErebarGirder" Then
                Exit Sub
            End If
            Dim Seltip1 As String = ""
            ' SelectGirderRule decides the case from its return value: 1 means nothing to show, 2
            ' and 3 mean the element cannot be shown and a message goes in the label, any other
            ' value loads the beam.
            Dim index As Integer = NewUserControlProject.GirderRule.SelectGirderRule(selElement, doc, "选择梁族的筋", "请选择梁！", RfeleIdList, ClassNameNot, False, Seltip1)
            ' For index 1 only the cached element is cleared; the grid and external event are
            ' kept.
            If index = 1 Then
                m_PMethodForm1.ele = Nothing
                Exit Sub
            Else
                ' The old event is disposed only when it has no queued request, so a pending
                ' Delete or update is not cancelled; a new handler and event are then made for
                ' this selection either way.
                If m_PMethodForm1.m_ExEvent IsNot Nothing AndAlso Not m_PMethodForm1.m_ExEvent.IsPending Then
                    m_PMethodForm1.m_ExEvent.Dispose()
                End If
                m_PMethodForm1.m_Handler = New NewConvertEventHandler
                m_PMethodForm1.m_ExEvent = ExternalEvent.Create(m_PMethodForm1.m_Handler)
            End If
            ' Index 2 shows a fixed notice unless SelectGirderRule returned its own tip, e.g. a
            ' non-empty Seltip1 replaces the notice; index 3 always shows Seltip1.
            If index = 2 Then
                m_PMethodForm1.grid.ItemsSource = Nothing
                m_PMethodForm1.labSelName.Content = "只支持底筋面筋的自定义手动计算。"
                If Seltip1 <> "" Then
                    m_PMethodForm1.labSelName.Content = Seltip1
                End If
                m_PMethodForm1.m_Handler.m_Event = EnumGirderEvent.Delete '进行删除事件
                m_PMethodForm1.m_ExEvent.Raise()
            ElseIf index = 3 Then
                m_PMethodForm1.grid.ItemsSource = Nothing
                m_PMethodForm1.labSelName.Content = Seltip1
                m_PMethodForm1.m_Handler.m_Event = EnumGirderEvent.Delete '进行删除事件
                m_PMethodForm1.m_ExEvent.Raise()
            Else
                ' Any index other than 1, 2 or 3 loads the selected element into the grid.
                LoadGirderBandData(doc, app, selElement)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads insEle into the shared pane form, refreshing the level and material list first; any
    ''' exception is shown to the user in a message box and nothing is rethrown.
    ''' </summary>
    Shared Sub LoadGirderBandData(ByVal doc As Document, ByVal Uiapp As UIApplication, ByVal insEle As Element)
        ' Re-selecting the element already shown returns at once without touching the level or
        ' grid.
        If PubModule.m_PMethodForm1.ele IsNot Nothing AndAlso PubModule.m_PMethodForm1.ele.Id = insEle.Id Then Exit Sub '不能直接 = 我们一定要取id  才比较
      
        Try

            Dim fl1 As Element = Nothing
            ' A level element deleted or invalidated since it was stored is cleared before it can
            ' be used.
            If levelel IsNot Nothing AndAlso Not levelel.IsValidObject Then
                levelel = Nothing
            End If
            ' In a 3D view, or a view with no level, levelel keeps its earlier value; otherwise it
            ' takes the floor element for the view's level, even when the beam turns out to be
            ' loaded already.
            If TypeOf (doc.ActiveView) IsNot View3D AndAlso doc.ActiveView.GenLevel IsNot Nothing Then
                fl1 = RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
                levelel = fl1
            End If
            ' A beam whose id is already in RfeleIdList is skipped, so repeated selection events
            ' do not rebuild the grid.
            If RfeleIdList.Contains(insEle.Id) Then
                Exit Sub
            End If


            ' The material list is refreshed before init so the grid is built from current data.
            UpdateGirderMaterial(doc)
            GirderBandedGridViewWpf.init(Uiapp, doc, insEle.Id, PubModule.m_PMethodForm1)

        Catch ex As Exception
            MsgBox(ex.Message, , "提示")
        End Try
    End Sub
End Class
