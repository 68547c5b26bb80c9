' RebarEngine.CategoryConverRuleClass: the rules that sort member types into rebar categories by key words in their
' names; absent from the tree, written from its callers (028 PubModule, 031 CategoryConversion and CategoryRuleForm),
' with only the member the build calls.

Public Class CategoryConverRuleClass
    ''' <summary>
    ''' 加载归类规则: the rows of tbl_category_sort_rules, each as {category (Id), name (名称), key words (Key, upper
    ''' case)}, in the table's order. The collection is emptied first.
    ''' </summary>
    Public Shared Sub LoadCategoryConverTypeRules(ByRef typeRuleCol As Collection)
        typeRuleCol = New Collection
        Dim ds As DataSet = SqlRebarData.Load_tbl_category_sort_rules()
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return
        For Each row As DataRow In ds.Tables(0).Rows
            typeRuleCol.Add(New String() {row("Id").ToString, row("名称").ToString, row("Key").ToString.ToUpper})
        Next
    End Sub
End Class
