' A modeless Revit form that gathers detail-view settings (scale, detail level, display style,
' range mode) and starts detail-view creation in one of two ways: from an outline picked in a
' child grid-selection form, or from a region the user draws. The combo boxes are filled on load,
' and each later selection change copies all four choices into the single viewSetting object.
' Document work is not run from the button handlers themselves; it is passed as a delegate to
' RevitDevHelper.ExterEventHandler.Raise. The draw path also hands viewSetting to
' DetailViewUpdater and switches its IsOpen flag on.
Imports System.Windows.Forms
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Linq
Imports System.Collections.Generic

Public Class CreateDetailViewForm

    Dim doc As Document

    Public Sub New(ByVal doc As Document)
        Me.InitializeComponent()
        Me.doc = doc
    End Sub

    ''' <summary>
    ''' The default scale of 50 in viewSetting is one of these entries, so selecting it on load
    ''' finds a matching item.
    ''' </summary>
    Dim listScale As New List(Of Integer) From {1, 2, 5, 10, 20, 25, 50, 100, 200, 500, 1000, 2000, 5000}
    ''' <summary>
    ''' Bound as a DataSource, each pair shows its Value text while SelectedValue returns its
    ''' ViewDetailLevel Key.
    ''' </summary>
    Dim listDetailLevel As New List(Of KeyValuePair(Of ViewDetailLevel, String)) From {New KeyValuePair(Of ViewDetailLevel, String)(ViewDetailLevel.Coarse, "粗略"), New KeyValuePair(Of ViewDetailLevel, String)(ViewDetailLevel.Medium, "中等"), New KeyValuePair(Of ViewDetailLevel, String)(ViewDetailLevel.Fine, "精细")}
    Dim listDistplayStyle As New List(Of KeyValuePair(Of DisplayStyle, String)) From {New KeyValuePair(Of DisplayStyle, String)(DisplayStyle.Wireframe, "线框"), New KeyValuePair(Of DisplayStyle, String)(DisplayStyle.HLR, "隐藏线"), New KeyValuePair(Of DisplayStyle, String)(DisplayStyle.ShadingWithEdges, "着色"), New KeyValuePair(Of DisplayStyle, String)(DisplayStyle.FlatColors, "一致的颜色"), New KeyValuePair(Of DisplayStyle, String)(DisplayStyle.RealisticWithEdges, "真实")}
    Dim listRangeMode As New List(Of String) From {"当前视图", "门窗", "梁板", "基础"}
    ''' <summary>
    ''' The default range mode is the entry at index 2 of listRangeMode, so it matches an item added
    ''' to cbxViewRange.
    ''' </summary>
    Dim viewSetting As New DetailViewSetting(50, ViewDetailLevel.Medium, DisplayStyle.HLR, listRangeMode(2))
    ''' <summary>
    ''' Stays False while ControlDataInit binds and preselects the combos, because those steps raise
    ''' SelectedIndexChanged. Without this gate, an empty cbxScale would give CInt(Nothing) = 0 and
    ''' overwrite the default scale of 50.
    ''' </summary>
    Dim canRefreshSetting As Boolean = False

    Private Sub CreateDetailViewForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ControlDataInit()
    End Sub


    Private Sub ControlDataInit()
        For Each item In listScale
            cbxScale.Items.Add(item)
        Next
        For Each item In listRangeMode
            cbxViewRange.Items.Add(item)
        Next

        cbxDetailLevel.DataSource = listDetailLevel
        cbxDetailLevel.DisplayMember = "Value"
        cbxDetailLevel.ValueMember = "Key"
        cbxDisplayStyle.DataSource = listDistplayStyle
        cbxDisplayStyle.DisplayMember = "Value"
        cbxDisplayStyle.ValueMember = "Key"

        ' Preselection must come after the items and DataSources are set, or there is nothing for
        ' the value to match.
        cbxScale.SelectedItem = viewSetting.Scale
        cbxDetailLevel.SelectedValue = viewSetting.DetailLevel
        cbxDisplayStyle.SelectedValue = viewSetting.DisplayStyle
        cbxViewRange.SelectedItem = viewSetting.RangeMode
        canRefreshSetting = True
    End Sub

    Private Sub RefreshViewSetting()
        If canRefreshSetting Then
            ' All four settings are re-read on every change, so any one handler leaves viewSetting
            ' matching all the combos.
            viewSetting.Scale = CInt(cbxScale.SelectedItem)
            viewSetting.DetailLevel = CInt(cbxDetailLevel.SelectedValue)
            viewSetting.DisplayStyle = CInt(cbxDisplayStyle.SelectedValue)
            viewSetting.RangeMode = CStr(cbxViewRange.SelectedItem)
        End If
    End Sub

    Private Sub btnAxis_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAxis.Click
        ' The form only opens when the document holds at least one Grid.
        Dim axises = New FilteredElementCollector(doc).OfClass(GetType(Grid))
        If axises Is Nothing OrElse axises.Count = 0 Then
            MessageBox.Show("当前项目无轴网，请先补充轴网后再使用", "提示")
        Else
            ' Only one grid-selection form is kept open; a second click brings the existing one to
            ' the front.
            Dim sexc = OwnedForms.FirstOrDefault(Function(f) TypeOf f Is SelectAxeFrm)

            If sexc Is Nothing Then
                Dim nsc = New SelectAxeFrm()
                nsc.init(doc)
                nsc.Owner = Me
                nsc.Show(Me)
                AddHandler nsc.FormClosed, AddressOf SelectAxcFrm_FormClosed
            Else
                sexc.Activate()
            End If
        End If
    End Sub

    Private Sub SelectAxcFrm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        Dim selectAxcFrm = CType(sender, SelectAxeFrm)
        ' The outline is read from the closed form only when it closed with OK; any other result
        ' creates nothing.
        If selectAxcFrm.DialogResult = DialogResult.OK Then

            RevitDevHelper.ExterEventHandler.Raise(Sub(uiapp)
                                                       CreateDetailViewByOutline(selectAxcFrm.outline)
                                                   End Sub)

        End If
    End Sub

    Private Sub CreateDetailViewByOutline(ByVal outline As Outline)
        Try
            ' Any exception is shown to the user. If Commit is never reached, disposing the
            ' transaction rolls back the uncommitted change.
            Using traction = New Transaction(doc)
                traction.Start("create detail view")
                Dim viewBLL = New CreateViewBLL(doc, viewSetting)
                viewBLL.CreateDetailView(outline)
                traction.Commit()
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "提示")

        End Try
    End Sub


    Private Sub btnDrawRegion_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDrawRegion.Click
        RevitDevHelper.ExterEventHandler.Raise(AddressOf CreateDetailViewByDraw)
    End Sub

    Private Sub CreateDetailViewByDraw(ByVal uiapp As UIApplication)

        ' Uses the first FilledRegionType found; if the document has none, the click does nothing
        ' and shows no message.
        Dim lineType = New FilteredElementCollector(doc).OfClass(GetType(FilledRegionType)).FirstOrDefault()
        If lineType IsNot Nothing Then
            uiapp.ActiveUIDocument.PostRequestForElementTypePlacement(lineType)
            ' The placement request runs only after this handler returns, so the updater flag and
            ' settings are in place before the user draws.
            DetailViewUpdater.IsOpen = True
            DetailViewUpdater.DetailViewSetting = viewSetting
        End If
    End Sub


    ''' <summary>
    ''' All four combo handlers share RefreshViewSetting, so they behave the same way.
    ''' </summary>
    Private Sub cbxScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxScale.SelectedIndexChanged
        RefreshViewSetting()
    End Sub

    Private Sub cbxDetailLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxDetailLevel.SelectedIndexChanged
        RefreshViewSetting()
    End Sub

    Private Sub cbxDisplayStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxDisplayStyle.SelectedIndexChanged
        RefreshViewSetting()
    End Sub

    Private Sub cbxViewRange_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxViewRange.SelectedIndexChanged
        RefreshViewSetting()
    End Sub
End Class
