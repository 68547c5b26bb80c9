Imports Autodesk.Revit.DB

''' <summary>
''' The constructors of FailureProcessor (FailureProcessor.GarsaFen.vb): 015's room finishes (RoomAutoEx.NoShowErrorOrWarning)
''' make one for the document whose transaction it handles.
''' </summary>
Partial Public Class FailureProcessor
    Public Sub New()
    End Sub

    Public Sub New(ByVal doc As Document)
    End Sub
End Class
