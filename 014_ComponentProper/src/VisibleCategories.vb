' Runs the licence check twice, then inside a transaction named "11" collects the ids of the
' OST_Viewers elements in the active view into a list and commits. The shown steps make no edits
' to the document between Start and Commit.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class VisibleCategories
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.CheckDog() Then
        Else
            Return Result.Failed
        End If
        ' A second, identical CheckDog call; a False from either check returns Failed.
        If WELSAVIOLockClass.CheckDog() Then
        Else
            Return Result.Failed
        End If
        Dim uiapp As UIApplication = commandData.Application
        Dim doc As Document = uiapp.ActiveUIDocument.Document
        Dim dd As Transaction = New Transaction(doc, "11")
        ' Under TransactionMode.Manual the command opens its own transaction, and it is committed
        ' before Execute returns.
        dd.Start()
        ' Passing the active view's id limits the collector to elements visible in that view.
        Dim asd = New FilteredElementCollector(doc, doc.ActiveView.Id)
        asd.OfCategory(BuiltInCategory.OST_Viewers)
        Dim floors As List(Of ElementId) = New List(Of ElementId)()

        For Each floor1 As Element In asd
            floors.Add(floor1.Id)
        Next

        Dim rrr As Color = New Color(255, 102, 102)

        dd.Commit()
        Return Result.Succeeded
    End Function
End Class
