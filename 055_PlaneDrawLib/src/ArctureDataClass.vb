' Revit command that opens the CreateBuildFrm form for the Building view kind. It calls
' ExterEventHandler.Register, gives a new form the active document and UI document, sets whichView
' to ViewName.Building, and shows the form modelessly with the Revit main window as its owner.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitDevHelper
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class ArctureDataClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ExterEventHandler.Register()
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim handle As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
        Dim frm As New CreateBuildFrm
        frm.doc = doc
        frm.uidoc = uidoc
        Dim vn As New ViewName
        frm.whichView = vn.Building

        ' When IsFromOpen returns True the form is not shown, and the command still returns
        ' Succeeded.
        If ((IsFromOpen(frm))) = False Then
            frm.Show(control.FromHandle(handle))
        End If

        Return Result.Succeeded
    End Function
End Class
