' Keeps a form's layer export settings in step as the user edits grid cells and switches tabs, and
' defines the row and setting types those grids bind to. Each edit handler picks the grid that
' belongs to the selected page of Setting, reads its focused DefinitionClass row and compares a
' key from GetThePrefix against rows in all four grids. AllSetting is indexed by the display text
' of the focused TreeList1 node, so the radio button, version combo and tab handlers all write
' into the setting that node names. Leaving a category page merges that grid's rows with the
' stored list for the same category.
Imports System.ComponentModel

Partial Public Class ModifyExportSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows whose GetThePrefix key, built from Major and LineHatchName, equals the focused row's
    ''' key get the picked color in every grid, not only the one on screen, so one line hatch keeps
    ''' one color across all tabs.
    ''' </summary>
    Private Sub RepositoryItemColorPickEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles RepositoryItemColorPickEdit1.EditValueChanged, RepositoryItemColorPickEdit2.EditValueChanged, RepositoryItemColorPickEdit3.EditValueChanged, RepositoryItemColorPickEdit4.EditValueChanged
        Dim _RepositoryItemColorPickEdit1_EditValueChanged As DevExpress.XtraEditors.ColorPickEdit = sender

        Dim MyData As New DevExpress.XtraGrid.GridControl
        Dim MyAllData As New List(Of DevExpress.XtraGrid.GridControl)
        MyAllData.Add(ArcControl)
        MyAllData.Add(StructControl)
        MyAllData.Add(AnnotationCon)
        MyAllData.Add(Definition)
        If Setting.SelectedTabPage.Name = "建筑" Then
            MyData = ArcControl
        End If

        If Setting.SelectedTabPage.Name = "结构" Then
            MyData = StructControl
        End If

        If Setting.SelectedTabPage.Name = "注释" Then
            MyData = AnnotationCon
        End If
        If Setting.SelectedTabPage.Name = "按关键字设置图层" Then
            MyData = Definition
        End If

        ' The focused row is read through the grid's MainView cast to GridView, and the loop below
        ' casts each grid's rows to DefinitionClass in the same way.
        Dim m_Focus As DefinitionClass = CType(CType(MyData.MainView, DevExpress.XtraGrid.Views.Grid.GridView).GetFocusedRow(), DefinitionClass)
        Dim _STyle As String = GetThePrefix(m_Focus.Major, m_Focus.LineHatchName, CType(MyData.MainView, DevExpress.XtraGrid.Views.Grid.GridView))
        For Each item As DevExpress.XtraGrid.GridControl In MyAllData
            For Each item1 As DefinitionClass In item.DataSource
                Dim _ItemSType As String = GetThePrefix(item1.Major, item1.LineHatchName, CType(item.MainView, DevExpress.XtraGrid.Views.Grid.GridView))
                If _STyle = _ItemSType Then
                    item1.PatchColor = CType(_RepositoryItemColorPickEdit1_EditValueChanged, DevExpress.XtraEditors.ColorEdit).Color
                End If
            Next
            ' RefreshDataSource runs for each grid, matched or not, so every grid redraws with the
            ' changed PatchColor values.
            item.RefreshDataSource()
        Next
    End Sub
    Private Sub RepositoryItemTextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles RepositoryItemTextEdit1.EditValueChanged, RepositoryItemTextEdit2.EditValueChanged, RepositoryItemTextEdit3.EditValueChanged, RepositoryItemTextEdit4.EditValueChanged
        Dim _RepositoryItemTextEdit1_EditValueChanged As DevExpress.XtraEditors.TextEdit = sender
        Dim MyData As New DevExpress.XtraGrid.GridControl
        If Setting.SelectedTabPage.Name = "建筑" Then
            MyData = ArcControl
        End If

        If Setting.SelectedTabPage.Name = "结构" Then
            MyData = StructControl
        End If

        If Setting.SelectedTabPage.Name = "注释" Then
            MyData = AnnotationCon
        End If
        If Setting.SelectedTabPage.Name = "按关键字设置图层" Then
            MyData = Definition
        End If
        Dim MyAllData As New List(Of DevExpress.XtraGrid.GridControl)
        MyAllData.Add(ArcControl)
        MyAllData.Add(StructControl)
        MyAllData.Add(AnnotationCon)
        MyAllData.Add(Definition)
        Dim m_Focus As DefinitionClass = CType(CType(MyData.MainView, DevExpress.XtraGrid.Views.Grid.GridView).GetFocusedRow(), DefinitionClass)
        ' The key uses the editor's current text in place of the row's stored LineHatchName, so
        ' the focused row is matched by the name being entered.
        Dim _STyle As String = GetThePrefix(m_Focus.Major, _RepositoryItemTextEdit1_EditValueChanged.Text, CType(MyData.MainView, DevExpress.XtraGrid.Views.Grid.GridView))

        For Each item As DevExpress.XtraGrid.GridControl In MyAllData
            For Each item1 As DefinitionClass In item.DataSource
                Dim _ItemSType As String = GetThePrefix(item1.Major, item1.LineHatchName, CType(item.MainView, DevExpress.XtraGrid.Views.Grid.GridView))
                If _STyle = _ItemSType Then
                    ' The direction is reversed from the color handler: the focused row copies
                    ' PatchColor from a matching row. With several matches the last one visited
                    ' wins, in the order ArcControl, StructControl, AnnotationCon, Definition, and
                    ' the focused row can match itself when its stored name equals the text.
                    m_Focus.PatchColor = item1.PatchColor
                End If
            Next
            item.RefreshDataSource()
        Next

    End Sub
    ''' <summary>
    ''' Stores 1 in the focused setting's _ColorSet when RadioButtonReal is checked and 0 otherwise;
    ''' nothing is stored when no tree node is focused.
    ''' </summary>
    Private Sub RadioButtonReal_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonReal.CheckedChanged

        If TreeList1.FocusedNode Is Nothing Then Exit Sub
        Dim setName As String = TreeList1.FocusedNode.GetDisplayText(0)
        Dim m_IsColor As Integer = 0
        If RadioButtonReal.Checked Then
            m_IsColor = 1
        Else
            m_IsColor = 0
        End If
        AllSetting(setName)._ColorSet = m_IsColor
    End Sub


    ''' <summary>
    ''' Runs while the page is changing and works on the page that Setting.SelectedTabPage names at
    ''' that moment. The keyword page and the "常规" page are left alone; the category pages get their
    ''' grid rows merged with the focused setting's stored list.
    ''' </summary>
    Private Sub Setting_SelectedPageChanging(sender As Object, e As DevExpress.XtraTab.TabPageChangingEventArgs) Handles Setting.SelectedPageChanging
        If Setting.SelectedTabPage Is Nothing Then
            Exit Sub
        End If
        If Setting.SelectedTabPage.Name = "按关键字设置图层" OrElse Setting.SelectedTabPage.Name = "常规" Then Exit Sub

        If Search IsNot Nothing Then
            If Search.Text <> "" Then
                Search.Text = ""
            End If
        End If
        Dim m_DefControl As New DevExpress.XtraGrid.GridControl
        If Setting.SelectedTabPage Is Nothing Then Exit Sub
        If TreeList1.FocusedNode Is Nothing Then Exit Sub
        Dim dataSource As New List(Of DefinitionClass)
        If Setting.SelectedTabPage.Name = "建筑" Then
            m_DefControl = ArcControl
            dataSource = AllSetting(TreeList1.FocusedNode.GetDisplayText(0))._ArcClass
        End If
        If Setting.SelectedTabPage.Name = "结构" Then
            m_DefControl = StructControl

            dataSource = AllSetting(TreeList1.FocusedNode.GetDisplayText(0))._StructClass
        End If
        If Setting.SelectedTabPage.Name = "注释" Then
            m_DefControl = AnnotationCon
            dataSource = AllSetting(TreeList1.FocusedNode.GetDisplayText(0))._AnnotationClass
        End If
        ' Keyed by AnnotationStyle on the "注释" page and by ComponentStyle elsewhere. Grid rows go
        ' in first through Add, which throws if two grid rows share a style; stored rows are added
        ' only for styles the grid lacks, so a grid row wins over a stored one. Example: grid
        ' styles A and B with stored styles A and C give A and B from the grid plus C from the
        ' store.
        Dim dic As New Dictionary(Of String, DefinitionClass)
        Dim _ArcClass As List(Of DefinitionClass) = CType(m_DefControl.DataSource, List(Of DefinitionClass))
        Dim _STyle As String = ""
        For Each item As DefinitionClass In _ArcClass
            If Setting.SelectedTabPage.Name = "注释" Then
                _STyle = item.AnnotationStyle
            Else
                _STyle = item.ComponentStyle
            End If

            dic.Add(_STyle, item)
        Next
        For Each item As DefinitionClass In dataSource
            If Setting.SelectedTabPage.Name = "注释" Then
                _STyle = item.AnnotationStyle
            Else
                _STyle = item.ComponentStyle
            End If
            If Not dic.ContainsKey(_STyle) Then
                dic.Add(_STyle, item)
            End If
        Next

        ' The grid binds to a new list here; the SettingClass list is not reassigned, though rows
        ' taken from it are the same objects.
        m_DefControl.DataSource = dic.Values.ToList
        m_DefControl.RefreshDataSource()
        ExpandGroup()
    End Sub

    Private Sub ComboBoxEdit1_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBoxEdit1.SelectedValueChanged
        Dim newVerson As String = CType(ComboBoxEdit1, DevExpress.XtraEditors.TextEdit).Text
        ' SetCadVersion sets the first version while Load has not filled the tree yet: no setting to change then.
        If TreeList1.FocusedNode Is Nothing Then Return
        Dim _SettingClass As SettingClass = AllSetting(TreeList1.FocusedNode.GetDisplayText(0))
        ' An empty combo text leaves the stored _CadVersion unchanged.
        If newVerson <> "" Then _SettingClass._CadVersion = newVerson
    End Sub

    ''' <summary>
    ''' Renumbers rows of the "建筑" or "结构" grid as they are drawn: Number becomes the row handle
    ''' plus one, so handle 0 shows 1 and handle 4 shows 5. The view is chosen by the selected page,
    ''' not by sender.
    ''' </summary>
    Private Sub GridView2_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles GridView2.CustomDrawCell, GridView3.CustomDrawCell
        Dim mv As New DevExpress.XtraGrid.Views.Grid.GridView
        If Setting.SelectedTabPage.Name = "建筑" Then
            mv = GridView2
        End If
        If Setting.SelectedTabPage.Name = "结构" Then
            mv = GridView3
        End If

        Dim Index As Integer = e.RowHandle + 1

        Dim DefClass As DefinitionClass = mv.GetRow(e.RowHandle)
        ' Returning when Number already matches ends the cycle: RefreshDataSource below redraws
        ' the grid, which raises this event again, and only a row whose Number changed causes
        ' another refresh.
        If DefClass Is Nothing OrElse DefClass.Number = Index Then Exit Sub
        If DefClass Is Nothing Then
        Else
            DefClass.Number = Index
        End If
        mv.GridControl.RefreshDataSource()

    End Sub

End Class

''' <summary>
''' One row of a layer definition grid. Prefix, LineHatchName and FillHatch drop any value that
''' ModifyExportSet.JudgeStr rejects, so a rejected edit keeps the previous value; the other
''' properties accept any value.
''' </summary>
Public Class DefinitionClass
    Private _Style As String
    Private _Prefix As String
    Private _LineHatchName As String
    Private _FillHatch As String

    ''' <summary>
    ''' Shown under the caption "序号" and marked read-only, so the user cannot edit it;
    ''' GridView2_CustomDrawCell sets it from the row position.
    ''' </summary>
    <DisplayName("序号")>
    <[ReadOnly](True)>
    Public Property Number As Integer
    Public Property Major As String
    Public Property Prefix As String
        Set(value As String)
            If ModifyExportSet.JudgeStr(value) Then
                _Prefix = value
            End If
        End Set
        Get
            Return _Prefix
        End Get
    End Property
    Public Property Style As String
        Set(ByVal value As String)
            _Style = value
        End Set
        Get
            Return _Style
        End Get
    End Property
    Public Property AnnotationStyle As String
    Public Property ComponentStyle As String
    Public Property Rules As String
    Public Property Keyword As String
    Public Property LineHatchName As String
        Set(value As String)
            If ModifyExportSet.JudgeStr(value) Then
                _LineHatchName = value
            End If
        End Set
        Get
            Return _LineHatchName
        End Get
    End Property
    Public Property PatchColor As Color
    Public Property FillHatch As String
        Set(value As String)
            If ModifyExportSet.JudgeStr(value) Then
                _FillHatch = value
            End If
        End Set
        Get
            Return _FillHatch
        End Get
    End Property
End Class
''' <summary>
''' Holds one named export setting: a row list per category, the color mode and the CAD version. The
''' constructor keeps the passed list references, so later changes to those lists show through these
''' fields.
''' </summary>
Public Class SettingClass

    Public Sub New(ByVal ArcClass As List(Of DefinitionClass), ByVal StructClass As List(Of DefinitionClass), ByVal DefinitionClass As List(Of DefinitionClass), ByVal AnnotationClass As List(Of DefinitionClass), ByVal PreClass As List(Of DefinitionClass), ByVal ColorSet As Integer, ByVal CadVersion As String)
        Me._AnnotationClass = AnnotationClass
        Me._ArcClass = ArcClass
        Me._CadVersion = CadVersion
        Me._ColorSet = ColorSet
        Me._DefinitionClass = DefinitionClass
        Me._PreClass = PreClass
        Me._StructClass = StructClass
    End Sub
    Public _ArcClass As List(Of DefinitionClass)
    Public _StructClass As List(Of DefinitionClass)
    Public _DefinitionClass As List(Of DefinitionClass)
    Public _AnnotationClass As List(Of DefinitionClass)
    Public _PreClass As List(Of DefinitionClass)
    ''' <summary>
    ''' 1 when RadioButtonReal is checked and 0 otherwise, as RadioButtonReal_CheckedChanged writes
    ''' it.
    ''' </summary>
    Public _ColorSet As Integer
    Public _CadVersion As String
End Class
