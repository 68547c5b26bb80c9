' Hosts the electrical, HVAC and plumbing system editors on three tabs of one form, and binds each
' editor in Load to the matching manager of the shared project document manager. The clear dialog
' and the Revit pick dialog receive those same editors or managers, so their changes appear in the
' trees once they are refreshed. Tab image keys are rewritten on every tab change to mark the
' selected page. Closing the form writes the manager data back to the database.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

Public Class SpecialtySystemOperationFrm

    Private elecSys As ElecSystemEditor
    Private hvacSys As HvacSystemEdit
    Private plumSys As PlumbingSystemEdit

    '  管系拾取(Begin)
    Private mDoc As Document
    ''' <summary>
    ''' This object is shared with the pick dialog, which fills its model list. Only the
    ''' three-argument constructor sets it and mExEvent, and the pick button relies on both.
    ''' </summary>
    Private execEventPickRevitSystem As ExecuteEventnPickRevitSetSystemLoop
    Private mExEvent As Autodesk.Revit.UI.ExternalEvent
    '  管系拾取(End)

    '  管系拾取(Begin)
    Public Sub New(uiDoc As UIDocument, exEvent As Autodesk.Revit.UI.ExternalEvent, eventPickRevitSystem As ExecuteEventnPickRevitSetSystemLoop)

        MyBase.New()
        InitializeComponent()
        mDoc = uiDoc.Document
        execEventPickRevitSystem = eventPickRevitSystem
        mExEvent = exEvent
    End Sub
    '  管系拾取(End)

    Public Sub New(uiDoc As UIDocument)

        MyBase.New()
        InitializeComponent()
        mDoc = uiDoc.Document

    End Sub

    Private Sub SpecialtySystemOperationFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The editors are created on load, not in the constructors, so elecSys, hvacSys and
        ' plumSys are Nothing until the form has loaded.
        elecSys = New ElecSystemEditor
        elecSys.SystemManager = AZCommInit.CommInit.ProjectDocment3DManager.ElecSystemManager
        elecSys.Dock = DockStyle.Fill
        tabPagElectricalAppliances.Controls.Add(elecSys)

        hvacSys = New HvacSystemEdit
        hvacSys.SystemManager = AZCommInit.CommInit.ProjectDocment3DManager.HvacSystemManager
        hvacSys.Dock = DockStyle.Fill
        tabPagVentilation.Controls.Add(hvacSys)

        plumSys = New PlumbingSystemEdit
        plumSys.SystemManager = AZCommInit.CommInit.ProjectDocment3DManager.PlumSystemManager
        plumSys.Dock = DockStyle.Fill
        tabPagPlumbing.Controls.Add(plumSys)

        ' Marks whichever tab is selected when the form opens.
        TagSelectImgKey(tagContSet.SelectedTab.ImageKey)
    End Sub

    ''' <summary>
    ''' Both OK and Close only call Close, so every close path reaches this save.
    ''' </summary>
    Private Sub SpecialtySystemOperationFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        '保存管系中数据到数据库
        AZCommInit.CommInit.ProjectDocment3DManager.SaveXmlDataToDb()
    End Sub

    Private Sub sbtnOk_Click(sender As Object, e As EventArgs) Handles sbtnOk.Click
        Me.Close()
    End Sub

    Private Sub sbtnClose_Click(sender As Object, e As EventArgs) Handles sbtnClose.Click
        Me.Close()
    End Sub

    Private Sub tagContSet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tagContSet.SelectedIndexChanged
        Dim tagPage As TabPage = tagContSet.SelectedTab
        TagSelectImgKey(tagPage.ImageKey)
    End Sub

    Private Sub TagSelectImgKey(selectImgKey As String)
        Dim pageImgNoSelect As String = ""
        Dim pageImgSelect As String = ""
        For Each page As TabPage In tagContSet.TabPages
            pageImgNoSelect = page.ImageKey
            If pageImgNoSelect.LastIndexOf("@") > 0 Then
                pageImgNoSelect = pageImgNoSelect.Substring(0, pageImgNoSelect.LastIndexOf("@"))
                pageImgSelect = page.ImageKey.Substring(page.ImageKey.LastIndexOf("@"))
            End If
            ' Compares the key as it was before this pass rewrote it.
            If page.ImageKey = selectImgKey Then

                page.ImageKey = pageImgNoSelect & "@Select" & pageImgSelect
            Else
                page.ImageKey = pageImgNoSelect.Replace("@Select", "") & pageImgSelect
            End If

        Next
    End Sub

    '  管系拾取(Begin)
    Private Sub btnPickRevitSystem_Click(sender As Object, e As EventArgs) Handles btnPickRevitSystem.Click
        Label1.Visible = False

        ' Empties results left by an earlier pick, so the new dialog starts with no models.
        execEventPickRevitSystem.pipeSystemModelList.Clear()
        Dim pickSys As New PickRevitSystem(mDoc, mExEvent, execEventPickRevitSystem)
        '  加入这两个属性，使管系拾取的时候添加进管系树管理之中
        pickSys.PlumSys = plumSys
        ' Picked systems are added through these two editors, so the electrical tree is untouched
        ' by picking.
        pickSys.HvacSys = hvacSys
        pickSys.ShowDialog(New PeltaTia.WindowsHandler)
    End Sub
    '  管系拾取(End)

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ' Rebuilds only the two trees the pick dialog can change.
        plumSys.RefreshTreeSystem()
        hvacSys.RefreshTreeSystem()
        Label1.Visible = True
    End Sub

    Private Sub sbtnClear_Click(sender As Object, e As EventArgs) Handles sbtnClear.Click
        Dim clearNode As New SpecialtySystemNodeClearFrm(mDoc)
        clearNode.ElecSystemManager = elecSys.SystemManager
        clearNode.PlumbingSystemManager = plumSys.SystemManager
        clearNode.HvacSystemManager = hvacSys.SystemManager

        ' The tab's control name chooses the display name and the node to clear. A tab with any
        ' other name sends neither.
        Select Case tagContSet.SelectedTab.Name

            Case "tabPagElectricalAppliances"
                clearNode.TabPageName = "电器管系"
                clearNode.CurrentTreeNode = elecSys.CurrentTreeNode

            Case "tabPagPlumbing"
                clearNode.TabPageName = "给排水管系"
                clearNode.CurrentTreeNode = plumSys.CurrentTreeNode

            Case "tabPagVentilation"
                clearNode.TabPageName = "暖通管系"
                clearNode.CurrentTreeNode = hvacSys.CurrentTreeNode

        End Select
        clearNode.ShowDialog(Me)

        ' Runs after the modal dialog closes. The tree is rebuilt first, then the node the dialog
        ' leaves in CurrentTreeNode is made active again.
        Select Case tagContSet.SelectedTab.Name
            Case "tabPagElectricalAppliances"
                elecSys.RefreshTreeSystem()
                elecSys.slcElectric.ActiveSystem = clearNode.CurrentTreeNode

            Case "tabPagPlumbing"
                plumSys.RefreshTreeSystem()
                plumSys.treeSystem.ActiveSystem = clearNode.CurrentTreeNode

            Case "tabPagVentilation"
                hvacSys.RefreshTreeSystem()
                hvacSys.treeSystem.ActiveSystem = clearNode.CurrentTreeNode

        End Select


    End Sub
End Class
