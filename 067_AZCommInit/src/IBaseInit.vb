' Declares an initialization contract that receives a Revit UI entry point, project and system
' databases, and a path.
Imports Autodesk.Revit.UI
Imports RaldaZa.NetExtension.Interface

Public Interface IBaseInit
    Sub ExeInit(ByVal uiApp As UIApplication, ByVal projerDb As ISqlDB, ByVal systemDb As ISqlDB, ByVal sysPath As String)
    ''' <summary>
    ''' Overload that takes ExternalCommandData, which Revit passes to external commands, in place
    ''' of UIApplication.
    ''' </summary>
    Sub ExeInit(ByVal comData As ExternalCommandData, ByVal projerDb As ISqlDB, ByVal systemDb As ISqlDB, ByVal sysPath As String)
End Interface
