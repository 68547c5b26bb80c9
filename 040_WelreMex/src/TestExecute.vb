' Test command that edits the first Revit link: it unloads and deletes that link, opens the linked
' file as its own document, copies the host's first wall into it and saves, then links the same
' file back with a new instance. All three phases share the path read from the link before it is
' unloaded.
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Imports RevitDevHelper
Imports AnalogButton
<Transaction(TransactionMode.Manual)>
Public Class TestExecute
    Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument
    Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument
        ExterEventHandler.Register()
        Dim PickF = New SelectFilter(New List(Of Type) From {GetType(Autodesk.Revit.DB.ModelArc), GetType(Wall)})
        copyTest()
        Return Result.Succeeded
    End Function
    Private Sub copyTest()
        ' Only the first link instance the collector returns is used. With no links or no walls,
        ' nothing is done.
        Dim ele As Element = (From item As Element In New FilteredElementCollector(doc).OfClass(GetType(RevitLinkInstance))).FirstOrDefault()
        If ele Is Nothing OrElse New FilteredElementCollector(doc).OfClass(GetType(Wall)).FirstElement() Is Nothing Then Return
        ' The path is read here, while the link is still loaded; it is the only handle used later
        ' to open and relink the file.
        Dim de As Document = TryCast(ele, RevitLinkInstance).GetLinkDocument
        Dim filepath As String = de.PathName
        Dim rellink As RevitLinkType = TryCast(doc.GetElement(TryCast(ele, RevitLinkInstance).GetTypeId), RevitLinkType)
        rellink.Unload(Nothing)

        Using ac = New Transaction(doc)
            ac.Start("copy")
            ' Both the instance and its link type are removed, so the relink later creates a fresh
            ' type.
            doc.Delete({ele.Id, ele.GetTypeId})
            ac.Commit()
        End Using

        de = doc.Application.OpenDocumentFile(filepath)
        Try
            Using ac = New Transaction(de)
                ac.Start("d")
                Dim ele2 As Element = (From item As Element In New FilteredElementCollector(doc).OfClass(GetType(Wall))).FirstOrDefault()
                ' Copies from the host into the opened file with no offset; the transaction
                ' belongs to the destination document.
                Dim ids As ICollection(Of ElementId) = ElementTransformUtils.CopyElements(doc, {ele2.Id}, de, Transform.Identity, New CopyPasteOptions())
                ac.Commit()
            End Using
            de.Save()
        Finally
            ' Runs even when copying or saving throws; False closes without saving again.
            de.Close(False)
        End Try

        Using ac = New Transaction(doc)

            ac.Start("load")
            Dim path As ModelPath = ModelPathUtils.ConvertUserVisiblePathToModelPath(filepath)
            ' False stores an absolute path for the new link.
            Dim tp As LinkLoadResult = RevitLinkType.Create(doc, path, New RevitLinkOptions(False))
            Dim ins As RevitLinkInstance = RevitLinkInstance.Create(doc, tp.ElementId)
            ac.Commit()
        End Using
    End Sub

End Class
