Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData

''' <summary>
''' The window of the clear-system-loop command (SpecialtySystemClear): absent from the first commit, written from
''' that command and its handler (ExecuteEventClearSystemLoop). One tab per discipline lists the project systems
''' (as the draw window SpecialtySystemDrawFrm does); "清除回路" clears the circuit number and remark of the
''' elements whose remark names the chosen system, "清除专业" clears them on every element of its discipline.
''' The handler runs on the host's thread: this window fills it and raises its external event.
''' </summary>
Public Class SpecialtySystemClearFrm
    Inherits Form

    Private ReadOnly mEveClear As ExecuteEventClearSystemLoop
    Private ReadOnly mExEvent As Autodesk.Revit.UI.ExternalEvent
    Friend WithEvents tcSystemLoop As New TabControl With {.Dock = DockStyle.Fill}
    Friend WithEvents tvElectr As New RaldaZa.AzCommon3D.SystemListControl With {.Dock = DockStyle.Fill}
    Friend WithEvents tvPlumbing As New RaldaZa.AzCommon3D.SystemListControl With {.Dock = DockStyle.Fill}
    Friend WithEvents tvHvac As New RaldaZa.AzCommon3D.SystemListControl With {.Dock = DockStyle.Fill}
    Friend WithEvents btnClearLoop As New Button With {.Text = "清除回路", .Dock = DockStyle.Bottom}
    Friend WithEvents btnClearSpec As New Button With {.Text = "清除专业", .Dock = DockStyle.Bottom}

    Public Property ElecSystemManager As AzSystemManager
        Get
            Return tvElectr.SystemManager
        End Get
        Set(value As AzSystemManager)
            tvElectr.SystemManager = value
        End Set
    End Property

    Public Property PlumbingSystemManager As AzSystemManager
        Get
            Return tvPlumbing.SystemManager
        End Get
        Set(value As AzSystemManager)
            tvPlumbing.SystemManager = value
        End Set
    End Property

    Public Property HvacSystemManager As AzSystemManager
        Get
            Return tvHvac.SystemManager
        End Get
        Set(value As AzSystemManager)
            tvHvac.SystemManager = value
        End Set
    End Property

    Public Sub New(eveClear As ExecuteEventClearSystemLoop)
        mEveClear = eveClear
        mExEvent = Autodesk.Revit.UI.ExternalEvent.Create(mEveClear)
        Me.Text = "系统回路清除"
        Me.Size = New Size(260, 520)
        For Each tv In {tvElectr, tvPlumbing, tvHvac}
            tv.ShowProjectSystem = True
        Next
        AddPage("电气", tvElectr)
        AddPage("给排水", tvPlumbing)
        AddPage("暖通", tvHvac)
        Me.Controls.Add(tcSystemLoop)
        Me.Controls.Add(btnClearLoop)
        Me.Controls.Add(btnClearSpec)
    End Sub

    Private Sub AddPage(name As String, tv As Control)
        Dim tp As New TabPage(name)
        tp.Controls.Add(tv)
        tcSystemLoop.TabPages.Add(tp)
    End Sub

    Private Sub btnClearLoop_Click(sender As Object, e As EventArgs) Handles btnClearLoop.Click
        RaiseClear(False)
    End Sub

    Private Sub btnClearSpec_Click(sender As Object, e As EventArgs) Handles btnClearSpec.Click
        RaiseClear(True)
    End Sub

    ''' <summary>Hands the chosen system of the open tab to the handler and raises it.</summary>
    Private Sub RaiseClear(isClearSpec As Boolean)
        Dim tv As RaldaZa.AzCommon3D.SystemListControl = {tvElectr, tvPlumbing, tvHvac}(tcSystemLoop.SelectedIndex)
        Dim sys As AzSystemBase = TryCast(tv.ActiveSystem, AzSystemBase)
        If sys Is Nothing OrElse sys.ID = 0 Then
            MessageBox.Show("请选中你要清除的系统", "提醒")
            Exit Sub
        End If
        mEveClear.SystemLoopDic = New Dictionary(Of String, String) From {
            {"专业", [Enum].GetName(GetType(AzSpecialityType), sys.SpecialityType)}}
        mEveClear.IsClearSpec = isClearSpec
        mEveClear.ElecId = sys.ID
        mExEvent.Raise()
    End Sub

    Private Sub SpecialtySystemClearFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        mExEvent.Dispose()
    End Sub
End Class
