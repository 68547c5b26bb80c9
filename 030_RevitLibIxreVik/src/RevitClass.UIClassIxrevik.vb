Imports System.Linq

''' <summary>
''' What the add-in's start (038 RibbonAddClass) calls: locking and unlocking whole ribbon tabs by name.
''' </summary>
Partial Public Class RevitClass
    ''' <summary>
    ''' Enables or disables the ribbon tabs of the given names (tabs of other names are left as they are).
    ''' </summary>
    Public Shared Sub IsEnabledRibbonItem(ByVal isEnabled As Boolean, ByVal tabNames As List(Of String))
        For Each ribbonTab In Autodesk.Windows.ComponentManager.Ribbon.Tabs.Where(Function(t) tabNames.Contains(t.Name))
            ribbonTab.IsEnabled = isEnabled
        Next
    End Sub
End Class
