' Revit form whose checkboxes hold dimension options, with the drawing done by a handler run
' through an ExternalEvent. Load sets the default options, gives the handler the documents and
' this form, and creates the event. The button raises the event. Closing disposes the event and
' returns focus to Revit.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func.Extension
Imports Func.Method
Public Class DrawDimensions

    Public uidoc As UIDocument = Nothing
    Public m_Handler As DrawDimensionsProlife
    Public m_ExEvent As ExternalEvent

    Public Declare Function SetActiveWindow Lib "user32.dll" (ByVal hwnd As IntPtr) As IntPtr
    Public Declare Function SetForegroundWindow Lib "user32.dll" (ByVal hwnd As IntPtr) As Boolean
    Public Declare Sub keybd_event Lib "user32.dll" (ByVal bVk As Keys, ByVal bScan As Byte, ByVal dwFlags As UInteger, ByVal dwExtraInfo As UInteger)

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Dim doc As Document = uidoc.Document
        ' Raise only queues the handler, which Revit runs later in its API context.
        m_ExEvent.Raise()
    End Sub
    Private Sub DrawDimensions_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        m_ExEvent.Dispose()
        Dim hwnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        SetActiveWindow(hwnd)
        SetForegroundWindow(hwnd)
        ' Flag 0 presses Escape and flag 2 releases it, sent to the Revit window just brought to
        ' the front; the pair is sent twice with a short pause.
        keybd_event(Keys.Escape, 0, 0, 0)
        keybd_event(Keys.Escape, 0, 2, 0)
        System.Threading.Thread.Sleep(100)
        keybd_event(Keys.Escape, 0, 0, 0)
        keybd_event(Keys.Escape, 0, 2, 0)
    End Sub
    Private Sub DrawDimensions_Load(sender As Object, e As EventArgs) Handles Me.Load
        TopCB.Checked = False
        ButtonCB.Checked = True
        LeftCB.Checked = True
        RightCB.Checked = False
        DimensionCB.Checked = True
        MaskantCB.Checked = False
        m_Handler = New DrawDimensionsProlife
        m_Handler.uidoc = uidoc
        m_Handler.doc = doc
        ' The handler reads the checkbox states back from this form.
        m_Handler.dataClass = Me
        m_ExEvent = ExternalEvent.Create(m_Handler)
    End Sub
End Class
