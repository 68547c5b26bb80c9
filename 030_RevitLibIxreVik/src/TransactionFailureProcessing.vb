''' <summary>
''' What FailureHandler does when a transaction meets an error: None lets the host go on as usual, Delete removes the
''' failing elements and commits, Cancel rolls the transaction back.
''' </summary>
Public Enum TransactionFailureProcessing
    None = 0
    Delete = 1
    Cancel = 2
End Enum
