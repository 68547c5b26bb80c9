' Launches the street lamp change window after the EHV check passes, no other form is registered
' on the shared handler, and CheckViewPlan accepts the current view. The command then logs itself,
' loads the drawing data through RevitDwgClass, prepares the command's cache, and initialises the
' form with the collections that RevitDwgClass gathered.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports FuncIxreVik
Imports LockClass
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class StreetLampChangeCmd
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.IsCheckMajor(SpecialtyProductEnum.EHV).Item1 = False Then
            Return Result.Failed
        End If
        Dim uiApp As UIApplication = commandData.Application

        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then


            Return Result.Failed

        End If

        ' The document passed here is the one held in FuncIxreVik.PubModule, not one read from
        ' commandData.
        If Not ComponentFunctionLib.RevitCPUClass.CheckViewPlan(uiApp, FuncIxreVik.PubModule.doc) Then Return Result.Failed

        LogTextClass.WriteLogText(CommandName.STREETLAMPCHANGE)
        RevitDwgClass.InitData(commandData)

        Dim Reform As New StreerLampChangeMainForm

        ' The cache is set before Init, so the form can use it while initialising.
        Cache.SetCacheData(CommandName.STREETLAMPCHANGE)

        Reform.Init(CommandName.STREETLAMPCHANGE, uiApp, RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.AllLayerCol)

        Dim parent As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle

        Reform.Show(Control.FromHandle(parent))

        ' The form is stored on the shared handler only after it is shown. From then on, the
        ' m_Form checks in this and the other commands make them return Failed.
        FuncIxreVik.PubModule.m_Handler.m_Form = Reform

        Return Result.Succeeded
    End Function


End Class
