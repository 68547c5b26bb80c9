' Embeds a Windows Forms calculation form in a WPF page so Revit can show it as a dockable pane,
' first docked on the right.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.Revit.UI
Imports System.Windows.Forms.Integration

Partial Public Class SingleElemCalcWPF
    Inherits Page
    Implements IDockablePaneProvider

    Private pro As AZSingleElemCalcFrm
    Public Sub New(uiApp As UIControlledApplication)
        InitializeComponent()
        pro = New AZSingleElemCalcFrm(uiApp)
        ' A top-level form cannot sit inside another control, so this must be off before the form
        ' becomes the host's child.
        pro.TopLevel = False
        pro.FormBorderStyle = Forms.FormBorderStyle.None
        windowsFormsHost1.Child = pro
    End Sub

    Public Sub SetupDockablePane(data As Autodesk.Revit.UI.DockablePaneProviderData) Implements Autodesk.Revit.UI.IDockablePaneProvider.SetupDockablePane
        data.FrameworkElement = Me

        Dim state As New DockablePaneProviderData
        data.InitialState = New DockablePaneState()
        data.InitialState.DockPosition = DockPosition.Right
    End Sub
End Class
Partial Public Class SingleElemCalcWPF1
    Inherits Page
End Class
