' Revit external command that opens one modeless ElemetHideFrm window on the active document, or
' brings an open one forward instead of creating a second.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class HideShowClass
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If ElemetHideFrm.IsOpen Then Return Result.Succeeded

        Dim doc = commandData.Application.ActiveUIDocument.Document
        Dim theForm As New ElemetHideFrm
        theForm.doc = doc

        Dim FormArray As System.Windows.Forms.FormCollection = System.Windows.Forms.Application.OpenForms
        ' Open forms are looked up by the new instance's Name, so an existing ElemetHideFrm with
        ' that name is reused and the fresh instance is discarded.
        Dim HasThisForm As System.Windows.Forms.Form = FormArray(theForm.Name)

        If HasThisForm IsNot Nothing AndAlso TypeOf HasThisForm Is ElemetHideFrm Then
            theForm.Close()
            HasThisForm.Activate()
        Else
            theForm.Show(New PeltaTia.WindowsHandler)
        End If
        Return Result.Succeeded

    End Function
End Class
