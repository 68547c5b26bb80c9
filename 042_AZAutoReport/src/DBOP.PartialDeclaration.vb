Partial Public Class DBOP

End Class
