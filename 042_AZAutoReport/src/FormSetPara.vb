Partial Public Class FormSetPara

End Class
