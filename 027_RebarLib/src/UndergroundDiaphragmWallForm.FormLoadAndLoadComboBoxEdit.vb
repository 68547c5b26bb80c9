' Drives the diaphragm-wall form's open and close and its floor picker. Each selectable floor is a
' pair of adjacent entries from GetRevitFloor, labelled with the floor number and both elevations.
' Load, the combo-box filler and the change handler rebuild that label the same way and match
' floors by exact text, so the format must stay identical in all three. Model changes go through
' RevitCommandManager.SendCommand(Execute), driven by shared state such as ListHideWallId and
' NewUndergroundDiaphragmWallEnum.
Imports DevExpress.XtraTreeList.Nodes
Imports RebarEngine
Imports System.Windows.Forms
Imports System.Drawing
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraEditors.Controls
Imports RebarFunc
Imports RevitLib
Imports RevitLib.EntityManager
Imports RebarLib.UndergroundDiaphragmWallModClass

Partial Public Class UndergroundDiaphragmWallForm
    Inherits System.Windows.Forms.Form
    Implements IBExcutePro

    Public WithEvents ImagePanel As Panel

    Private Sub UndergroundDiaphragmWallForm_Load(sender As Object, e As EventArgs)
        IsOpen = True
        LoadComboBoxEdit()
        ' Records which diaphragm walls are already hidden in the active view, before Execute is
        ' queued.
        Dim lst = GetRevitElementClass.GetElementByClassName(doc, "RebarLib.UndergroundDiaphragmWallClass").ToList()
        For Each item In lst
            If item.IsHidden(doc.ActiveView) = True Then
                ListHideWallId.Add(item.Id)
            End If
        Next
        RevitCommandManager.SendCommand(AddressOf Execute)
        '加载默认标准层
        If Instance IsNot Nothing Then
            Dim LstFloor = RevitLib.RevitDBOClass.GetRevitFloor(doc)
            Dim lstLev As New List(Of Level)
            ' The last floor is skipped here and in the matching loop below, since each label
            ' needs the next floor's elevation.
            For index = 0 To LstFloor.Count - 2
                Dim floor = LstFloor(index)
                Dim lev = DirectCast(doc.GetElement(floor.mElementId), Level)
                lstLev.Add(lev)
            Next
            Dim elemLevel = RevitLib.RevitFloorClass.GetElemFloorLevel(doc, Instance, lstLev)
            For index = 0 To LstFloor.Count - 2
                Dim floor = LstFloor(index)
                If elemLevel.Id = floor.mElementId Then
                    Dim downFloor = LstFloor(index + 1)
                    ' For floor "3" at 12.5 over a floor at 8, this gives
                    ' "第3标准层(12.500,8.000)标准层", the same text LoadComboBoxEdit added.
                    Dim width As String = "第" + floor.Number & "标准层(" & FormatNumber(floor.mElevation, 3) & "," & FormatNumber(downFloor.mElevation, 3) & ")标准层"
                    ComboBoxEdit1.Text = width
                    ' The Tag holds the level id as text, as ComboBoxEdit1_SelectedValueChanged
                    ' also stores it.
                    ComboBoxEdit1.Tag = elemLevel.Id.ToString()
                    Exit For
                End If
            Next
            '选中在树形图中
            For Each trnNode As TreeNode In TreeView1.Nodes
                ' There is no Exit For, so if several nodes match, the last one stays selected.
                If trnNode.Tag.ToString() = Instance.Id.ToString() Then
                    TreeView1.SelectedNode = trnNode
                End If
            Next
        End If
        If IsCloseLeftPanel = True Then
            Me.Size = New System.Drawing.Size(650, 580)
            Me.TopMost = True
            SplitContainer1.Panel1Collapsed = True
        End If
    End Sub
    Private Sub UndergroundDiaphragmWallForm_FormClosed(sender As Object, e As FormClosedEventArgs)
        IsOpen = False
        ' Sets the mode before queuing Execute, so the close-time command runs in HideWall mode.
        NewUndergroundDiaphragmWallEnum = UndergroundDiaphragmWallEnum.HideWall
        RevitCommandManager.SendCommand(AddressOf Execute)
    End Sub

    Private Sub LoadComboBoxEdit()
        Dim LstFloor = RevitLib.RevitDBOClass.GetRevitFloor(doc)
        '找到有地连墙的
        Dim Firstindex = -1
        ' Adds one item per adjacent floor pair, so the item index equals the floor index.
        For index = 0 To LstFloor.Count - 2
            Dim floor = LstFloor(index)
            Dim downFloor = LstFloor(index + 1)
            Dim width As String = "第" + floor.Number & "标准层(" & FormatNumber(floor.mElevation, 3) & "," & FormatNumber(downFloor.mElevation, 3) & ")标准层"
            ComboBoxEdit1.Properties.Items.Add(width)
            ' Only the first floor that has a diaphragm wall is recorded; later floors skip the
            ' element query.
            If Firstindex = -1 Then
                Dim elemLevel = (DirectCast(doc.GetElement(floor.mElementId), Level))
                Dim lst = GetRevitElementClass.GetElementByClassName(doc, "RebarLib.UndergroundDiaphragmWallClass", elemLevel).ToList()
                '有地连墙
                If lst.Count > 0 Then
                    Firstindex = index
                End If
            End If

        Next
        If ComboBoxEdit1.Properties.Items.Count > 0 Then
            ' If no floor has a wall, Firstindex is still -1 when assigned here.
            ComboBoxEdit1.SelectedIndex = Firstindex
        End If
    End Sub


    Private Sub ComboBoxEdit1_SelectedValueChanged(sender As DevExpress.XtraEditors.ComboBoxEdit, e As EventArgs)
        Dim LstFloor As New List(Of FloorDefinition)
        LstFloor = RevitLib.RevitDBOClass.GetRevitFloor(doc)
        Dim lstWallA = RebarPublicClass.GetAllLevels(PubModule.m_doc)
        For index = 0 To LstFloor.Count - 2
            Dim floor = LstFloor(index)
            Dim downFloor = LstFloor(index + 1)
            Dim FloorName As String = "第" + floor.Number & "标准层(" & FormatNumber(floor.mElevation, 3) & "," & FormatNumber(downFloor.mElevation, 3) & ")标准层"
            ' Finds the floor by rebuilding its label and comparing it to the combo text.
            If FloorName = ComboBoxEdit1.Text Then
                ComboBoxEdit1.Tag = floor.mElementId.ToString()
                Dim elemLevel = (DirectCast(doc.GetElement(floor.mElementId), Level))
                Dim lst = GetRevitElementClass.GetElementByClassName(doc, "RebarLib.UndergroundDiaphragmWallClass", elemLevel).ToList()
                '有地连墙
                If lst.Count = 0 Then
                    MsgBox(FloorName & "标准层，不存在地下连续墙", , "提示")
                    ' On a floor with no walls, the text goes back to the previous value, but the
                    ' Tag set above keeps the new level id.
                    sender.Text = sender.OldEditValue
                End If
                Exit For
            End If
        Next
        ' The tree is reloaded with an empty element list whether or not a floor matched or was
        ' rejected.
        LoadTreeView(New List(Of Element))
    End Sub

End Class
