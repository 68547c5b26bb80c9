' Selects a stored list of elements in the active UI document as a Revit external event, first
' making sure a 3D view is active. init must be called before the event is raised so that the
' document and command title are set, and mListElem must be filled by the caller. Execute acts
' only when the title matches the element-type resource string. If the active view is not 3D, it
' creates a 3D view inside a transaction, makes that view active, and then applies the selection.
Imports Func
Public Class CategoryConverEventHandler
    Implements Autodesk.Revit.UI.IExternalEventHandler
    Private commandData As Autodesk.Revit.UI.ExternalCommandData
    Private m_doc As Autodesk.Revit.DB.Document = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private mCommandTitle As String = ""
    ''' <summary>
    ''' Filled by the caller before the event is raised; these are the ids that Execute selects.
    ''' </summary>
    Public mListElem As List(Of Autodesk.Revit.DB.ElementId) = Nothing
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        ' A title that matches no case falls through, and the handler does nothing.
        Select Case mCommandTitle
            Case My.Resources.Strings_Run_Resource.Trans_Dialog_SetElemType
                If m_doc.ActiveView.ViewType = Autodesk.Revit.DB.ViewType.ThreeD Then
                    Call RevitLib.RevitVersionClass.SetSelectElemIds(app.ActiveUIDocument, mListElem)


                Else
                    Dim tran As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(doc, My.Resources.Strings_Run_Resource.Caption_CuttingSizeView)
                    Dim mView As Autodesk.Revit.DB.View3D = Nothing
                    Try

                        tran.Start()
                        mView = RevitLib.Part3DViewClass.Create3DView(doc, My.Resources.Strings_Run_Resource.Caption_CuttingSizeView, True)

                    Catch ex As Exception
                        ' On failure, the open transaction is rolled back and the message is
                        ' shown; the early return skips the view switch and the selection.
                        If tran.HasStarted() AndAlso Not tran.HasEnded() Then tran.RollBack()
                        Autodesk.Revit.UI.TaskDialog.Show(GetName(), ex.Message)
                        Return
                    Finally
                        ' On success, Finally commits, so the new 3D view exists in the document
                        ' before it is made active.
                        If tran.HasStarted() AndAlso Not tran.HasEnded() Then tran.Commit()

                    End Try

                    ' Switching the active view happens after the commit, outside any transaction.
                    app.ActiveUIDocument.ActiveView = mView

                    Call RevitLib.RevitVersionClass.SetSelectElemIds(app.ActiveUIDocument, mListElem)


                End If


        End Select


    End Sub
    Public Sub init(cmd As Autodesk.Revit.UI.ExternalCommandData, m_doc As Autodesk.Revit.DB.Document, mCommandTitle As String)
        Me.commandData = cmd
        Me.m_doc = m_doc
        Me.m_app = m_doc.Application
        Me.mCommandTitle = mCommandTitle

    End Sub
    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return My.Resources.Strings_Run_Resource.Caption_HookSelectSysFamily
    End Function
End Class
