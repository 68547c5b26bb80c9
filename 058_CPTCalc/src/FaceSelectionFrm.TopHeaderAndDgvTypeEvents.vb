Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports CptLib
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.Math
Imports CommonLib
Imports SqlDbOperating
Partial Public Class FaceSelectionFrm
    Inherits System.Windows.Forms.Form

    Structure TopHeader

        Public Index As Integer

        Public Span As Integer

        Public Text As String


        Public Sub New(index As Integer, span As Integer, text As String)

            Me.Index = index

            Me.Span = span

            Me.Text = text

        End Sub

    End Structure


    Private Function GetZdyItemQDNo(ByVal typeId As Integer) As String
        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        sql = GetZdyItemQDNumberSql
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(typeId)
        Dim bl As Boolean = g_db.QueryInterfacePara(sql, ds)
        If bl = False Then
            Return 0
        End If

        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return 0
        End If

        Dim count As Integer = ds.Tables(0).Rows.Count
        Dim maxNumber As String = ds.Tables(0).Rows(count - 1).Item(s_clmNumber)
        Dim newNumber As String = ""

        If (maxNumber IsNot Nothing AndAlso maxNumber.Length > 0) Then
            '序列化编号
            Dim prefix As String = maxNumber.Substring(0, 4)
            Dim suffix As String = maxNumber.Substring(4)

            '再确认位数是一致序列化
            If (IsNumeric(suffix)) Then
                Dim newSuffix As Integer = CInt(suffix) + 1
                Select Case CStr(newSuffix).Length
                    Case 1
                        newNumber = prefix + "00" + newSuffix.ToString()
                    Case 2
                        newNumber = prefix + "0" + newSuffix.ToString()
                    Case 3
                        newNumber = prefix + newSuffix.ToString()
                End Select

            End If
        End If

        Return newNumber
    End Function

    Private Sub btnCacel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCacel.Click

        m_colTempAdd.Clear()
        m_colTempCalcFace.Clear()
        m_colTempDel.Clear()
        m_handler.m_type = 2
        m_event.Raise()
        Me.Close()
    End Sub

    Private Sub dgvInfo_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvInfo.CellValueChanged
        If dgvInfo Is Nothing Then Return
        If dgvInfo.CurrentCell Is Nothing Then Return
        If dgvInfo.CurrentCell.ColumnIndex <> 0 Then Return


        Dim crow As DataGridViewRow = dgvInfo.CurrentRow
        If crow Is Nothing Then Return

        If m_formerCountName IsNot Nothing AndAlso crow.Cells(0).Value = m_formerCountName Then
            Return
        End If

        Dim currentName As String = crow.Cells(0).Value
        If m_formerCountName Is Nothing OrElse m_formerCountName.Length = 0 Then
            '不做检查，只检查视图联动计量项类别名称
            Return
        End If
        Dim labelCTName As String = crow.Cells(5).Value

        If (currentName = "") Then
            crow.Cells(0).Value = m_formerCountName
            Return
        End If

        Dim isAlreadyExist As Boolean = False
        If m_colCountItem.Contains(labelCTName) Then
            Dim subCol As Collection = m_colCountItem(labelCTName)
            If subCol.Contains(currentName) Then
                isAlreadyExist = True
            End If
        End If

        If (m_colTempAdd.Contains(currentName)) Then
            isAlreadyExist = True
        End If

        If m_colTempDel.Contains(currentName) Then
            isAlreadyExist = False
        End If

        If isAlreadyExist Then
            MessageBox.Show("该名称已经存在，不能命名为此！", "提示", MessageBoxButtons.OK)
            '不允许
            crow.Cells(0).Value = m_formerCountName
            Return
        End If

        Dim cfi As ComputeFaceInfo = Nothing

        If m_colTempCalcFace.Contains(labelCTName & m_formerCountName) Then
            cfi = m_colTempCalcFace.Item(labelCTName & m_formerCountName)
        End If


        '修改m_formerCountName到currentName，addTemp加currentName,delTemp加m_formerCountName
        If Not m_colTempAdd.Contains(currentName) Then
            m_colTempAdd.Add(currentName, currentName)
        End If
        If Not cfi Is Nothing AndAlso Not m_colTempCalcFace.Contains(labelCTName & currentName) Then
            '加同名面计算信息
            Dim cfinew As New ComputeFaceInfo
            cfinew.countitem = currentName
            cfinew.typename = labelCTName
            cfinew.id = cfi.id
            cfinew.face = cfi.face

            m_colTempCalcFace.Add(cfinew, labelCTName & currentName)
            m_colTempCalcFace.Remove(labelCTName & m_formerCountName)

        End If

        If Not m_colTempDel.Contains(m_formerCountName) Then
            m_colTempDel.Add(m_formerCountName, m_formerCountName)
        End If

    End Sub
    ''' <summary>
    ''' 是否修改构件面标记
    ''' </summary>
    ''' <returns>Ture：保存，False不保存</returns>
    Private Function ShowFaceSelectionNoSave() As Boolean

        Dim TopMostBefore = Me.TopMost
        Me.TopMost = False

        Dim tDialog = New TaskDialog("提示")
        tDialog.MainInstruction = "点击选择构件后，您选择的不是构件面，是否保存您所选择的构件面"

        tDialog.CommonButtons = TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No
        tDialog.TitleAutoPrefix = False
        tDialog.VerificationText = "下次不再提示"
        Dim ver As TaskDialogResult = tDialog.Show

        Me.TopMost = TopMostBefore
        m_AutoSave = tDialog.WasVerificationChecked

        If ver = TaskDialogResult.Yes Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub dgvType_SelectionChanged(sender As Object, e As EventArgs) Handles dgvType.SelectionChanged

        Dim prompt As New Prompt
        If dgvType.CurrentRow Is Nothing Then Return
        If m_ClassName <> dgvType.CurrentRow.Cells(0).Value Then '构件类别发生了改变  
            '选择构件面如果变化提示是否保存
            If m_FirstOpen = False Then '如果是第一次加载，则不会出现
                If (m_isChange) Then

                    Dim isNeedSave As Boolean = False
                    If m_AutoSave Then
                        isNeedSave = True
                    Else
                        'True表保存

                        isNeedSave = ShowFaceSelectionNoSave()

                    End If
                    If isNeedSave Then
                        '保存前，先清除临时表中的数据
                        Dim className As String

                        className = m_ClassName


                        For Each countItemName As String In m_colTempDel
                            If m_colTempAdd.Contains(countItemName) Then
                                m_colTempAdd.Remove(countItemName)
                            End If

                            If m_colTempCalcFace.Contains(className & countItemName) Then
                                m_colTempCalcFace.Remove(className & countItemName)
                            End If

                        Next

                        Dim sql As String = ""
                        Dim typeId As Integer = 0
                        If m_colCountItem.Contains(className) Then
                            Dim subCol As Collection = m_colCountItem(className)
                            If subCol IsNot Nothing AndAlso subCol.Count > 0 Then
                                Dim ci As CalcItem = subCol(1)
                                typeId = ci.pid
                            End If
                        End If

                        '1.增加基本信息表有规则:1.添加时临时表是否为空2.typeId必须不是0
                        If m_colTempAdd.Count > 0 AndAlso typeId <> 0 Then
                            Dim countMaxId As Integer = GetCountItemMinId()
                            Dim ruleMaxId As Integer = GetRuleMaxId()
                            Dim zdyMaxId As Integer = GetZdyItemMaxId()
                            Dim zdyQdMaxId As Integer = GetZdyQDItemMaxId()
                            For Each valueAdd As String In m_colTempAdd

                                countMaxId = countMaxId - 1
                                sql = String.Format(InsertCountItemSql, typeId, countMaxId, valueAdd.Replace("'", "''"), 0, "1")
                                g_db.SqlParameters.Clear()
                                If g_db.ExecSQLPara(sql, True) Then
                                    ruleMaxId = ruleMaxId + 1
                                    '添加扣减计算规则
                                    sql = ""


                                    Dim countRule As CptLib.ModelCalcRule = Nothing
                                    If m_colDedFormula.Contains(className) Then

                                        countRule = m_colDedFormula(className)
                                    End If
                                    If Not countRule Is Nothing Then
                                        sql = String.Format(InsertDedRuleSql, ruleMaxId, countMaxId, countRule.formula, countRule.description, className, valueAdd.Replace("'", "''"), countRule.method)

                                    End If

                                    If sql <> "" Then
                                        g_db.SqlParameters.Clear()
                                        If Not g_db.ExecSQLPara(sql, True) Then
                                            Continue For
                                        End If
                                    End If
                                    If Not countRule Is Nothing Then
                                        sql = String.Format(InsertDedRuleSql2, ruleMaxId, countMaxId, countRule.formula, countRule.description, className, valueAdd.Replace("'", "''"), countRule.method)
                                    End If

                                    If sql <> "" Then
                                        g_db.SqlParameters.Clear()

                                        If Not g_db.ExecSQLPara(sql, True) Then
                                            Continue For
                                        End If
                                    End If


                                    '添加自定义计量项扣减
                                    zdyMaxId = zdyMaxId + 1
                                    Dim DENO As String = Me.GetZdyItemDENo(typeId)
                                    sql = String.Format(InsertZdyItemDESql, zdyMaxId, typeId, "", DENO, (className & valueAdd).Replace("'", "''"), "1", valueAdd.Replace("'", "''"), "", "", "", "", (zdyMaxId), "")
                                    g_db.SqlParameters.Clear()
                                    If g_db.ExecSQLPara(sql, True) Then
                                        zdyQdMaxId = zdyQdMaxId + 1
                                        '添加自定义清单扣减
                                        Dim qdno As String = Me.GetZdyItemQDNo(typeId)
                                        sql = String.Format(InsertZdyItemQDSql, zdyQdMaxId, typeId, "", qdno, (className & valueAdd).Replace("'", "''"), "1", valueAdd.Replace("'", "''"), "", "", "", "", (zdyQdMaxId), "")

                                        g_db.SqlParameters.Clear()
                                        g_db.ExecSQLPara(sql, True)
                                    End If

                                End If
                            Next
                        End If

                        '4.删除基本信息表有规则
                        If m_colTempDel.Count > 0 Then
                            For Each valueDel As String In m_colTempDel
                                sql = DeleteCountItemRuleSql
                                g_db.SqlParameters.Clear()
                                g_db.SqlParameters.Add(typeId)
                                g_db.SqlParameters.Add(valueDel)
                                g_db.ExecSQLPara(sql, True)

                                sql = DeleteQuantityRule
                                g_db.SqlParameters.Clear()
                                g_db.SqlParameters.Add(className)
                                g_db.SqlParameters.Add(valueDel)
                                g_db.ExecSQLPara(sql, True)

                                sql = DeleteZdyItemDE
                                g_db.SqlParameters.Clear()
                                g_db.SqlParameters.Add(className)
                                g_db.SqlParameters.Add(valueDel)
                                g_db.ExecSQLPara(sql, True)

                                sql = DeleteZdyItemQD
                                g_db.SqlParameters.Clear()
                                g_db.SqlParameters.Add(className)
                                g_db.SqlParameters.Add(valueDel)
                                g_db.ExecSQLPara(sql, True)

                                sql = DeleteZdyItemDSql
                                g_db.SqlParameters.Clear()
                                g_db.SqlParameters.Add(typeId)
                                g_db.SqlParameters.Add(valueDel)
                                g_db.ExecSQLPara(sql, True)

                                sql = DeleteZdyItemQSql
                                g_db.SqlParameters.Clear()
                                g_db.SqlParameters.Add(typeId)
                                g_db.SqlParameters.Add(valueDel)
                                g_db.ExecSQLPara(sql, True)
                            Next
                        End If

                        Dim countFaceMaxId As Integer

                        '5.根据临时构件表，更新有数据的基本信息表中选择的构件面列
                        If Not m_colTempCalcFace Is Nothing AndAlso m_colTempCalcFace.Count > 0 Then
                            countFaceMaxId = GetFaceItemMaxId()

                            For Each cfi As ComputeFaceInfo In m_colTempCalcFace
                                If (m_colCalcFace.Contains(cfi.typename + cfi.countitem)) Then
                                    sql = UpdateCalcFaceSql
                                    g_db.SqlParameters.Clear()
                                    g_db.SqlParameters.Add(cfi.face)
                                    g_db.SqlParameters.Add(cfi.typename)
                                    g_db.SqlParameters.Add(cfi.countitem)
                                Else
                                    countFaceMaxId = countFaceMaxId + 1
                                    sql = String.Format(InsertCalcFaceSql, countFaceMaxId, cfi.typename, cfi.countitem.Replace("'", "''"), cfi.face)

                                    g_db.SqlParameters.Clear()

                                End If
                                g_db.ExecSQLPara(sql, True)

                            Next

                        End If

                        If Not dgvInfo.CurrentCell Is Nothing Then

                            Dim row = dgvInfo.CurrentCell.RowIndex

                        End If

                    End If


                Else
                    '没有变化不用提示
                End If
                DataPreparation()
            End If
            m_ClassName = dgvType.CurrentRow.Cells(0).Value
            m_isChange = False
            typeChanged = True
            m_formerCountName = ""

            AxEWdraw1.DeleteAll()
            dgvInfo.Rows.Clear()
            LoadElementsInfo()

            BindData(m_doc, m_listElemId)

            typeChanged = False

        End If
    End Sub

    Private Sub btnIsolate_Click(sender As Object, e As EventArgs) Handles btnIsolate.Click
        Dim av = m_doc.ActiveView
        If (av.IsTemporaryHideIsolateActive()) Then
            '非法状态，返回
            Return
        End If

        m_handler.m_type = 0
        SetElementCondition()
    End Sub

    Private Sub btnBxBox_Click(sender As Object, e As EventArgs) Handles btnBxBox.Click
        m_handler.m_type = 1
        SetElementCondition()
    End Sub

    Private Sub SetElementCondition()

        If cboxElem.Text = cad_ElemAll Then
            m_handler.m_range = 0
            m_handler.m_listElemId = m_listElemId
        Else
            m_handler.m_range = 1
            Dim elemInfo As String = cboxElem.Text
            If elemInfo.Length > 0 Then
                Dim elemId As Integer = CInt(elemInfo.Substring(elemInfo.LastIndexOf(":") + 1))
                m_elem = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(elemId))
            End If

            m_handler.m_elem = m_elem
        End If


        SetActiveView3D()

        m_event.Raise()

    End Sub


    Private Sub btnCancelIsolate_Click(sender As Object, e As EventArgs) Handles btnCancelIsolate.Click
        m_handler.m_type = 2
        m_event.Raise()
        m_elem = Nothing
    End Sub

    Private Sub cboxElem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboxElem.SelectedIndexChanged
        Dim updateElem As String = cboxElem.Text
        If typeChanged OrElse updateElem Is Nothing OrElse updateElem = "" Then
            '避免频繁加载此函数，及提升第一次运行时速度
            Return
        End If

        If updateElem = cad_ElemAll Then
            If m_listElemId Is Nothing Then
                Return
            End If

            RevitLib.RevitVersionClass.SetSelectElemIds(m_uiApp.ActiveUIDocument, m_listElemId)
            m_elem = Nothing
            BindData(m_doc, m_listElemId)
        Else
            Dim elemId As Integer = CInt(updateElem.Substring(updateElem.LastIndexOf(":") + 1))

            m_elem = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(elemId))

            If m_elem Is Nothing Then
                Return
            End If
            RevitLib.RevitVersionClass.SetSelectElemId(m_uiApp.ActiveUIDocument, m_elem.Id)

            BindData(m_doc, m_elem)
        End If
    End Sub


    Private Sub chkTopMost_CheckedChanged(sender As Object, e As EventArgs) Handles chkTopMost.CheckedChanged
        If chkTopMost.Checked = True Then
            Me.TopMost = True
        Else
            Me.TopMost = False
        End If
    End Sub

    Private Sub lklblHelp_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklblHelp.LinkClicked
        Dim fsd As FaceSelectionDescription = FaceSelectionDescription.InitForm()

        Dim newPoint As System.Drawing.Point = Me.PointToScreen(lklblHelp.Location)
        fsd.Location = newPoint
        fsd.Show()
    End Sub

    Private Sub 定位ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 定位ToolStripMenuItem.Click
        If dgvType.CurrentRow Is Nothing Then
            Return
        End If
        Dim className As String = dgvType.CurrentRow.Cells(0).Value

        Dim updateElem As String = cboxElem.Text
        If updateElem Is Nothing OrElse updateElem = "" Then
            Return
        End If

        If updateElem = cad_ElemAll Then
            If m_listElemId Is Nothing Then
                Return
            End If

            RevitLib.RevitVersionClass.SetSelectElemIds(m_uiApp.ActiveUIDocument, m_listElemId)
            m_elem = Nothing
        Else
            Dim elemId As Integer = CInt(updateElem.Substring(updateElem.LastIndexOf(":") + 1))
            m_elem = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(elemId))

            If m_elem Is Nothing Then Return
            RevitLib.RevitVersionClass.SetSelectElemId(m_uiApp.ActiveUIDocument, m_elem.Id)
        End If

    End Sub

    Private Sub dgvInfo_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvInfo.CellMouseEnter
        If e.RowIndex = -1 Then
            Exit Sub
        End If

        If e.ColumnIndex = 2 Then
            '长度、宽度、面积的提示信息
            dgvInfo.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = "长度只需要选择一个面，不需要进行精确拾取。 表示：选择构件面时，需拾取构件的面，构件面的定位优先于构件定位"
        ElseIf e.ColumnIndex = 3 Then
            dgvInfo.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = "宽度只需要选择一个面，不需要进行精确拾取。 表示：选择构件面时，需拾取构件的面，构件面的定位优先于构件定位"
        ElseIf e.ColumnIndex = 4 Then
            dgvInfo.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = "面积需要选择一个面，不需要精确拾取。 表示：选择构件面时，需拾取构件的面，构件面的定位优先于构件定位"
        End If
    End Sub

    Private Sub rbtnType_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnType.CheckedChanged
        If rbtnType.Checked Then
            m_singlePick = False
        Else
            m_singlePick = True
        End If
    End Sub
End Class
