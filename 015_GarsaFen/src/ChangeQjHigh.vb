' Opens ChangeQJHighForm as a modeless window and returns Succeeded at once, so all further work
' happens in the form. If IsFromOpen reports true for the new form instance, the command ends
' without showing it.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Imports RevitDevHelper
Imports System.Math
Imports ComponentFunctionLib.MetalPlateClass
Imports NetExtension.ElementExt
Imports NetExtension.WallExt
Imports Autodesk.Revit.DB.Architecture
Imports WelreMex.FamInstancExt
Imports WelreMex.FloorExt
Imports WelreMex.ReferenceExt
Imports ComponentFunctionLib.GeometryClass
Imports System.Windows.Forms
Imports System




<TransactionAttribute(TransactionMode.Manual)> _
<RegenerationAttribute(RegenerationOption.Manual)> _
<JournalingAttribute(JournalingMode.UsingCommandData)> _
Public Class ChangeQjHigh
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim frm As New ChangeQJHighForm
        If ComponentFunctionLib.GeometryClass.IsFromOpen(frm) Then
            Return Result.Succeeded
        End If
        ' The owner is the Control that FromHandle finds for the Revit process's main window
        ' handle. If none is found, the owner is Nothing and the form is shown without an owner.
        Dim mainWindowHandle = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        frm.Show(System.Windows.Forms.Control.FromHandle(mainWindowHandle))
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class
