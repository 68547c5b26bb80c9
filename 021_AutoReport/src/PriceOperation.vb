''' <summary>
''' The price import of the water-supply report window (ChaKanReportForm's 获取价格, a button its designer half hides),
''' written from its caller; the class is not in the tree. The layout of the price file (*.csv) and the columns of the
''' table it fills (price, with its periods in tb_JiChuShuJuPriceMonth) are named nowhere in the tree, so no price is
''' imported: SetPriceData says so through the exception that the window shows.
''' </summary>
Public Class PriceOperation
    Public Sub SetPriceData(ByVal fileName As String, ByVal mode As Integer)
        Throw New NotSupportedException("价格文件的格式未知，未导入价格：" & System.IO.Path.GetFileName(fileName))
    End Sub
End Class
