Imports Autodesk.Revit.UI

Partial Public Class GirderBandedGridViewWpf
    Inherits Global.System.Windows.Controls.UserControl
    Implements IDockablePaneProvider

End Class
