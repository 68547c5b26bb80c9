' Runs a model change inside Revit's API context. EventRaise stores a tag and raises the external
' event, and Revit later calls Execute, which hands that tag to mIObj's ChangeModel.
Imports Autodesk.Revit.UI

Public Class ComRevitEventHandler
    Implements IExternalEventHandler
    Public mIObj As Object
    Private mTag As Object
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        If mIObj Is Nothing Then Return
        If TypeOf mIObj Is IModelChangeUpdata Then
            Dim itmp As IModelChangeUpdata = mIObj
            itmp.ChangeModel(mTag)
        End If
    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName

        Return "Dialog Event"
    End Function

    Public Sub EventRaise(tag As Object)
        mTag = tag
        m_RevitExEvent.Raise()
    End Sub

End Class
