' Runs as a Revit external-event handler that, for each model listed on the form, calls the form's
' SaveCptTypeRevit inside a transaction and reports the outcome. Linked models are unloaded,
' opened as their own document, edited, saved, closed and reloaded. The host model is edited in
' place. Results are joined into one message shown after the loop.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLib
Imports System.Windows.Forms

Public Class ExecuteEventClassificationOfChange_GALROLIN
    Implements IExternalEventHandler
    Friend Property ClassFrm As AZClassificationSortShow3DFrm_GALROLIN = Nothing
    ''' <summary>
    ''' When True, success entries are left out of the message, but failures are still listed and
    ''' the form is closed at the end.
    ''' </summary>
    Friend Property IsCloseFrm As Boolean = False
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc As Document = app.ActiveUIDocument.Document
        Dim successStr As String = String.Empty
        ' ListRevitLinkDoc is replaced inside the loop, but For Each keeps walking the list it
        ' started with.
        For Each link As RevitLinkDocument In ClassFrm.ListRevitLinkDoc
            If link.IsLinkType Then
                Dim linkType As RevitLinkType = TryCast(doc.GetElement(link.linkTypeId), RevitLinkType)
                Dim linkPath As String = link.PathName
                Dim linkDb As Document = Nothing
                Dim trans As Transaction = Nothing
                Try
                    ' The link is unloaded before its path is opened, so the linked file can be
                    ' edited as its own document.
                    linkType.Unload(New DefaultLoad())
                    linkDb = app.Application.OpenDocumentFile(linkPath)
                    trans = New Transaction(linkDb, "Dotn")
                    trans.Start()
                    ClassFrm.SaveCptTypeRevit(linkDb)
                    ' The commit result is kept so that the report reflects the transaction rather
                    ' than the save.
                    Dim tranStatus As Boolean = (trans.Commit = TransactionStatus.Committed)
                    linkDb.Save()
                    linkDb.Close(False)
                    linkDb = Nothing
                    RevitVersionClass.RevitLinkTypeLoad(linkType)
                    If tranStatus Then
                        If Not IsCloseFrm Then
                            successStr = String.Format("{0}{1}补偿值更改{2}", successStr, link.DocName, "、")
                        End If
                    Else
                        successStr = String.Format("{0}{1}补偿值更改失败{2}", successStr, link.DocName, "、")
                    End If
                    ' The list is rebuilt after each reload so the form holds the refreshed links.
                    Dim revitList As List(Of RevitLinkDocument) = RevitLinkCommon.GetDocAndRevitLinkModel(doc, app.Application)
                    ClassFrm.ListRevitLinkDoc = revitList

                Catch ex As Exception
                    MsgBox(ex.Message)
                    ' A started transaction is rolled back and the opened file is closed unsaved.
                    ' The link type is reloaded whichever step failed.
                    If linkDb IsNot Nothing Then
                        If trans IsNot Nothing AndAlso trans.GetStatus() = TransactionStatus.Started Then
                            trans.RollBack()
                        End If
                        linkDb.Close(False)
                    End If
                    RevitVersionClass.RevitLinkTypeLoad(linkType)
                End Try
            Else
                Dim trans As New Transaction(doc, "Dotn")
                trans.Start()
                ClassFrm.SaveCptTypeRevit(doc)
                If trans.Commit = TransactionStatus.Committed Then
                    If Not IsCloseFrm Then
                        successStr = String.Format("{0}{1}补偿值更改{2}", successStr, link.DocName, "、")
                    End If

                Else
                    successStr = String.Format("{0}{1}补偿值更改失败{2}", successStr, link.DocName, "、")
                End If

            End If

        Next
        ' Every entry ends with the separator, so the shown text keeps a trailing one before the
        ' closing mark.
        If Not String.IsNullOrEmpty(successStr) Then
            MessageBox.Show($"{successStr}！", "提示")
        End If
        If IsCloseFrm Then
            ClassFrm.Close()
        End If
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return ("修改构件的补偿值")
    End Function
End Class
