Partial Public Class DataService

End Class
