' Revit external command that opens the StairsTag form for dimensioning stair boards. It first
' registers the external event handler. The form opens only when the active view is a ViewSection
' (section or elevation); otherwise a message asks the user to switch views.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Windows
Imports PlaneDrawLib.CreateStairsFrm
Imports RevitDevHelper
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class LadderBoardDimensionClass
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ExterEventHandler.Register()
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim WinHandle As IntPtr = ComponentManager.ApplicationWindow

        ' Elevations are ViewSection instances in the Revit API, so this check accepts both
        ' elevations and sections.
        If TypeOf uiDoc.ActiveView IsNot ViewSection Then
            MsgBox("请切换到立面视图或者剖面视图！", vbInformation, "提示")
            ' Returns Succeeded even on the wrong view, so Revit shows no error.
            Return Result.Succeeded
        End If
        Dim frm As New StairsTag
        frm.doc = doc
        frm.uiDoc = uiDoc
        If PlanDrawPublicClass.IsFromOpen(frm) Then
        Else
            frm.Show(Control.FromHandle(WinHandle))
        End If
        Return Result.Succeeded
    End Function

End Class
