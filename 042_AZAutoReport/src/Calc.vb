Partial Class Calc

End Class
