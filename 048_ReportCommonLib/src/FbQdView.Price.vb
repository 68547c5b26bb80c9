''' <summary>
''' The price members that the custom summary table (ZdyhzView.CopyDatatable) calls for its price columns (布艺帘/卷帘/
''' 百叶帘、辅料、轨道 不含税单价) and their 总价 columns. Written from that caller. The price list they read (by item
''' code and price period) is in no table or file of the tree, so no price is known: a price cell stays empty and a
''' total is worked out from the unit prices that the row does carry.
''' </summary>
Partial Public Class FbQdView

    ''' <summary>The unit price of the item code in the price period for one price column: none is known (empty).</summary>
    Public Function GetPriceData(ByVal code As Object, ByVal priceMonth As String, ByVal priceColumn As String) As String
        Return ""
    End Function

    ''' <summary>
    ''' The formula of a row's total price: the sum of its numeric unit prices (columns named …单价) times its quantity
    ''' (the column named …数量, 1 without one), e.g. "(12.5+3)*2". Empty when the row carries no unit price.
    ''' </summary>
    Public Function ReplaceFormula(ByVal code As Object, ByVal dicPriceMark As Dictionary(Of String, String)) As String
        Dim prices = dicPriceMark.Where(Function(kv) kv.Key.Contains("单价") AndAlso IsNumeric(kv.Value)).Select(Function(kv) CDbl(kv.Value).ToString(Globalization.CultureInfo.InvariantCulture)).ToList()
        If prices.Count = 0 Then Return ""
        Dim quantity = dicPriceMark.Where(Function(kv) kv.Key.Contains("数量") AndAlso IsNumeric(kv.Value)).Select(Function(kv) CDbl(kv.Value).ToString(Globalization.CultureInfo.InvariantCulture)).FirstOrDefault()
        Return "(" & String.Join("+", prices) & ")*" & If(quantity, "1")
    End Function

    ''' <summary>The value of a total's formula, rounded as the reports round; empty for an empty formula.</summary>
    Public Function GetSumPrice(ByVal formula As String) As String
        If String.IsNullOrEmpty(formula) Then Return ""
        Using dt As New DataTable
            Return CStr(PubJssClass.CTDbl(CDbl(dt.Compute(formula, ""))))
        End Using
    End Function
End Class
