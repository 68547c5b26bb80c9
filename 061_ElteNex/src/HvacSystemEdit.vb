' Provides an editor for the HVAC (通风空调) systems under a tree node. A tree control (treeSystem)
' picks the active node, and a grid (gcSystem/gvSystem) shows that node's HvacProjectSystem
' children through an ArrayList. Each add, copy, delete or move is applied to the tree's data
' first and then mirrored by hand into that ArrayList, followed by RefreshData, so the two views
' stay in step. SystemManager must be assigned before the tree is used, because new systems are
' built with it. Batch dialogs write chosen values into every selected grid row.
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.NetExtension.DataEx
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports RaldaZa.AzBase3D
Imports System.ComponentModel
Imports RaldaZa.AzCommon3D

Public Class HvacSystemEdit
    Private mDeleteList As New List(Of Int32)

    Dim mSystemManager As BaseData.AzSystemManager

    Public ReadOnly Property CurrentTreeNode() As AzSystemBase
        Get
            Return treeSystem.ActiveSystem
        End Get
    End Property

    ''' <summary>
    ''' The setter also hands the manager to the tree control, so both share one instance.
    ''' </summary>
    Public Property SystemManager() As AzSystemManager
        Get
            Return mSystemManager
        End Get
        Set(ByVal value As AzSystemManager)
            mSystemManager = value
            treeSystem.SystemManager = value
        End Set
    End Property

    Public Sub RefreshTreeSystem()
        treeSystem.RefreshSystemView()
    End Sub

    Private Sub HvacSystemEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Speciality items are stored as AzSpecialityType enum values, parsed from each entry's
        ' name, so the combo's values match the enum-typed property.
        Dim lst = ComponentMethod.GetSpecialitiesByCategory(AzSpecialityCategory.通风空调)
        For Each sysType In lst
            riCmbSpecialityType.Items.Add(System.Enum.Parse(GetType(AzSpecialityType), (sysType.ToString())))
        Next

        gdcIsPaint.DisplayFormat.Format = New YesNoFormat()
        ' Passing an empty name only hides the three columns, because neither material branch
        ' matches and the material list stays as it was.
        Me.GvSystemRowHeadShow("")
    End Sub
    ''' <summary>
    ''' Hides the same three grid columns on every call. The material dropdown is rebuilt only for
    ''' "风管系统" or "管道系统"; any other name leaves the previous items in place.
    ''' </summary>
    Private Sub GvSystemRowHeadShow(ByVal zyName As String)
        gvSystem.Columns("名称").Visible = False
        gvSystem.Columns("PipeSpacer").Visible = False
        gvSystem.Columns("HangerMaterial").Visible = False

        If (zyName = "风管系统") Then '风管
            ricmbMaterial.Items.Clear()
            ricmbMaterial.Items.Add("板材")
            ricmbMaterial.Items.Add("镀锌钢")
            ricmbMaterial.Items.Add("钢")
            ricmbMaterial.Items.Add("SMACNA联合承重型法兰连接风管")
            ricmbMaterial.Items.Add("SMACNA低压风管")
            ricmbMaterial.Items.Add("SMACNA中压风管")
            ricmbMaterial.Items.Add("SMACNA高压风管")
            ricmbMaterial.Items.Add("SMACNA口法兰连接风管")
            ricmbMaterial.Items.Add("SMACNA限制管孔最大管径")
            ricmbMaterial.Items.Add("SMACNA限高管层建筑风管")
        ElseIf (zyName = "管道系统") Then '管道
            ricmbMaterial.Items.Clear()
            ricmbMaterial.Items.Add("板材")
            ricmbMaterial.Items.Add("铸铁")
            ricmbMaterial.Items.Add("镀锌铁皮")
            ricmbMaterial.Items.Add("硬聚氮乙烯塑料")
            ricmbMaterial.Items.Add("玻璃钢")
            ricmbMaterial.Items.Add("铝塑复合管")
            ricmbMaterial.Items.Add("不锈钢")
        End If
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click, 新建回路ToolStripMenuItem.Click
        Dim PDS = treeSystem.ActiveSystem

        ' A new system needs an active node that already has a manager; otherwise nothing is
        ' added.
        If PDS Is Nothing OrElse PDS.SystemManager Is Nothing Then
            Return
        End If
        '增加系统       
        Dim ccsys As HvacProjectSystem = New HvacProjectSystem(mSystemManager, "", 0)

        ' With no focused row the new system keeps the empty name given to the constructor.
        If gvSystem.FocusedRowHandle >= 0 Then
            Dim fxtFirstSystem As HvacProjectSystem = gvSystem.GetRow(gvSystem.FocusedRowHandle)
            ccsys.Name = fxtFirstSystem.GetNextSystemName(False)
        End If


        ccsys.IsHanger = True
        ccsys.IsInsulate = False
        ccsys.IsPaint = False

        ' The system joins the tree node first and is then appended to the grid's list, which is
        ' created here if the grid has none yet.
        treeSystem.ActiveSystem.AddChildData(ccsys, True)

        Dim slist As ArrayList = Nothing
        If gvSystem.DataSource Is Nothing Then
            slist = New ArrayList()
            slist.Add(ccsys)
            gcSystem.DataSource = slist
        Else
            slist = gvSystem.DataSource
            slist.Add(ccsys)
        End If

        gvSystem.RefreshData()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click, 删除回路ToolStripMenuItem.Click
        If gvSystem.FocusedRowHandle < 0 Then
            MessageBox.Show(Me, "未选择回路", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' Row objects are gathered before anything is removed, because removing items shifts the
        ' row handles that GetSelectedRows returned.
        Dim syslist As New List(Of Object)

        Dim rowList() As Integer = gvSystem.GetSelectedRows()
        For Each ri As Integer In rowList
            syslist.Add(gvSystem.GetRow(ri))
        Next

        For Each o In syslist
            Dim ccSys As HvacProjectSystem = o

            ' Each system is deleted in its own data and also taken out of the grid list.
            ccSys.Delete()
            CType(gvSystem.DataSource, ArrayList).Remove(ccSys)
        Next

        gvSystem.RefreshData()

    End Sub

    Private Sub treeSystem_ActiveSystemChanged(sender As Object, e As EventArgs) Handles treeSystem.ActiveSystemChanged
        If treeSystem.ActiveSystem Is Nothing Then
            gcSystem.DataSource = Nothing
        Else
            ' The grid is bound only when the node's first child is an HvacProjectSystem. Children
            ' flagged IsDelete are skipped, and an empty result unbinds the grid.
            If treeSystem.ActiveSystem.ChildDatas.Count > 0 AndAlso TypeOf treeSystem.ActiveSystem.ChildDatas(0) Is HvacProjectSystem Then
                Dim slist As New ArrayList
                Dim oList() As TreeData = treeSystem.ActiveSystem.GetChildDatas(GetType(HvacProjectSystem))
                For Each pds In oList
                    Dim kl As HvacProjectSystem = pds
                    If kl.IsDelete Then
                        Continue For
                    End If
                    slist.Add(kl)
                Next

                If slist.Count > 0 Then
                    gcSystem.DataSource = slist
                Else
                    gcSystem.DataSource = Nothing
                End If
            Else
                gcSystem.DataSource = Nothing
            End If
        End If

        ' Adding is allowed on a node with no children or one whose first child is an
        ' HvacProjectSystem, so systems are not mixed in among other kinds of children.
        If treeSystem.ActiveSystem IsNot Nothing AndAlso (treeSystem.ActiveSystem.ChildDatas.Count = 0 OrElse TypeOf treeSystem.ActiveSystem.ChildDatas(0) Is HvacProjectSystem) Then
            btnAdd.Enabled = True
            新建回路ToolStripMenuItem.Enabled = True
        Else
            btnAdd.Enabled = False
            新建回路ToolStripMenuItem.Enabled = False
        End If

    End Sub

    Private Sub treeSystem_NodeDeleting(sender As Object, e As EventArgs) Handles treeSystem.NodeDeleting
        ' Unbinds the grid so it does not keep showing rows of the node being removed.
        gcSystem.DataSource = Nothing
    End Sub

    Private Function NewCodeName() As String
        Dim acSys As AzSystemBase = treeSystem.ActiveSystem
        Dim specName As String = acSys.Parent.Name '上级节点名称
        Dim lpName As String = acSys.Name
        If TypeOf acSys Is HvacProjectSystem Then
            gcSystem.DataSource = acSys.ChildDatas
            Dim des = New ElectricProjectSystem(SystemManager, "", 0)
        End If

        ' The index is fixed at 1, so the result is the active node's Tag followed by "1", e.g.
        ' Tag "K" gives "K1".
        Dim index As Integer = 1
        Dim maxtag As String = acSys.Tag & index
        Return maxtag
    End Function

    Private Sub btnCopyCircuit_Click(sender As Object, e As EventArgs) Handles btnCopyCircuit.Click, 复制回路ToolStripMenuItem.Click
        Dim row() = gvSystem.GetSelectedRows()
        If row.Length = 0 Then
            MessageBox.Show(Me, "未选择回路", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim lst As ArrayList = gcSystem.DataSource
        ' Each selected row is copied, named with its source's next name, and added under the
        ' source's parent and to the grid list.
        For Each ri In row
            Dim pds As AzSystemBase = gvSystem.GetRow(ri)
            Dim des As New HvacProjectSystem(SystemManager, "", 0)
            des.CopyFrom(pds)
            des.Name = pds.GetNextSystemName(False)
            pds.Parent.AddChildData(des, True)
            lst.Add(des)
        Next
        gvSystem.RefreshData()
    End Sub

    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click, 上移ToolStripMenuItem.Click
        If Me.gvSystem.IsFirstRow Then
            MessageBox.Show(Me, "当前回路已是第一行，无法向上移动!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim currentSystem As HvacProjectSystem = gvSystem.GetFocusedRow()
        Dim upSystem As HvacProjectSystem = gvSystem.GetRow(gvSystem.GetPrevVisibleRow(gvSystem.FocusedRowHandle))

        ' The grid list is changed only when the parent's SwopData succeeds. Removing the current
        ' row and inserting it at the upper row's index puts it first: [A,B,C] with C focused
        ' becomes [A,B], then [A,C,B].
        If currentSystem.Parent.SwopData(currentSystem, upSystem) Then
            Dim lst As ArrayList = gvSystem.DataSource
            lst.Remove(currentSystem)
            lst.Insert(lst.IndexOf(upSystem), currentSystem)

            gvSystem.RefreshData()
            ' Focus follows the moved row.
            gvSystem.MovePrev()
        End If

    End Sub

    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click, 下移ToolStripMenuItem.Click
        If Me.gvSystem.IsLastRow Then
            MessageBox.Show(Me, "当前回路已是最后一行，无法向下移动!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim currentSystem As HvacProjectSystem = gvSystem.GetFocusedRow()
        Dim downSystem As HvacProjectSystem = gvSystem.GetRow(gvSystem.GetNextVisibleRow(gvSystem.FocusedRowHandle))

        ' Here the lower row is removed and inserted at the current row's index: [A,B,C] with A
        ' focused becomes [A,C], then [B,A,C].
        If currentSystem.Parent.SwopData(currentSystem, downSystem) Then
            Dim lst As ArrayList = gcSystem.DataSource
            lst.Remove(downSystem)
            lst.Insert(lst.IndexOf(currentSystem), downSystem)

            gvSystem.RefreshData()
            gvSystem.MoveNext()
        End If

    End Sub

    Private Sub gvSystem_CustomRowCellEdit(sender As Object, e As CustomRowCellEditEventArgs) Handles gvSystem.CustomRowCellEdit
        ' Rebuilds the system-type list from the focused row's speciality, and switches the
        ' material list by the speciality's enum name.
        If e.Column.FieldName = "专业" Then
            Dim sys As AzSystemBase = gvSystem.GetFocusedRow()
            If sys Is Nothing Then
                Return
            End If
            riCboSystemType.Items.Clear()
            riCboSystemType.Items.AddRange(ComponentMethod.GetSystemTypes(sys.SpecialityType))
            Me.GvSystemRowHeadShow(sys.SpecialityType.ToString)
        ElseIf e.Column.FieldName = "材质" Then

        End If
    End Sub

    Private Sub gvSystem_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles gvSystem.SelectionChanged
        ' With more than one row selected, add, copy and the moves are disabled while delete stays
        ' usable; one or no selection enables everything again.
        If gvSystem.GetSelectedRows().Length > 1 Then
            btnAdd.Enabled = False
            btnCopyCircuit.Enabled = False
            btnMoveDown.Enabled = False
            btnMoveUp.Enabled = False
        Else
            btnAdd.Enabled = True
            btnCopyCircuit.Enabled = True
            btnDelete.Enabled = True
            btnMoveDown.Enabled = True
            btnMoveUp.Enabled = True
        End If
    End Sub

    Private Sub sbtnUpdateAttribute_Click(sender As Object, e As EventArgs) Handles sbtnUpdateAttribute.Click
        Dim updateFrm As New UpdateSystemAttrFrm(AzSpecialityCategory.通风空调)
        ' The dialog returns a field label and a text value, which are applied to every selected
        ' row.
        If updateFrm.ShowDialog(New PeltaTia.WindowsHandler) = DialogResult.OK Then
            Select Case updateFrm.SelectText
                Case "材质"
                    Dim selectRowList() As Integer = gvSystem.GetSelectedRows()
                    For Each ri As Integer In selectRowList
                        Dim ccSys As HvacProjectSystem = gvSystem.GetRow(ri)
                        ccSys.Material = updateFrm.SelectValue
                    Next
                Case "分类"
                    Dim selectRowList() As Integer = gvSystem.GetSelectedRows()
                    For Each ri As Integer In selectRowList
                        Dim ccSys As HvacProjectSystem = gvSystem.GetRow(ri)
                        ' Enum.Parse needs the value to be an AirDuctPressureLevel member name and
                        ' throws otherwise.
                        ccSys.PressureLevel = System.Enum.Parse(GetType(AirDuctPressureLevel), updateFrm.SelectValue)
                    Next
                Case "是否刷漆"
                    Dim selectRowList() As Integer = gvSystem.GetSelectedRows()
                    For Each ri As Integer In selectRowList
                        Dim ccSys As HvacProjectSystem = gvSystem.GetRow(ri)
                        ' Only "是" sets the flag; any other text clears it.
                        ccSys.IsPaint = updateFrm.SelectValue = "是"
                    Next
                Case "是否保温"
                    Dim selectRowList() As Integer = gvSystem.GetSelectedRows()
                    For Each ri As Integer In selectRowList
                        Dim ccSys As HvacProjectSystem = gvSystem.GetRow(ri)
                        ccSys.IsInsulate = updateFrm.SelectValue = "是"
                    Next
            End Select
            gvSystem.RefreshData()
        End If
        ' The dialog is disposed whether or not it returned OK.
        updateFrm.Dispose()
    End Sub
    Private Sub sbtnBulkEditing_Click(sender As Object, e As EventArgs) Handles sbtnBulkEditing.Click
        Dim batchFrm As New BulkEditingHvacFrm()
        ' The dialog reports its result through ConfirmEvent while it is still open, so the rows
        ' are updated before ShowDialog returns.
        AddHandler batchFrm.ConfirmEvent, AddressOf Me.ConfirmEvent
        batchFrm.ShowDialog(New PeltaTia.WindowsHandler)
        batchFrm.Dispose()
    End Sub
    Private Sub ConfirmEvent(ByVal m As HvacModel)
        ' A Nothing model is ignored. Otherwise the same four fields are copied onto every
        ' selected row.
        If m Is Nothing Then
            Return
        End If
        Dim ccSys As HvacProjectSystem
        Dim selectRowList() As Integer = gvSystem.GetSelectedRows()
        For Each ri As Integer In selectRowList
            ccSys = gvSystem.GetRow(ri)
            ccSys.SpecialityType = m.SpecialityType
            ccSys.SystemType = m.SystemType
            ccSys.Material = m.Material
            ccSys.HangerDiameter = m.HangerDiameter
        Next

        gvSystem.RefreshData()
    End Sub
    ''' <summary>
    ''' Shows boolean cells as "是" or "否". GetFormat returns this instance for any requested type,
    ''' so the object serves as both provider and formatter.
    ''' </summary>
    Class YesNoFormat
        Implements ICustomFormatter, IFormatProvider
        Public Function Format(format1 As String, arg As Object, formatProvider As IFormatProvider) As String Implements ICustomFormatter.Format
            ' A truthy argument gives "是"; anything else gives "否".
            If arg Then
                Return "是"
            Else
                Return "否"
            End If
        End Function

        Public Function GetFormat(formatType As Type) As Object Implements IFormatProvider.GetFormat
            Return Me
        End Function
    End Class
End Class
