' Deletes the elements in idlist from the active document within one transaction when Revit raises
' this external event; idlist must be assigned first.
Imports System.Collections.Generic
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI


Public Class DeleteEventHandler
    Implements IExternalEventHandler

    Public idlist As List(Of ElementId)
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc = app.ActiveUIDocument.Document
        Dim trans As New Transaction(doc, DictionaryHelper.GetString(19098))
        Try
            trans.Start()
            doc.Delete(idlist)
            trans.Commit()
        Catch
            ' Rolls back only a transaction that actually started, then rethrows the original
            ' exception.
            If trans.GetStatus() = TransactionStatus.Started Then trans.RollBack()
            Throw
        Finally
            trans.Dispose()
        End Try

    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return DictionaryHelper.GetString(66154)
    End Function
End Class
