' Copies rebar and relationship information for a chosen list of Revit elements into a
' component-property database whose path is in TextBox_PathCxt. It first gathers the checked
' floors and groups the elements by their "实线" property value. It then logs into the database and
' runs a fixed sequence of Copy* steps. Next, inside one transaction, it copies four text
' parameters from the same-id element in linkedDoc onto the element in doc. Finally it reports how
' many entries were copied and shows any failed rows.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib
Imports RevitLib
Imports RebarFunc.PubModule
Partial Public Class RebarInfoCopy
    Inherits System.Windows.Forms.Form

    Private Sub CopyRebarInfo(ByVal eleIdList As List(Of ElementId))
        ' Both item dictionaries are replaced on every call, so nothing from an earlier copy
        ' carries over.
        Pub_cpt_itemDic = New Dictionary(Of String, String)()
        ins_cpt_itemDic = New Dictionary(Of String, String)()
        Dim levelList = New List(Of Level)
        ' Only second-level nodes under each root are read; each checked node's Tag holds a level
        ' ElementId. That id is appended to FloorListId, which is not cleared here.
        For m As Integer = 0 To TreeList_Level.Nodes.Count - 1
            Dim root = TreeList_Level.Nodes(m)
            For n As Integer = 0 To root.Nodes.Count - 1
                If root.Nodes(n).CheckState = CheckState.Checked Then
                    FloorListId.Add(CType(root.Nodes(n).Tag, ElementId).ToString())
                    Dim floor As Level = CType(doc.GetElement(CType(root.Nodes(n).Tag, ElementId)), Level)
                    levelList.Add(floor)
                End If
            Next
        Next

        ' With no checked floor the copy stops; the prompt appears only when CheckBox_LKHB is off
        ' and CheckBox_GJHB is on.
        If levelList.Count = 0 Then
            If CheckBox_LKHB.Checked = False And CheckBox_GJHB.Checked = True Then
                MsgBox("请选择需要复制的楼层")
            End If
            Exit Sub
        End If
        ' Elements whose "实线" value contains "结合" are keyed by their own id, all others by their
        ' type id, so elements of one type count once. Example: five elements, two with "结合" and
        ' three sharing a type, give three keys.
        Dim Jjgl_dict As Dictionary(Of String, String) = New Dictionary(Of String, String)

        Dim typeList = New List(Of String)
        Dim ssList = New List(Of String)
        Dim gjzsIdList = New List(Of String)
        Dim ryjdxxIdList = New List(Of String)
        Dim lltjdIdList = New List(Of String)
        For Each eleId As ElementId In eleIdList
            Dim element = doc.GetElement(eleId)
            Dim strSS = RevitDBOClass.GetPropertyValue(element, "实线", RebarFunc.PubModule.m_doc)
            Dim typeName As String = element.Name
            Dim typeId As String = element.GetTypeId().ToString()
            If strSS.Contains("结合") Then
                If Not Jjgl_dict.ContainsKey(eleId.ToString()) Then
                    Jjgl_dict.Add(eleId.ToString(), strSS)
                End If
            Else
                If Not Jjgl_dict.ContainsKey(typeId) Then
                    Jjgl_dict.Add(typeId, strSS)
                End If
            End If

            typeList.Add(strSS)
            ' The value must contain "梁钢筋属性" and must not be exactly "全梁加腋".
            If strSS.Contains("梁钢筋属性") AndAlso strSS <> "全梁加腋" Then
                gjzsIdList.Add(eleId.ToString())
            End If
            If strSS.Contains("结合") Then
                ryjdxxIdList.Add(eleId.ToString)
            End If
            If strSS.Contains("电梯基坑") OrElse strSS.Contains("疏散楼梯") Then
                lltjdIdList.Add(eleId.ToString)
            End If
            ' Every element id goes into ssList, whatever its "实线" value.
            ssList.Add(eleId.ToString())
        Next
        ' Both checks run before the progress window opens, so an early exit needs no cleanup.
        If TextBox_PathCxt.Text Is Nothing OrElse TextBox_PathCxt.Text.ToString() = "" Then
            MsgBox(ErrorText + "请选择构件属性实例数据库！")
            Exit Sub
        ElseIf ErrorText IsNot Nothing And ErrorText <> "" Then
            MsgBox(ErrorText)
            Exit Sub
        End If

        Progress.SingleProgress.Start()
        Progress.MarqueeTimeProgress.SetTipInfo("正在复制关联关系信息...")

        Try
            Dim errorTable = New DataTable()
            errorTable.Columns.Add("DB_NAME", GetType(String))
            errorTable.Columns.Add("TABLE_NAME", GetType(String))
            errorTable.Columns.Add("SQLText", GetType(String))

            ' The database login must come before the Copy* steps, which run in this fixed order.
            temp_db.DbLogin(TextBox_PathCxt.Text, ACADVersion)

            CopyDefalueGjzsTable()
            cxtfilelist.Add(TextBox_PathCxt.Text)
            ' Only this step receives errorTable, so only its failures reach the final report.
            CopyPub_cpt_item(errorTable, Jjgl_dict, Nothing)

            CopyIns_cpt_item()
            CopyIns_cpt_item_rebar_property()
            Copylay_cpt_item_rebar_property(eleIdList)
            CopyGj_ins_gjzs_cjinfo()
            CopyGj_ins_gjzs_gjinfo()

            CopyTypeCalcsetAndNodeSet("板")
            CopyTypeCalcsetAndNodeSet("结构梁")

            CopyCalcsetAndNodeSet("基础梁", eleIdList)
            CopyCalcsetAndNodeSet("框架梁", eleIdList)

            CopyWallOpening()
            CopyEditedBeam()
            CopyUnderWall(ryjdxxIdList)
            CopyStair(lltjdIdList)

            CopyGirder_rebar_part_proper(gjzsIdList)
            CopyTygj(ssList)
            CopyOther(Jjgl_dict)

            ' A failure on any element rolls back all four parameter writes and rethrows to the
            ' outer handler. That handler closes the progress window and shows the message.
            Dim t As New Transaction(m_doc, "复制相关信息")
            Try
                t.Start()
                For Each eleId As ElementId In eleIdList
                    Dim ele = linkedDoc.GetElement(eleId)
                    Dim cjtypes As String = RevitDBOClass.GetPropertyValue(ele, "出筋类型", linkedDoc)
                    Dim spType As String = RevitDBOClass.GetPropertyValue(ele, "特殊构件名称", linkedDoc)

                    Dim dt = RevitDBOClass.GetPropertyValue(ele, "功能布筋", linkedDoc)
                    Dim CurveText = RevitDBOClass.GetPropertyValue(ele, "曲线钢筋区域", linkedDoc)

                    Dim element = doc.GetElement(eleId)
                    ' Blank or whitespace values are skipped, so existing parameters in doc are
                    ' never cleared.
                    If Not String.IsNullOrWhiteSpace(cjtypes) Then
                        RevitDBOClass.SetPropertyValue(element, "出筋类型", cjtypes, doc)
                    End If
                    If Not String.IsNullOrWhiteSpace(spType) Then
                        RevitDBOClass.SetPropertyValue(element, "特殊构件名称", spType, doc)
                    End If
                    If Not String.IsNullOrWhiteSpace(dt) Then
                        RevitDBOClass.SetPropertyValue(element, "功能布筋", dt, doc)
                    End If
                    If Not String.IsNullOrWhiteSpace(CurveText) Then
                        RevitDBOClass.SetPropertyValue(element, "曲线钢筋区域", CurveText, doc)
                    End If
                Next
                t.Commit()
            Catch ex As Exception
                t.RollBack()
                Throw ex
            End Try
            ''''''''''''''''''''''''''''关联关系


            Progress.SingleProgress.Close()
            ' The elapsed-time text is read after the window closes and is appended to either
            ' message.
            Dim timeStr As String = Progress.SingleProgress.GetNumTime()
            If errorTable.Rows.Count > 0 Then
                ' The count is dictionary entries minus error rows. Example: three keys with one
                ' error row reports two copied and one unfinished.
                MsgBox("复制成功！共复制" & (Jjgl_dict.Count - errorTable.Rows.Count) & "个构件的钢筋信息。有" & errorTable.Rows.Count & "个构件未完成复制。" & timeStr)
                ' The failed rows are shown in a modal grid with Button1 hidden.
                Dim copyError = New CopyErrorFrm()
                copyError.GridControl1.DataSource = errorTable
                copyError.Button1.Visible = False
                copyError.ShowDialog()
            Else
                MsgBox("复制成功！共复制" & (Jjgl_dict.Count - errorTable.Rows.Count) & "个构件的钢筋信息。" & timeStr)
            End If

        Catch ex As Exception
            Progress.SingleProgress.Close()
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Clears IsShow when the form closes.
    ''' </summary>
    Private Sub RebarInfoCopy_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        IsShow = False
    End Sub

End Class
