Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports RevitGeometryLib
Imports DevExpress.XtraTreeList
Imports System.Runtime.InteropServices
Imports System.Windows.Interop
Imports DataGridViewDropList
Imports ProjectXmlAndImge
Imports SqlDB
Imports SqlDbOperating

Partial Public Class RebarInfoCopy
    Inherits System.Windows.Forms.Form
    Public Sub CopyGj_ins_gjzs_cjinfo()
        For Each Pair In ins_cpt_itemDic
            '先删除原有gj_ins_gjzs_cj数据
            g_db.ExecSQLPara("DELETE  from  gj_ins_gjzs_cj where insert_cjzs_id in (select id from gj_ins_gjzs where insert_cpt_item_id=" & Pair.Value & ")", True, "", CommandType.Text)
        Next
        Dim result1 As New List(Of String)
        Dim stringsql As String = "select * from  gj_ins_gjzs_cj "
        Dim tpdataset As New DataSet
        temp_db.QueryInterfacePara(stringsql, tpdataset, "")
        Dim haveidlist As HashSet(Of String) = New HashSet(Of String)
        If Not tpdataset Is Nothing AndAlso tpdataset.Tables.Count > 0 Then
            For Each dataRow As DataRow In tpdataset.Tables(0).Rows
                Dim id As String = dataRow("insert_cjzs_id").ToString()
                If haveidlist.Contains(id) Then
                    Continue For
                End If
                If Not ins_cpt_itemDic.ContainsKey(id) Then
                    haveidlist.Add(id)
                    Continue For
                End If
                id = ins_cpt_itemDic.Item(id)
                Dim user_cj_id As String = dataRow("user_cj_id").ToString()
                Dim gj_ins_gjzs_id As String = dataRow("gj_ins_gjzs_id").ToString()
                Dim cjxh As String = dataRow("cjxh").ToString()
                Dim gjdh As String = dataRow("gjdh").ToString
                Dim gllx As String = dataRow("gllx").ToString()
                Dim gjmc As String = dataRow("gjmc").ToString()
                Dim haveCj As String = dataRow("isHaveCj").ToString()
                Dim isUserChangeInfo As String = dataRow("isUserChangeInfo").ToString()
                Dim isAutoChangeName As String = dataRow("isAutoChangeName").ToString()
                Dim return_id As String = dataRow("return_id").ToString()
                Dim sql = "insert into gj_ins_gjzs_cj(insert_cjzs_id,user_cj_id,gj_ins_gjzs_id,cjxh,gjdh,gllx,gjmc,isHaveCj,isUserChangeInfo,isAutoChangeName,return_id) values(" & id & "," & QuoteSqlValue(user_cj_id) & "," & QuoteSqlValue(gj_ins_gjzs_id) & "," & QuoteSqlValue(cjxh) & "," & QuoteSqlValue(gjdh) & "," & QuoteSqlValue(gllx) & "," & QuoteSqlValue(gjmc) & "," & QuoteSqlValue(haveCj) & "," & QuoteSqlValue(isUserChangeInfo) & "," & QuoteSqlValue(isAutoChangeName) & "," & QuoteSqlValue(return_id) & ")"
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next

        End If
    End Sub
    Public Sub CopyGj_ins_gjzs_gjinfo()
        For Each Pair In ins_cpt_itemDic
            '先删除原有gj_ins_gjzs_gj数据
            g_db.ExecSQLPara("DELETE  from  gj_ins_gjzs_gj where insert_cjzs_id in (select id from gj_ins_gjzs where insert_cpt_item_id=" & Pair.Value & ")", True, "", CommandType.Text)
        Next
        Dim result1 As New List(Of String)
        Dim stringsql As String = "select * from  gj_ins_gjzs_gj "
        Dim tpdataset As New DataSet
        temp_db.QueryInterfacePara(stringsql, tpdataset, "")
        Dim haveidlist As HashSet(Of String) = New HashSet(Of String)
        If Not tpdataset Is Nothing AndAlso tpdataset.Tables.Count > 0 Then
            For Each dataRow As DataRow In tpdataset.Tables(0).Rows
                Dim id As String = dataRow("insert_cjzs_id").ToString()
                If haveidlist.Contains(id) Then
                    Continue For
                End If
                If Not ins_cpt_itemDic.ContainsKey(id) Then
                    haveidlist.Add(id)
                    Continue For
                End If
                id = ins_cpt_itemDic.Item(id)
                Dim gjuser As String = dataRow("gjuser").ToString()
                Dim gjdh As String = dataRow("gjdh").ToString()
                Dim gjxh As String = dataRow("gjxh").ToString()
                Dim isHaveAnyCj As String = dataRow("isHaveAnyCj").ToString()
                Dim sql = "insert into gj_ins_gjzs_gj(insert_cjzs_id,gjuser,gjdh,gjxh,isHaveAnyCj) values(" & id & "," & QuoteSqlValue(gjuser) & "," & QuoteSqlValue(gjdh) & "," & QuoteSqlValue(gjxh) & "," & QuoteSqlValue(isHaveAnyCj) & ")"
                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next

        End If
    End Sub
    Private Sub CopyCalcsetAndNodeSet(tableName As String, listElementId As List(Of ElementId))

        Dim stringsql As String = "select * from  " & tableName
        Dim tpdataset As New DataSet
        temp_db.QueryInterfacePara(stringsql, tpdataset, "")
        If Not tpdataset Is Nothing AndAlso tpdataset.Tables.Count > 0 Then
            For Each dataRow As DataRow In tpdataset.Tables(0).Rows
                Dim rebar_property_id As String = dataRow("rebar_property_id").ToString()
                Dim type_property As String = dataRow("type_property").ToString()
                Dim parameter_value As String = dataRow("parameter_value").ToString()
                If tableName = "lay_cpt_item_rebar_property_calcSet" Then
                    RebarEngine.SqlRebarData.UpdateLay_cpt_item_rebar_property_calcSet(parameter_value, CInt(rebar_property_id), type_property)
                Else
                    RebarEngine.SqlRebarData.UpdateLay_cpt_item_rebar_property_node(parameter_value, CInt(rebar_property_id), type_property)

                End If
            Next

        End If
    End Sub
    Public Sub CopyTypeCalcsetAndNodeSet(tableName As String)

        Dim stringsql As String = "select * from  " & tableName
        Dim tpdataset As New DataSet
        temp_db.QueryInterfacePara(stringsql, tpdataset, "")
        Dim haveidlist As HashSet(Of String) = New HashSet(Of String)
        Dim havedelete As HashSet(Of String) = New HashSet(Of String)
        If Not tpdataset Is Nothing AndAlso tpdataset.Tables.Count > 0 Then
            For Each dataRow As DataRow In tpdataset.Tables(0).Rows
                Dim rebar_property_id As String = dataRow("rebar_property_id").ToString()
                If haveidlist.Contains(rebar_property_id) Then
                    Continue For
                End If
                If Not ins_cpt_itemDic.ContainsKey(rebar_property_id) Then
                    haveidlist.Add(rebar_property_id)
                    Continue For
                End If
                rebar_property_id = ins_cpt_itemDic.Item(rebar_property_id)
                If Not havedelete.Contains(rebar_property_id) Then
                    g_db.ExecSQLPara("DELETE  from  " & tableName & " where rebar_property_id = " & rebar_property_id, True, "", CommandType.Text)
                End If
                havedelete.Add(rebar_property_id)
                Dim type_property As String = dataRow("type_property").ToString()
                Dim parameter_value As String = dataRow("parameter_value").ToString()
                Dim parameter_type_value As String = dataRow("parameter_type_value").ToString()
                stringsql = "insert into " & tableName & "(rebar_property_id,type_property,parameter_value,parameter_type_value) values(" & rebar_property_id & "," & QuoteSqlValue(type_property) & "," & QuoteSqlValue(parameter_value) & "," & QuoteSqlValue(parameter_type_value) & ")"
                g_db.ExecSQLPara(stringsql, True, "", CommandType.Text)

            Next

        End If
    End Sub
    Private Sub CopyEditedBeam()
        Me.EditedBeamDic = New Dictionary(Of String, String)
        Dim stringsql As String = "select * from  gj_ins_beam_gjzs_base_edit_copy "
        temp_db.SqlParameters.Clear()
        Dim tpdataset As New DataSet
        temp_db.QueryInterfacePara(stringsql, tpdataset, "")
        If Not tpdataset Is Nothing AndAlso tpdataset.Tables.Count > 0 Then
            For Each dataRow As DataRow In tpdataset.Tables(0).Rows
                Dim cpt_itemId As String = dataRow("cpt_itemId").ToString()
                Dim tabName As String = "NEZZG_HG_GWKJGC-2016_JSGNT_TJ_XMqqqq"
                If Not IsDBNull(dataRow("tabName")) Then
                    tabName = dataRow("tabName").ToString()
                End If
                If Not String.IsNullOrWhiteSpace(cpt_itemId) Then
                    If ins_cpt_itemDic.ContainsKey(cpt_itemId) Then
                        cpt_itemId = ins_cpt_itemDic.Item(cpt_itemId)
                        Dim beam_gjzs_base_dat As DataRow = RebarEngine.LimbBaseClass.Load_gj_ins_beam_gjzs_base(CInt(cpt_itemId))
                        If beam_gjzs_base_dat IsNot Nothing Then
                            Call RebarEngine.LimbBaseClass.Delete_gj_ins_beam_gjzs_cj_byPid(CInt(cpt_itemId))
                        End If

                    Else
                        Continue For
                    End If

                End If

                Dim uid As String = dataRow("uid")
                Dim cpt_id As String = dataRow("cpt_id").ToString()
                Dim ropeway_counterbeam As String = dataRow("ropeway_counterbeam").ToString()
                Dim ropeway_counterbeam_varietyid As String = dataRow("ropeway_counterbeam_varietyid").ToString()
                Dim ropeway_counterbeam_condition As String = dataRow("ropeway_counterbeam_condition").ToString()
                Dim ropeway_counterbeam_technological As String = dataRow("ropeway_counterbeam_technological").ToString()
                Dim ropeway_counterbeam_framingaccessories As String = dataRow("ropeway_counterbeam_framingaccessories").ToString()
                Dim ropeway_complex_payload_form As String = dataRow("ropeway_complex_payload_form").ToString()
                Dim beam_count As String = dataRow("beam_count").ToString()
                Dim zs_mark As String = dataRow("zs_mark").ToString()
                Dim zs_equivalentmark As String = dataRow("zs_equivalentmark").ToString()
                Dim ropeway_complex_payload_id As String = dataRow("ropeway_complex_payload_id").ToString()
                Dim return_id As String = ""
                RebarEngine.LimbBaseClass.Insert_gj_ins_beam_gjzs_base(return_id, cpt_id, ropeway_counterbeam, ropeway_counterbeam_varietyid, ropeway_counterbeam_condition, ropeway_counterbeam_technological, ropeway_counterbeam_framingaccessories, ropeway_complex_payload_form, ropeway_complex_payload_id, beam_count, zs_mark, zs_equivalentmark, cpt_itemId, tabName)
                If Not Me.EditedBeamDic.ContainsKey(uid) Then
                    Me.EditedBeamDic.Add(uid, return_id)
                End If
                Dim ds As New DataSet
                stringsql = "select * from gj_ins_beam_gjzs_cj where uid=@para1"
                temp_db.SqlParameters.Clear()
                temp_db.SqlParameters.Add(uid, Nothing, Nothing, Nothing)
                temp_db.QueryInterfacePara(stringsql, ds, "")
                If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                    For Each datarow2 As DataRow In ds.Tables(0).Rows
                        Dim insert_user_id As Integer = datarow2("insert_user_id")
                        Dim cj_mark As String = datarow2("cj_mark")
                        Dim cj_equivalentmark As String = datarow2("cj_equivalentmark")
                        Dim code_digital As Integer = datarow2("code_digital")
                        Dim length_unit As Integer = datarow2("length_unit")
                        Dim specifications As String = datarow2("specifications")
                        Dim type_quantity_NominalDiameter As Double = datarow2("type_quantity_NominalDiameter")
                        Dim Materail_Type As String = datarow2("Materail_Type")
                        Dim Material As Integer = datarow2("Material")
                        Dim isHaveCj As String = datarow2("isHaveCj")
                        Dim type_quantity_single_totalLength As Double = datarow2("type_quantity_single_totalLength")
                        Dim type_quantity_single_totalNumber As Double = datarow2("type_quantity_single_totalNumber")
                        RebarEngine.LimbBaseClass.insert_gj_ins_beam_gjzs_cj(return_id, insert_user_id, cj_mark, cj_equivalentmark, code_digital, length_unit, specifications, type_quantity_NominalDiameter, Materail_Type, Material, isHaveCj, type_quantity_single_totalLength, type_quantity_single_totalNumber)
                    Next
                End If
                ds = New DataSet
                stringsql = "select * from gj_ins_beam_gjzs_gj where uid=@para1"
                temp_db.SqlParameters.Clear()
                temp_db.SqlParameters.Add(uid, Nothing, Nothing, Nothing)
                temp_db.QueryInterfacePara(stringsql, ds, "")
                If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                    For Each datarow2 As DataRow In ds.Tables(0).Rows
                        Dim insert_user_id As Integer = datarow2("insert_user_id")
                        Dim gj_mark As String = datarow2("gj_mark")

                        Dim gj_equivalentmark As String = datarow2("gj_equivalentmark")
                        Dim gjdh As String = datarow2("gjdh")

                        RebarEngine.LimbBaseClass.insert_gj_ins_beam_gjzs_gj(return_id, gj_mark, gj_equivalentmark, gjdh)
                    Next
                End If

            Next
        End If

    End Sub

    Public Sub CopyGirder_rebar_part_proper(girderIdList As List(Of String))
        Dim stringsql As String = "select * from  gj_ins_beam_gjzs_base_edit "
        Dim tpdataset As New DataSet
        temp_db.QueryInterfacePara(stringsql, tpdataset, Nothing)
        If tpdataset Is Nothing OrElse tpdataset.Tables.Count = 0 OrElse tpdataset.Tables(0).Rows.Count = 0 Then Return
        Dim dic As New Dictionary(Of String, List(Of DataRow))
        For Each dataRow As DataRow In tpdataset.Tables(0).Rows
            Dim cpt_itemId As String = dataRow("cpt_itemId").ToString()
            Dim uid As String = dataRow("uid").ToString()
            If Not girderIdList.Contains(cpt_itemId) Then
                Continue For
            End If
            If dic.ContainsKey(cpt_itemId) Then
                dic(cpt_itemId).Add(dataRow)
            Else
                Dim newlist As New List(Of DataRow)
                newlist.Add(dataRow)
                dic.Add(cpt_itemId, newlist)
            End If
        Next
        For Each pair In dic
            Dim gir_itemId As String = pair.Key
            stringsql = "delete  from  gj_ins_beam_gjzs_base_edit where cpt_itemId = " & gir_itemId
            g_db.ExecSQLPara(stringsql, True, "", CommandType.Text)
            For Each datarow2 As DataRow In pair.Value
                Dim uid As String = datarow2("uid")
                Dim belong_leg_uid As Integer = datarow2("belong_leg_uid")
                Dim NewOrEdit As String = ""
                If belong_leg_uid = 1 Then
                    If Me.EditedBeamDic.ContainsKey(uid) Then
                        NewOrEdit = Me.EditedBeamDic.Item(uid)
                    End If
                End If


                stringsql = "insert into gj_ins_beam_gjzs_base_edit values("
                For index = 1 To datarow2.ItemArray.Length - 1
                    If index = 21 Then
                        stringsql += QuoteSqlValue(NewOrEdit) & ","
                    Else
                        stringsql += QuoteSqlValue(datarow2(index).ToString()) & ","
                    End If
                Next
                stringsql = stringsql.TrimEnd(",") + ")"
                g_db.ExecSQLPara(stringsql, True, "", CommandType.Text)
            Next
        Next
    End Sub

    Private Shared Function QuoteSqlValue(value As String) As String
        If String.IsNullOrEmpty(value) Then Return "NULL"
        Return "'" & value.Replace("'", "''") & "'"
    End Function
End Class
