' Hosts a Windows Forms navigation tree inside a WPF user control that Revit shows as a dockable
' pane. Revit calls SetupDockablePane to get this control and its left-docked starting state. init
' then prepares the hosted form with the current application and document, and embeds it in
' WindowsFormsHost1 only once.
Imports System.Windows
Imports System.Windows.Forms.Integration
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI


''' <summary>
''' NTreeWPF.xaml 的交互逻辑
''' </summary>
Public Class NTreeWPF
    Inherits System.Windows.Controls.UserControl
    Implements IDockablePaneProvider
    Dim m_revit As Autodesk.Revit.UI.ExternalCommandData = Nothing
    Public m_uiApp As Autodesk.Revit.UI.UIApplication = Nothing


    Public dialog As NavigationTreeForm = New NavigationTreeForm()
    Public doc As Autodesk.Revit.DB.Document = Nothing
    ''' <summary>
    ''' 类NTreeWPF的初始化
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub SetupDockablePane(data As DockablePaneProviderData) Implements IDockablePaneProvider.SetupDockablePane
        Dim wpfpane As DockablePaneProviderData
        data.FrameworkElement = Me

        wpfpane = New DockablePaneProviderData()
        data.InitialState = New DockablePaneState()
        data.InitialState.DockPosition = Autodesk.Revit.UI.DockPosition.Left
    End Sub
    Public Sub init(app As UIApplication, uidoc As UIDocument)


        ' A form closed by the user is disposed and cannot be shown again, so a fresh instance
        ' replaces it before use.
        If dialog Is Nothing OrElse dialog.IsDisposed Then
            '窗体没有初始化或者已经处置，重新创建新窗体
            '当用户点击窗体的关闭按钮的时候，这个时候的窗体就是处于处置的状态了(IsDisposed为True)，这个时候低再点击创建新窗体按钮的时候就不能创建窗体了？
            dialog = New NavigationTreeForm()
        End If
        ' Runs on every call, even when the form is already embedded, so the form always receives
        ' the current application and document.
        dialog.init(app, uidoc)

        ' When dialog.b is already True, the method returns here, so the form is never re-parented
        ' into the host a second time.
        If dialog.b = True Then '如果已经注入窗体了，则直接退出函数
            Return
        End If
        ' A Form must be non-top-level before it can be the child of a host control, and its
        ' border is removed so it fills the pane.
        dialog.TopLevel = False
        dialog.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.WindowsFormsHost1.Child = dialog
        '将窗体注入窗体标识设置为True
        dialog.b = True
    End Sub
End Class
