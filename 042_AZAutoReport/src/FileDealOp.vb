Partial Public Class FileDealOp

End Class
