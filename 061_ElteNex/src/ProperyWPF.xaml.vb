' Embeds a PropertyFrm Windows Forms form, built from the Revit application object, inside this
' WPF control, and gives the control to Revit as a dockable pane that starts docked on the left.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Interop

Public Class ProperyWPF
    Implements IDockablePaneProvider
    Dim pro As PropertyFrm
    Public Sub New(ByVal uiApp As UIControlledApplication)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        pro = New PropertyFrm(uiApp)
        ' A form that is still top-level cannot be set as a child of another host.
        pro.TopLevel = False
        pro.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        windowsFormsHost1.Child = pro

    End Sub

    Public Sub SetupDockablePane(data As DockablePaneProviderData) Implements IDockablePaneProvider.SetupDockablePane
        data.FrameworkElement = Me
        Dim dockData As New DockablePaneProviderData
        ' This pane's own state object must exist before its dock position is set.
        data.InitialState = New Autodesk.Revit.UI.DockablePaneState
        data.InitialState.DockPosition = DockPosition.Left
    End Sub
End Class
