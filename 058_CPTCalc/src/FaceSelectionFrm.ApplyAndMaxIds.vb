Imports Func.CommFunc
Imports SqlDbOperating
Imports DevExpress.XtraEditors
Imports CptLib

Partial Public Class FaceSelectionFrm
    Inherits System.Windows.Forms.Form

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim typenamestr As String = CType(dgvType.CurrentRow.Cells(0).Value, String)
        For Each delstr As String In m_colTempDel
            If m_colTempAdd.Contains(delstr) Then
                m_colTempAdd.Remove(delstr)
            End If
            If m_colTempCalcFace.Contains(typenamestr + delstr) Then
                m_colTempCalcFace.Remove(typenamestr + delstr)
            End If
        Next
        Dim sqlstr As String = ""
        Dim pid As Integer = 0
        If m_colCountItem.Contains(typenamestr) Then
            Dim countitem As Collection = CType(m_colCountItem.Item(typenamestr), Collection)
            If Not countitem Is Nothing AndAlso countitem.Count > 0 Then
                pid = CType(countitem.Item(1), CalcItem).pid
            End If
        End If
        If m_colTempAdd.Count > 0 AndAlso pid <> 0 Then
            Dim CountItemNewId As Integer = GetCountItemMinId()
            Dim ruleid As Integer = GetRuleMaxId()
            Dim zdyitemid As Integer = GetZdyItemMaxId()
            Dim zdyqditemid As Integer = GetZdyQDItemMaxId()
            For Each addstr As String In m_colTempAdd
                CountItemNewId -= 1
                sqlstr = "insert into CountItem(CountItemNewId,ParentId,Number,FirstItem,SecondItem,Vali,CalcNo,ItemLevel) values(@countitemnewid,@parentid,@number,0,'0',1,N'',4)"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(CountItemNewId, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(addstr, Nothing, Nothing, Nothing)
                If Not SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text) Then
                    Continue For
                End If
                ruleid += 1
                sqlstr = ""
                Dim drule As CptLib.ModelCalcRule = Nothing
                If m_colDedFormula.Contains(typenamestr) Then
                    drule = CType(m_colDedFormula.Item(typenamestr), CptLib.ModelCalcRule)
                End If
                If Not drule Is Nothing Then
                    sqlstr = "insert into CalcRule(RuleNewId,AccordingNewId,AccordingFormula,Description,Transart,TypeName,Item,Method) values(@ruleid,@accordingid,@formula,@description,0,@typename,@item,@method)"
                End If
                If sqlstr <> "" Then
                    SqlDbOperating.g_db.SqlParameters.Clear()
                    SqlDbOperating.g_db.SqlParameters.Add(ruleid, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(CountItemNewId, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(drule.formula, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(drule.description, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(typenamestr, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(addstr, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(drule.method, Nothing, Nothing, Nothing)
                    If Not SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text) Then
                        Continue For
                    End If
                End If
                If Not drule Is Nothing Then
                    sqlstr = "insert into CalcRule(RuleNewId,AccordingNewId,AccordingFormula,Description,Transart,TypeName,Item,Method) values(@ruleid,@accordingid,@formula,@description,1,@typename,@item,@method)"
                End If
                If sqlstr <> "" Then
                    SqlDbOperating.g_db.SqlParameters.Clear()
                    SqlDbOperating.g_db.SqlParameters.Add(ruleid, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(CountItemNewId, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(drule.formula, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(drule.description, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(typenamestr, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(addstr, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(drule.method, Nothing, Nothing, Nothing)
                    If Not SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text) Then
                        Continue For
                    End If
                End If
                zdyitemid += 1
                Dim NO As String = GetZdyItemDENo(pid)
                sqlstr = String.Format("insert into FormulaItemDefine(DeId,TypeId,ModelFormulaNewId,DE_No,DE_Controltext,DE_Tiptext,DE_Value,DE_EqType,DE_Equation,DE_Step,DE_Unitlist,DE_Upperlmt,DE_Lowerlmt,DE_DefaultValue,DE_Ifinput,DE_Remark) values({0},{1},'{2}',N'{3}',N'{4}',N'{5}',N'{6}',N'{7}',N'{8}',N'{9}',N'{10}',N'{11}',N'{12}',N'{13}',N'{14}',N'{15}',N'{16}')", zdyitemid, pid, "", NO, (typenamestr + addstr).Replace("'", "''"), DefaultTipText, addstr.Replace("'", "''"), "", "", "", "", zdyitemid, "")
                SqlDbOperating.g_db.SqlParameters.Clear()
                If SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text) Then
                    zdyqditemid += 1
                    Dim qdno As String = GetZdyItemQDNo(pid)
                    sqlstr = String.Format("insert into QdItemDefine(DeId,TypeId,ModelFormulaNewId,DE_No,DE_Controltext,DE_Tiptext,DE_Value,DE_EqType,DE_Equation,DE_Step,DE_Unitlist,DE_Upperlmt,DE_Lowerlmt,DE_DefaultValue,DE_Ifinput,DE_Remark) values({0},{1},'{2}',N'{3}',N'{4}',N'{5}',N'{6}',N'{7}',N'{8}',N'{9}',N'{10}',N'{11}',N'{12}',N'{13}',N'{14}',N'{15}',N'{16}')", zdyqditemid, pid, "", qdno, (typenamestr + addstr).Replace("'", "''"), DefaultTipText, addstr.Replace("'", "''"), "", "", "", "", zdyqditemid, "")
                    SqlDbOperating.g_db.SqlParameters.Clear()
                    SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                End If
            Next
        End If
        If m_colTempDel.Count > 0 Then
            For Each delstr As String In m_colTempDel
                sqlstr = "delete from CountItem where ParentId=@pid and Item=@item"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                sqlstr = "delete from CalcRule where TypeName=@pid and Item=@item"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(typenamestr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                sqlstr = "delete from FormulaItemValue where PID=@pid and DEID in (select DeId from FormulaItemDefine where DE_Controltext=@item and DE_Value=@item2)"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(typenamestr + delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                sqlstr = "delete from QdItemValue where PID=@pid and DEID in (select DeId from QdItemDefine where DE_Controltext=@item and DE_Value=@item2)"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(typenamestr + delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                sqlstr = "delete from FormulaItemDefine where DE_Controltext=@item and DE_Value=@item2"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(typenamestr + delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                sqlstr = "delete from QdItemDefine where DE_Controltext=@item and DE_Value=@item2"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(typenamestr + delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
            Next
        End If
        If Not m_colTempCalcFace Is Nothing AndAlso m_colTempCalcFace.Count > 0 Then
            Dim faceid As Integer = GetFaceItemMaxId()
            For Each cf As ComputeFaceInfo In m_colTempCalcFace
                If m_colCalcFace.Contains(cf.typename + cf.countitem) Then
                    sqlstr = "update ComputeFaceSet set CalcFace=@face where TypeName=@typename and CountItem=@countitem"
                    SqlDbOperating.g_db.SqlParameters.Clear()
                    SqlDbOperating.g_db.SqlParameters.Add(cf.face, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(cf.typename, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(cf.countitem, Nothing, Nothing, Nothing)
                Else
                    faceid += 1
                    sqlstr = "insert into ComputeFaceSet(Id,TypeName,CountItem,CalcFace) values(@id,@typename,@countitem,@face)"
                    SqlDbOperating.g_db.SqlParameters.Clear()
                    SqlDbOperating.g_db.SqlParameters.Add(faceid, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(cf.typename, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(cf.countitem, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(cf.face, Nothing, Nothing, Nothing)
                End If
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
            Next
        End If
        Me.Close()
    End Sub
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim typenamestr As String = CType(dgvType.CurrentRow.Cells(0).Value, String)
        For Each delstr As String In m_colTempDel
            If m_colTempAdd.Contains(delstr) Then
                m_colTempAdd.Remove(delstr)
            End If
            If m_colTempCalcFace.Contains(typenamestr + delstr) Then
                m_colTempCalcFace.Remove(typenamestr + delstr)
            End If
        Next
        Dim sqlstr As String = ""
        Dim pid As Integer = 0
        If m_colCountItem.Contains(typenamestr) Then
            Dim countitem As Collection = CType(m_colCountItem.Item(typenamestr), Collection)
            If Not countitem Is Nothing AndAlso countitem.Count > 0 Then
                pid = CType(countitem.Item(1), CalcItem).pid
            End If
        End If
        If m_colTempAdd.Count > 0 AndAlso pid <> 0 Then
            Dim CountItemNewId As Integer = GetCountItemMinId()
            Dim ruleid As Integer = GetRuleMaxId()
            Dim zdyitemid As Integer = GetZdyItemMaxId()
            Dim zdyqditemid As Integer = GetZdyQDItemMaxId()
            For Each addstr As String In m_colTempAdd
                CountItemNewId = CountItemNewId - 1
                sqlstr = "insert into CountItem(CountItemNewId,ParentId,Number,FirstItem,SecondItem,Vali,CalcNo,ItemLevel) values(@countitemnewid,@parentid,@number,0,'0',1,N'',4)"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(CountItemNewId, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(addstr, Nothing, Nothing, Nothing)
                If Not SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text) Then
                    Continue For
                End If
                ruleid += 1
                sqlstr = ""
                Dim drule As CptLib.ModelCalcRule = Nothing
                If m_colDedFormula.Contains(typenamestr) Then
                    drule = CType(m_colDedFormula.Item(typenamestr), CptLib.ModelCalcRule)
                End If
                If Not drule Is Nothing Then
                    sqlstr = "insert into CalcRule(RuleNewId,AccordingNewId,AccordingFormula,Description,Transart,TypeName,Item,Method) values(@ruleid,@accordingid,@formula,@description,0,@typename,@item,@method)"
                End If
                If sqlstr <> "" Then
                    SqlDbOperating.g_db.SqlParameters.Clear()
                    SqlDbOperating.g_db.SqlParameters.Add(ruleid, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(CountItemNewId, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(drule.formula, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(drule.description, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(typenamestr, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(addstr, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(drule.method, Nothing, Nothing, Nothing)
                    If Not SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text) Then
                        Continue For
                    End If
                End If
                If Not drule Is Nothing Then
                    sqlstr = "insert into CalcRule(RuleNewId,AccordingNewId,AccordingFormula,Description,Transart,TypeName,Item,Method) values(@ruleid,@accordingid,@formula,@description,1,@typename,@item,@method)"
                End If
                If sqlstr <> "" Then
                    SqlDbOperating.g_db.SqlParameters.Clear()
                    SqlDbOperating.g_db.SqlParameters.Add(ruleid, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(CountItemNewId, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(drule.formula, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(drule.description, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(typenamestr, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(addstr, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(drule.method, Nothing, Nothing, Nothing)
                    If Not SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text) Then
                        Continue For
                    End If
                End If
                zdyitemid += 1
                Dim NO As String = GetZdyItemDENo(pid)
                sqlstr = String.Format("insert into FormulaItemDefine(DeId,TypeId,ModelFormulaNewId,DE_No,DE_Controltext,DE_Tiptext,DE_Value,DE_EqType,DE_Equation,DE_Step,DE_Unitlist,DE_Upperlmt,DE_Lowerlmt,DE_DefaultValue,DE_Ifinput,DE_Remark) values({0},{1},'{2}',N'{3}',N'{4}',N'{5}',N'{6}',N'{7}',N'{8}',N'{9}',N'{10}',N'{11}',N'{12}',N'{13}',N'{14}',N'{15}',N'{16}')", zdyitemid, pid, "", NO, (typenamestr + addstr).Replace("'", "''"), DefaultTipText, addstr.Replace("'", "''"), "", "", "", "", zdyitemid, "")
                SqlDbOperating.g_db.SqlParameters.Clear()
                If SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text) Then
                    zdyqditemid += 1
                    Dim qdno As String = GetZdyItemQDNo(pid)
                    sqlstr = String.Format("insert into QdItemDefine(DeId,TypeId,ModelFormulaNewId,DE_No,DE_Controltext,DE_Tiptext,DE_Value,DE_EqType,DE_Equation,DE_Step,DE_Unitlist,DE_Upperlmt,DE_Lowerlmt,DE_DefaultValue,DE_Ifinput,DE_Remark) values({0},{1},'{2}',N'{3}',N'{4}',N'{5}',N'{6}',N'{7}',N'{8}',N'{9}',N'{10}',N'{11}',N'{12}',N'{13}',N'{14}',N'{15}',N'{16}')", zdyqditemid, pid, "", qdno, (typenamestr + addstr).Replace("'", "''"), DefaultTipText, addstr.Replace("'", "''"), "", "", "", "", zdyqditemid, "")
                    SqlDbOperating.g_db.SqlParameters.Clear()
                    SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                End If
            Next
        End If
        If m_colTempDel.Count > 0 Then
            For Each delstr As String In m_colTempDel
                sqlstr = "delete from CountItem where ParentId=@pid and Item=@item"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                sqlstr = "delete from CalcRule where TypeName=@pid and Item=@item"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(typenamestr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                sqlstr = "delete from FormulaItemValue where PID=@pid and DEID in (select DeId from FormulaItemDefine where DE_Controltext=@item and DE_Value=@item2)"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(typenamestr + delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                sqlstr = "delete from QdItemValue where PID=@pid and DEID in (select DeId from QdItemDefine where DE_Controltext=@item and DE_Value=@item2)"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(typenamestr + delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                sqlstr = "delete from FormulaItemDefine where DE_Controltext=@item and DE_Value=@item2"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(typenamestr + delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
                sqlstr = "delete from QdItemDefine where DE_Controltext=@item and DE_Value=@item2"
                SqlDbOperating.g_db.SqlParameters.Clear()
                SqlDbOperating.g_db.SqlParameters.Add(typenamestr + delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.SqlParameters.Add(delstr, Nothing, Nothing, Nothing)
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
            Next
        End If
        If Not m_colTempCalcFace Is Nothing AndAlso m_colTempCalcFace.Count > 0 Then
            Dim faceid As Integer = GetFaceItemMaxId()
            For Each cf As ComputeFaceInfo In m_colTempCalcFace
                If m_colCalcFace.Contains(cf.typename + cf.countitem) Then
                    sqlstr = "update ComputeFaceSet set CalcFace=@face where TypeName=@typename and CountItem=@countitem"
                    SqlDbOperating.g_db.SqlParameters.Clear()
                    SqlDbOperating.g_db.SqlParameters.Add(cf.face, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(cf.typename, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(cf.countitem, Nothing, Nothing, Nothing)
                Else
                    faceid += 1
                    sqlstr = "insert into ComputeFaceSet(Id,TypeName,CountItem,CalcFace) values(@id,@typename,@countitem,@face)"
                    SqlDbOperating.g_db.SqlParameters.Clear()
                    SqlDbOperating.g_db.SqlParameters.Add(faceid, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(cf.typename, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(cf.countitem, Nothing, Nothing, Nothing)
                    SqlDbOperating.g_db.SqlParameters.Add(cf.face, Nothing, Nothing, Nothing)
                End If
                SqlDbOperating.g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
            Next
        End If
        Dim index As Integer = Int32.MaxValue
        If dgvInfo.CurrentCell IsNot Nothing Then
            index = dgvInfo.CurrentCell.RowIndex
        End If
        m_isChange = False
        DataPreparation()
        If dgvInfo.RowCount - 1 >= index Then
            dgvInfo.Rows(index).Cells(0).Selected = True
        End If
    End Sub
    Private Function GetCountItemMinId() As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = ""
        sqlstr = "select min(CountItemNewId) from CountItem"
        SqlDbOperating.g_db.SqlParameters.Clear()
        If Not SqlDbOperating.g_db.QueryInterfacePara(sqlstr, ds) Then
            Return 0
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose() : ds = Nothing
            Return 0
        End If
        Dim value As Integer = 0
        If Not IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            value = CType(ds.Tables(0).Rows(0)(0), Integer)
        End If
        If value > 0 Then
            value = 0
        End If
        Return value
    End Function
    Private Function GetCountItemMaxId() As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = ""
        sqlstr = "select max(CountItemNewId) from CountItem"
        SqlDbOperating.g_db.SqlParameters.Clear()
        If Not SqlDbOperating.g_db.QueryInterfacePara(sqlstr, ds) Then
            Return 0
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose() : ds = Nothing
            Return 0
        End If
        Dim value As Integer = 1
        If Not IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            value = CType(ds.Tables(0).Rows(0)(0), Integer)
        End If
        Return value
    End Function
    Private Function GetFaceItemMaxId() As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = ""
        sqlstr = "select max(Id) from ComputeFaceSet"
        SqlDbOperating.g_db.SqlParameters.Clear()
        If Not SqlDbOperating.g_db.QueryInterfacePara(sqlstr, ds) Then
            Return 0
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose() : ds = Nothing
            Return 0
        End If
        Dim value As Integer = 0
        If Not IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            value = CType(ds.Tables(0).Rows(0)(0), Integer)
        End If
        Return value
    End Function
    Private Function GetRuleMaxId() As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = ""
        sqlstr = "select max(RuleNewId) from CalcRule where " _
                  & "TypeName<>'Pragma' and TypeName<>'Parameter' and TypeName<> 'Mode'"
        SqlDbOperating.g_db.SqlParameters.Clear()
        If Not SqlDbOperating.g_db.QueryInterfacePara(sqlstr, ds) Then
            Return 0
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose() : ds = Nothing
            Return 0
        End If
        Dim value As Integer = 1
        If Not IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            value = CType(ds.Tables(0).Rows(0)(0), Integer)
        End If
        Return value
    End Function
    Private Function GetZdyItemMaxId() As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = ""
        sqlstr = "select max(DeId) from FormulaItemDefine"
        SqlDbOperating.g_db.SqlParameters.Clear()
        If Not SqlDbOperating.g_db.QueryInterfacePara(sqlstr, ds) Then
            Return 0
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose() : ds = Nothing
            Return 0
        End If
        Dim value As Integer = 1
        If Not IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            value = CType(ds.Tables(0).Rows(0)(0), Integer)
        End If
        Return value
    End Function
    Private Function GetZdyQDItemMaxId() As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = ""
        sqlstr = "select max(DeId) from QdItemDefine"
        SqlDbOperating.g_db.SqlParameters.Clear()
        If Not SqlDbOperating.g_db.QueryInterfacePara(sqlstr, ds) Then
            Return 0
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose() : ds = Nothing
            Return 0
        End If
        Dim value As Integer = 1
        If Not IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            value = CType(ds.Tables(0).Rows(0)(0), Integer)
        End If
        Return value
    End Function
    Private Function GetZdyItemDENo(ByVal typeId As Integer) As String
        Dim sqlstr As String = "select DE_No from FormulaItemDefine where TypeId=@At order by TypeId,ModelFormulaNewId,DeId"
        Dim ds As DataSet = Nothing
        SqlDbOperating.g_db.SqlParameters.Clear()
        SqlDbOperating.g_db.SqlParameters.Add(typeId, Nothing, Nothing, Nothing)
        If Not SqlDbOperating.g_db.QueryInterfacePara(sqlstr, ds) Then
            Return CType(0, String)
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose() : ds = Nothing
            Return CType(0, String)
        End If
        Dim rowcount As Integer = ds.Tables(0).Rows.Count
        Dim dename As String = CType(ds.Tables(0).Rows(rowcount - 1)(Enum_ComponentTJ.DENO), String)

        Dim nextname As String = ""
        If Not dename Is Nothing AndAlso dename.Length > 0 Then
            Dim part1 As String = dename.Substring(0, 4)
            Dim part2 As String = dename.Substring(4)
            If IsNumeric(part2) Then
                Dim index As Integer = CType(part2, Integer) + 1
                Select Case CType(index, String).Length
                    Case 1
                        nextname = part1 + DefaultPadZero + index.ToString
                    Case 2
                        nextname = part1 + DefaultPadOne + index.ToString
                    Case 3
                        nextname = part1 + index.ToString
                End Select
            End If
        End If
        Return nextname
    End Function
End Class
