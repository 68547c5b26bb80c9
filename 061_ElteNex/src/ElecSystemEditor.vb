' A WinForms editor for electrical circuits. The tree control slcElectric chooses the active
' system, and that system's undeleted ElectricProjectSystem children appear in the gcElecCircuit
' grid through an ArrayList data source. The create, delete, copy, move and bulk-edit handlers
' each change the system model first and then make the same change to that ArrayList, so the two
' stay in step. The two extract buttons only raise events for the hosting form to handle.
' SystemManager should be assigned before circuits are created or copied, because new circuits are
' built with it.
Imports System.ComponentModel
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.NetExtension
Imports RaldaZa.AzBase3D.AzFormat
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Public Class ElecSystemEditor

    Private _systemManager As AzSystemManager
    ''' <summary>
    ''' 3D系统对象管理器，包含所有的设备
    ''' </summary>
    Public Property SystemManager As AzSystemManager
        Get
            Return _systemManager
        End Get
        Set(value As AzSystemManager)
            _systemManager = value
            ' Passing the manager on here means the tree and the circuits created in this editor
            ' share one manager.
            slcElectric.SystemManager = value
        End Set
    End Property

    Private _showRecSystemButton As Boolean
    Public Property ShowRecoSystemButton As Boolean
        Get
            Return _showRecSystemButton
        End Get
        Set(value As Boolean)
            ' The setter shows or hides the buttons at once, and Load applies the value again.
            _showRecSystemButton = value
            btnExtractHorizSystem.Visible = value
            btnExtractVertSystem.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the tree's active system, which may be Nothing when no node is selected.
    ''' </summary>
    Public ReadOnly Property CurrentTreeNode As AzSystemBase
        Get
            Return slcElectric.ActiveSystem
        End Get
    End Property


    Public Sub RefreshTreeSystem()
        slcElectric.RefreshSystemView()
    End Sub

#Region "系统事件"
    Private Sub ElecSystemEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Applies a flag value that was assigned before the control loaded.
        btnExtractHorizSystem.Visible = ShowRecoSystemButton
        btnExtractVertSystem.Visible = ShowRecoSystemButton
        Me.gdcWiringCount2.DisplayFormat.Format = New WiringCoutFormat
        ' The speciality combo holds AzSpecialityType enum values for the electrical category.
        ' Enum.Parse converts each value's string form and throws if a string matches no member.
        Dim specialities = RaldaZa.AzBase3D.ComponentMethod.GetSpecialitiesByCategory(AzSpecialityCategory.电气工程)
        For Each spe In specialities
            riCmbSpecialityType.Items.Add([Enum].Parse(GetType(AzSpecialityType), CStr(spe)))
        Next
    End Sub

    Private Sub btnCreateCircuit_Click(sender As Object, e As EventArgs) Handles btnCreateCircuit.Click, _
        新建回路ToolStripMenuItem.Click
        ' Without an active system that has a manager there is no parent to attach a circuit to.
        If slcElectric.ActiveSystem Is Nothing OrElse slcElectric.ActiveSystem.SystemManager Is Nothing Then
            Return
        End If
        Dim childCircuit = New ElectricProjectSystem(SystemManager, "电气工程系统", 0)
        ' With a focused row, the new circuit is named after that circuit's next name; with no
        ' focused row it keeps the default name.
        If gvwElecCircuit.FocusedRowHandle >= 0 Then
            Dim preCircuit = DirectCast(gvwElecCircuit.GetRow(gvwElecCircuit.FocusedRowHandle), ElectricProjectSystem)
            childCircuit.Name = preCircuit.GetNextSystemName(False)
        End If
        slcElectric.ActiveSystem.AddChildData(childCircuit, True)
        ' The circuit goes into the model first. When the grid has no list yet (no visible
        ' circuits), a new ArrayList is created for it; otherwise the circuit is appended and the
        ' view refreshed, because ArrayList sends no change notifications.
        If gcElecCircuit.DataSource Is Nothing Then
            Dim list = New ArrayList()
            list.Add(childCircuit)
            gcElecCircuit.DataSource = list
        Else
            Dim list = DirectCast(gcElecCircuit.DataSource, ArrayList)
            list.Add(childCircuit)
            Me.gvwElecCircuit.RefreshData()
        End If
    End Sub

    ''' <summary>
    ''' 提取平面系统
    ''' </summary>
    Public Event ExtractHorzSystemClick(sender As Object, e As EventArgs)


    Private Sub btnExtractHorizSystem_Click(sender As Object, e As EventArgs) Handles btnExtractHorizSystem.Click
        RaiseEvent ExtractHorzSystemClick(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' 提取垂直系统
    ''' </summary>
    Public Event ExtractVertSystemClick(sender As Object, e As EventArgs)

    Private Sub btnExtractVertSystem_Click(sender As Object, e As EventArgs) Handles btnExtractVertSystem.Click
        RaiseEvent ExtractVertSystemClick(Me, New EventArgs)
    End Sub

    Private Sub btnDeleteCircuit_Click(sender As Object, e As EventArgs) Handles btnDeleteCircuit.Click, _
        删除回路ToolStripMenuItem.Click
        ' Only the focused row is checked here, but every selected row is deleted.
        If gvwElecCircuit.FocusedRowHandle < 0 Then
            MessageBox.Show(Me, "请选择回路！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The row objects are collected first, because removing items from the data source would
        ' change what the remaining row handles point to.
        Dim rowData As New List(Of Object)
        Dim arrRows As Integer() = gvwElecCircuit.GetSelectedRows
        For i As Integer = 0 To arrRows.Length - 1
            Dim rowHandle As Integer = arrRows(i)
            rowData.Add(gvwElecCircuit.GetRow(rowHandle))
        Next
        For Each row In rowData
            Dim delObj = CType(row, ElectricProjectSystem)
            ' Marks the circuit deleted in the model and then drops it from the grid list. The
            ' tree reload skips circuits with IsDelete set.
            delObj.Delete()
            CType(gvwElecCircuit.DataSource, ArrayList).Remove(delObj)
        Next
        gvwElecCircuit.RefreshData()
    End Sub

    Private Sub btnCopyCircuit_Click(sender As Object, e As EventArgs) Handles btnCopyCircuit.Click, _
        复制回路ToolStripMenuItem.Click
        Dim arrRows As Integer() = gvwElecCircuit.GetSelectedRows
        If arrRows.Length = 0 Then
            MessageBox.Show(Me, "请选择回路！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim dsListCircuit As ArrayList = gcElecCircuit.DataSource

        ' Each selected circuit is copied into a new instance, given its next name and added under
        ' the same parent as its source. The copy is appended to the end of the grid list, not
        ' placed after its source.
        For Each rowHanle As Integer In arrRows
            Dim hanleCircuit As AzSystemBase = gvwElecCircuit.GetRow(rowHanle)
            Dim copyCircuit As New ElectricProjectSystem(SystemManager, "电气工程系统", 0)
            copyCircuit.CopyFrom(hanleCircuit)
            copyCircuit.Name = hanleCircuit.GetNextSystemName(False)
            hanleCircuit.Parent.AddChildData(copyCircuit, True)
            dsListCircuit.Add(copyCircuit)
        Next
        gvwElecCircuit.RefreshData()
    End Sub

    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click, _
    上移ToolStripMenuItem.Click
        ' The first row has no row above it to swap with.
        If gvwElecCircuit.IsFirstRow Then
            MessageBox.Show(Me, "当前节点在顶部，不能上移！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim cFocused = CType(gvwElecCircuit.GetFocusedRow(), ElectricProjectSystem)
        Dim cNewFocused = CType(gvwElecCircuit.GetRow(gvwElecCircuit.GetPrevVisibleRow(gvwElecCircuit.FocusedRowHandle)), ElectricProjectSystem)
        Dim parent = cFocused.Parent
        Dim isSwop As Boolean
        ' The grid list changes only when the parent reports a successful swap. Example: with
        ' [A,B,C] and C focused, removing C gives [A,B], IndexOf(B) is 1, and inserting gives
        ' [A,C,B]. MovePrev then moves the focus up one row.
        isSwop = parent.SwopData(cFocused, _
                                 cNewFocused)
        If isSwop Then
            Dim dataSoure As ArrayList = gcElecCircuit.DataSource
            dataSoure.Remove(cFocused)
            dataSoure.Insert(dataSoure.IndexOf(cNewFocused), cFocused)
            gvwElecCircuit.RefreshData()
            gvwElecCircuit.MovePrev()
        End If
    End Sub

    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click, _
    下移ToolStripMenuItem.Click
        ' The last row has no row below it to swap with.
        If gvwElecCircuit.IsLastRow Then
            MessageBox.Show(Me, "当前节点在底部，不能下移！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim cFocused = CType(gvwElecCircuit.GetFocusedRow(), ElectricProjectSystem)
        Dim cNewFocused = CType(gvwElecCircuit.GetRow(gvwElecCircuit.GetNextVisibleRow(gvwElecCircuit.FocusedRowHandle)), ElectricProjectSystem)
        Dim parent = cFocused.Parent
        If parent.SwopData(cFocused, _
                           cNewFocused) Then
            Dim dataSoure As ArrayList = gcElecCircuit.DataSource
            ' Moving down places the next circuit in front of the focused one. Example: with
            ' [A,B,C] and A focused, removing B gives [A,C], IndexOf(A) is 0, giving [B,A,C].
            ' MoveNext moves the focus down one row.
            dataSoure.Remove(cNewFocused)
            dataSoure.Insert(dataSoure.IndexOf(cFocused), cNewFocused)
            gvwElecCircuit.RefreshData()
            gvwElecCircuit.MoveNext()
        End If

    End Sub

    Private Sub slcElectric_ActiveSystemChanged(sender As Object, e As EventArgs) Handles slcElectric.ActiveSystemChanged
        If slcElectric.ActiveSystem Is Nothing Then
            gcElecCircuit.DataSource = Nothing
        Else
            ' Only the first child's type is checked to decide whether this node holds circuits.
            ' If the filtered list is empty, the data source is set to Nothing, so the create
            ' handler starts a fresh list.
            If slcElectric.ActiveSystem.ChildDatas.Count > 0 AndAlso TypeOf (slcElectric.ActiveSystem.ChildDatas(0)) Is ElectricProjectSystem Then
                Dim cDataSource = New ArrayList()
                For Each c In slcElectric.ActiveSystem.GetChildDatas(GetType(ElectricProjectSystem))
                    If Not CType(c, ElectricProjectSystem).IsDelete Then
                        cDataSource.Add(c)
                    End If
                Next
                If cDataSource.Count > 0 Then
                    gcElecCircuit.DataSource = cDataSource
                Else
                    gcElecCircuit.DataSource = Nothing
                End If
            Else
                gcElecCircuit.DataSource = Nothing
            End If
        End If
        ' Creating a circuit is allowed only under a node with no children or whose first child is
        ' a circuit.
        If slcElectric.ActiveSystem IsNot Nothing AndAlso (slcElectric.ActiveSystem.ChildDatas.Count = 0 OrElse TypeOf (slcElectric.ActiveSystem.ChildDatas(0)) Is ElectricProjectSystem) Then
            btnCreateCircuit.Enabled = True
            新建回路ToolStripMenuItem.Enabled = True
        Else
            btnCreateCircuit.Enabled = False
            新建回路ToolStripMenuItem.Enabled = False
        End If
    End Sub


    Private Sub gvwElecCircuit_CustomRowCellEdit(sender As Object, e As CustomRowCellEditEventArgs) Handles gvwElecCircuit.CustomRowCellEdit
        '系统类型
        Dim eObj As AzSystemBase = gvwElecCircuit.GetFocusedRow()
        If eObj Is Nothing Then
            Return
        End If
        ' Each time an editor is requested, the system-type list is rebuilt from the focused
        ' circuit's speciality, so its choices follow that speciality.
        riCboSystemType.Items.Clear()
        riCboSystemType.Items.AddRange(ComponentMethod.GetSystemTypes(eObj.SpecialityType))
    End Sub
    
    Private Sub sbtnBulkEditing_Click(sender As Object, e As EventArgs) Handles sbtnBulkEditing.Click
        Dim arrRows As Integer() = Me.gvwElecCircuit.GetSelectedRows
        ' Nothing selected means the dialog would have no rows to apply to.
        If arrRows.Count = 0 Then
            MsgBox("请选择列", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        Using frm As New BulkEditingElecFrm
            ' The dialog does not change rows itself; its ConfirmEvent passes the entered values
            ' back to ConfirmEvent below.
            AddHandler frm.ConfirmEvent, AddressOf ConfirmEvent
            frm.ShowDialog(New PeltaTia.WindowsHandler)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the same eight wiring, laying, pipe, speciality and system-type values into every row
    ''' selected when the dialog confirms. A Nothing model changes nothing.
    ''' </summary>
    Private Sub ConfirmEvent(model As ElecModel)
        If model Is Nothing Then
            Exit Sub
        End If
        Dim rowData As ElectricProjectSystem
        Dim arrRows As Integer() = Me.gvwElecCircuit.GetSelectedRows
        For i As Integer = 0 To arrRows.Length - 1
            Dim rowHandle As Integer = arrRows(i)
            rowData = Me.gvwElecCircuit.GetRow(rowHandle)
            rowData.WiringCount1 = model.WiringCount1
            rowData.WiringCount2 = model.WiringCount2
            rowData.WiringModel2 = model.WiringModel2
            rowData.WiringType = model.WiringType
            rowData.LayType = model.LayType
            rowData.PipeModel = model.PipeModel
            rowData.SpecialityType = model.SpecialityType
            rowData.SystemType = model.SystemType
        Next
        Me.gvwElecCircuit.RefreshData()
    End Sub

   
    Private Sub slcElectric_NodeDeleting(sender As Object, e As EventArgs) Handles slcElectric.NodeDeleting
        ' Detaching the grid before a tree node is removed stops it showing circuits that belong
        ' to the deleted node.
        gcElecCircuit.DataSource = Nothing
    End Sub
#End Region
End Class
