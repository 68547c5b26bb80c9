''' <summary>
''' The statements and the row marker that FormulaForm (公式设置) names and the tree does not hold, written from their
''' uses in the form: the parameters each one is given, in order, and the columns read from its rows. The formula
''' rows are pub_cpt_formula (id, pid, qd_no, qd_name, qd_dw, qd_formula, qd_value, proname, is_query, is_cs,
''' parent_id, parent_qd_no, orderid, is_insert, as FormulaForm.Insertpub_cpt_formula writes them); a 章目 row
''' (proname zm) takes its result from the row whose id its is_cs holds. The groups are pub_cpt_gj (id, name,
''' orderid, as FormulaCopy reads them).
''' </summary>
Module FormulaFormSql
    ''' <summary>The row and its children (id, parent_id).</summary>
    Public Const SQL_CLGX_PUB_CPT_FORMULA_2 As String = "select id from pub_cpt_formula where id=? or parent_id=?"
    ''' <summary>Deletes one row (id).</summary>
    Public Const SQL_CLGX_PUB_CPT_FORMULA As String = "delete from pub_cpt_formula where id=?"
    ''' <summary>After a row is deleted: 章目 rows that took their result from it, or sat under it, lose the link (id, id).</summary>
    Public Const SQL_UPDATE_CLGX_PUB_CPT_FORMULA_BY_ID As String = "update pub_cpt_formula set is_cs=0, parent_qd_no='' where proname='zm' and (is_cs=? or parent_id=?)"
    ''' <summary>One row: its kind (pro) and is_cs (id).</summary>
    Public Const SQL_CLGX_PUB_CPT_FORMULA_BY_ID As String = "select id, proname as pro, is_cs from pub_cpt_formula where id=?"
    ''' <summary>The number of the row whose id a 章目 row's is_cs holds (id), under the name GetParentNo reads.</summary>
    Public Const SQL_CPT_FORMULA_BY_ID As String = "select qd_no as EWrqwSFwxPJ112O from pub_cpt_formula where id=?"
    ''' <summary>One row's kind, is_cs and result (id).</summary>
    Public Const SQL_CLGX_PUB_CPT_FORMULA_RESULT As String = "select proname as pro, is_cs, qd_value as result from pub_cpt_formula where id=?"
    ''' <summary>A row's result and formula (result, formula, id).</summary>
    Public Const SQL_UPDATE_CLGX_PUB_CPT_FORMULA_DETAIL As String = "update pub_cpt_formula set qd_value=?, qd_formula=? where id=?"
    ''' <summary>A row's bill or quota (qd_no, qd_name, qd_dw, result, formula, pro, is_cs, parent number, id).</summary>
    Public Const SQL_UPDATE_CLGX_PUB_CPT_FORMULA_LR_QD_DE As String = "update pub_cpt_formula set qd_no=?, qd_name=?, qd_dw=?, qd_value=?, qd_formula=?, proname=?, is_cs=?, parent_qd_no=? where id=?"
    ''' <summary>Deletes one group (id).</summary>
    Public Const SQL_DELETE_CLGX_PUB_CPT_GJ_BY_ID As String = "delete from pub_cpt_gj where id=?"
    ''' <summary>The groups in their order, by name (mc).</summary>
    Public Const SQL_GET_CLGX_PUB_CPT_GJ As String = "select name as mc from pub_cpt_gj order by orderid"
    ''' <summary>A group's order (orderid, name).</summary>
    Public Const SQL_UPDATE_CLGX_PUB_CPT_GJ_ORDERID As String = "update pub_cpt_gj set orderid=? where name=?"
    ''' <summary>
    ''' The mark in a row's kind column (column 5) of rows that are never moved and share the number of the row before
    ''' them: ForUp, the mirror of ForDown, tests the same column for "Q".
    ''' </summary>
    Public Const WsPRo_Hy As String = "Q"
End Module
