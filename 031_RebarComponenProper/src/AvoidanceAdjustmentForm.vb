Imports Autodesk.Revit.UI

''' <summary>
''' 避让调整: the modeless window of the clash adjustment. The user sets how the bar is to be bent (the pick
''' mode, the direction and the angle or slope) and clicks 调整; the picks and the change of the bar run in
''' AvoidanceAdjustmentClass, which Revit calls through m_Event and which reads these settings.
''' </summary>
Public Class AvoidanceAdjustmentForm
    Public Shared IsOpen As Boolean = False
    Public UIDoc As UIDocument
    Public newSelectMode As SelectMode = SelectMode.PickPoint
    Public m_Event As ExternalEvent

    ''' <summary>
    ''' Builds and shows the window for the document. The event is made here, in the command's API context,
    ''' because the button can reach the Revit API only through it.
    ''' </summary>
    Public Shared Sub init(UIdoc As UIDocument)
        Dim frm As New AvoidanceAdjustmentForm()
        frm.UIDoc = UIdoc
        AvoidanceAdjustmentClass.NewAvoidanceAdjustmentForm = frm
        frm.m_Event = ExternalEvent.Create(New AvoidanceAdjustmentClass)
        frm.Show(System.Windows.Forms.Control.FromHandle(FuncIxreVik.PubModule.pub_handle))
    End Sub

    Private Sub AvoidanceAdjustmentForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        IsOpen = True
    End Sub

    Private Sub RadioButtonPoint_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPoint.CheckedChanged, RadioButtonLine.CheckedChanged
        newSelectMode = If(RadioButtonLine.Checked, SelectMode.PickLine, SelectMode.PickPoint)
    End Sub

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton5.CheckedChanged, RadioButton6.CheckedChanged
        ComboBoxEdit1.Enabled = RadioButton5.Checked
        ComboBoxEdit2.Enabled = RadioButton6.Checked
    End Sub

    Private Sub ButtonAdjust_Click(sender As Object, e As EventArgs) Handles ButtonAdjust.Click
        m_Event.Raise()
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub AvoidanceAdjustmentForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        IsOpen = False
    End Sub
End Class
