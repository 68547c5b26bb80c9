' The member of ProgressClass that 025 CheckRvt's model check (InspectDocumentExFrm) reads between its checks.
Partial Public Class ProgressClass
    ''' <summary>False once the user has cancelled the progress bar: the check then stops.</summary>
    Public ReadOnly Property run As Boolean
        Get
            Return Not BaseControlLib.Progress.SingleProgress.IsCancelled
        End Get
    End Property
End Class
