' Passes the form's Revit document, view id and the form itself to an external-event handler, then
' raises that event so Revit runs the handler later in its API context; a timer hides Label1 after
' a delay.
Imports System.Windows.Forms
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Public Class AxisDimension

    Public doc As Document
    Public m_Handler As AxisDimensionventHandler
    Public m_ExEvent As ExternalEvent
    Public uidoc As UIDocument
    Public app As Autodesk.Revit.ApplicationServices.Application
    Public viewId As String
    ''' <summary>
    ''' Handler fields must be set before Raise, because the handler reads them only when Revit
    ''' later runs it.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        m_Handler.doc = Me.doc
        m_Handler.viewId = viewId
        m_Handler.frm = Me
        m_ExEvent.Raise() '发起外部事件
      
    End Sub

    Private Sub AxisDimension_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '实例化Handler  
        m_Handler = New AxisDimensionventHandler
        '实例化外部事件  
        m_ExEvent = ExternalEvent.Create(m_Handler)
        ' Interval is set to 3000 ms right after Start, so each tick hides Label1 about three
        ' seconds later.
        Timer1.Start()
        Timer1.Interval = 3000
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If Label1.Visible = True Then
            Label1.Visible = False
        End If

    End Sub
End Class
