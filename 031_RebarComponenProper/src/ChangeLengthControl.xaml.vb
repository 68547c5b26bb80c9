' Hosts this WPF page in Revit as a dockable pane: SetupDockablePane supplies the page itself as
' the pane's content, starts it floating and tabs it behind the built-in Properties palette.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.Revit.UI
Public Class ChangeLengthControl : Inherits Page
    Implements IDockablePaneProvider
    Public Sub SetupDockablePane(ByVal data As DockablePaneProviderData) Implements IDockablePaneProvider.SetupDockablePane
        data.FrameworkElement = CType(Me, FrameworkElement)
        Dim m_myData As New DockablePaneProviderData
        data.InitialState = New DockablePaneState
        data.InitialState.DockPosition = DockPosition.Floating
        data.InitialState.TabBehind = DockablePanes.BuiltInDockablePanes.PropertiesPalette

    End Sub

    Public Sub New()

        ' 此调用是 InitializeComponent 所必需的。
        InitializeComponent()

    End Sub

End Class
