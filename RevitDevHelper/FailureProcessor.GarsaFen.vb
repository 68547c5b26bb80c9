Imports Autodesk.Revit.DB

''' <summary>
''' FailureProcessor, which 015 (its one-click join), 013 and 055 call and the tree lacks, written from its callers:
''' NoShowErrorOrWarning makes the transaction handle its failures without showing them: warnings are dismissed, and
''' when an error is left the transaction is rolled back.
''' </summary>
Public Class FailureProcessor
    Implements IFailuresPreprocessor

    Public Shared Sub NoShowErrorOrWarning(ByVal tran As Transaction, ByVal doc As Document)
        Dim options As FailureHandlingOptions = tran.GetFailureHandlingOptions()
        options.SetFailuresPreprocessor(New FailureProcessor())
        tran.SetFailureHandlingOptions(options)
    End Sub

    Public Function PreprocessFailures(ByVal failuresAccessor As FailuresAccessor) As FailureProcessingResult Implements IFailuresPreprocessor.PreprocessFailures
        Dim hasError As Boolean = False
        For Each failure As FailureMessageAccessor In failuresAccessor.GetFailureMessages()
            If failure.GetSeverity() = FailureSeverity.Warning Then
                failuresAccessor.DeleteWarning(failure)
            Else
                hasError = True
            End If
        Next
        Return If(hasError, FailureProcessingResult.ProceedWithRollBack, FailureProcessingResult.Continue)
    End Function
End Class
