' What 025 CheckRvt's model check asks of the single progress bar (through 056's ProgressClass.run): whether the
' user has cancelled the run.
Namespace Progress
    Partial Public NotInheritable Class SingleProgress
        ''' <summary>True once the user has cancelled the run that Start began.</summary>
        Public Shared ReadOnly Property IsCancelled As Boolean
            Get
                Try
                    host.ThrowIfCancelled()
                    Return False
                Catch ex As Exceptions.ProgressException
                    Return True
                End Try
            End Get
        End Property
    End Class
End Namespace
