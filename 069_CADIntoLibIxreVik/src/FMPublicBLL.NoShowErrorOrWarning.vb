Imports Autodesk.Revit.DB

Namespace Global.AZFMRevit
    ''' <summary>
    ''' NoShowErrorOrWarning, which the wall conversion (WallSetForm, WallDisConfirmation) calls through FMPublicBLL: the
    ''' failure handling without a dialog that RevitCPUClass.NoShowErrorOrWarning sets.
    ''' </summary>
    Partial Public Class FMPublicBLL
        Public Shared Sub NoShowErrorOrWarning(ByRef transaction As Transaction, ByVal m_doc As Document)
            Global.CADIntoLibIxreVik.RevitCPUClass.NoShowErrorOrWarning(transaction, m_doc)
        End Sub
    End Class
End Namespace
