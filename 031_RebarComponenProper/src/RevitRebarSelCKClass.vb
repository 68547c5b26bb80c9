' Gathers the user's selected host elements, runs MenberVerfy's rebar extraction on them behind a
' progress bar, and opens a NewReport limited to those hosts. GetSqlStr builds the RC_Rebar_LTRB
' management-number condition, and GetJDSqlStr builds the RC_Rebar_JD type and project-number
' condition. Both fragments start with AND, so they can be appended to an existing query. When no
' management number can be built, no report is shown.
Imports System.Threading
Imports BaseControlLib
Imports BaseControlLib.ControlHelper
Imports BaseControlLib.Progress
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Func
Imports LockClass
Imports RebarFunc
Imports RebarLib
Imports RebarPort
Imports RevitLib

''' <summary>
''' Revit选筋信息外部命令
''' </summary>
''' 
<Journaling(JournalingMode.NoCommandData)>
<Regeneration(RegenerationOption.Manual)>
<Transaction(TransactionMode.Manual)>
Public Class RevitRebarSelCKClass
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute


        '检查加密狗
        If Not GJCheckDog() Then
            Return Result.Failed
        End If

        LogTextClass.WriteLogText("点击【Revit选筋】")

        ' Only one selection report may be open at a time; another click while it is open does
        ' nothing.
        If NewReport.IsSelectOpen Then Return Result.Succeeded
        Dim validEles = GetSelectElems(commandData.Application.ActiveUIDocument)


        Dim validFloorHosts = New List(Of Element)
        Dim eles As Element() = Nothing
        For Each pickElem In validEles
            ' Rebar picks are skipped, and eles grows by one slot per kept element, so it ends
            ' holding the non-rebar picks in selection order.
            If TypeOf pickElem Is Rebar Then
                Continue For
            End If
            If eles Is Nothing Then
                ReDim eles(0)
            Else
                ReDim Preserve eles(eles.Length)
            End If
            eles(eles.Length - 1) = pickElem
            validFloorHosts.Add(pickElem)
        Next

        ' With nothing picked, or only Rebar picked, eles stays Nothing and the command fails with
        ' a message.
        If eles Is Nothing OrElse eles.Length = 0 Then
            MsgBox("未选择有效钢筋元素", vbInformation)
            Return Result.Failed
        End If

        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("正在计算钢筋编号,请稍后...")
        ' The inner Catch shows any extraction error and still lets the report open. The outer
        ' Finally closes the progress bar in every case, then pauses 100 ms.
        Try
            Try
                Dim menberVerfyObj As New MenberVerfy(m_doc)
                menberVerfyObj.doc = m_doc
                menberVerfyObj.app = m_app
                menberVerfyObj.eles = eles
                menberVerfyObj.RebarDetailsOfRevitExtraction()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Finally
            MarqueeProgress.close()
            Thread.Sleep(100)
        End Try

        Dim rebarReport As New NewReport()
        rebarReport.isRevitReport = True
        rebarReport.IsAreaSelect = True
        rebarReport.Text = "Revit选筋"
        Dim whereStr As String = ""
        ' The full selection, Rebar included, is passed on; GetSqlStr skips Rebar itself. If it
        ' finds no usable id, the command ends with Succeeded and no report.
        If Not GetSqlStr(validEles, whereStr) Then
            Return Result.Succeeded
        End If
        rebarReport.ConditionStr = whereStr     '生成sql语句

        Dim rebarSelSql As String = ""

        If Not GetJDSqlStr(validEles, rebarSelSql) Then
            Return Result.Succeeded
        End If
        rebarReport.NodeManualCalSql = rebarSelSql

        FormTool.SetFormCurrentScreen(rebarReport)
        rebarReport.Show(Control.FromHandle(pub_handle))
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' 连接sql语句
    ''' </summary>
    ''' <param name="listHost"></param>
    ''' <returns></returns>
    Private Function GetSqlStr(ByVal listHost As List(Of Element), Optional ByRef whereStr As String = "") As Boolean
        ' Each distinct non-Rebar element with a non-empty 类型 value contributes the numeric parts
        ' of its Mark, or its own element id when there are none. Returns False on an empty list,
        ' leaving whereStr unset.
        Dim seperator() As Char = New Char() {","c, ";"c}
        Dim selIdText As String = ""  '选中构件的id信息
        Dim seenIds As New HashSet(Of String)

        For i As Integer = 0 To listHost.Count - 1
            ' Skips an element whose id has already been handled.
            If Not seenIds.Add(listHost(i).Id.ToString) Then
                Continue For
            End If

            Dim componentId As String = RevitDBOClass.GetPropertyValue(listHost(i), "Mark", m_doc)  '构件标记
            Dim typeValue As String = RevitDBOClass.GetPropertyValue(listHost(i), "类型", m_doc)  '构件类型

            ' In VB a Nothing string equals "", so elements with an empty or missing 类型 value are
            ' skipped along with Rebar.
            If Not (Not TypeOf listHost(i) Is Rebar AndAlso typeValue <> "") OrElse typeValue Is Nothing Then
                Continue For
            End If
            If String.IsNullOrWhiteSpace(componentId) Then
                componentId = "'" & listHost(i).Id.ToString & "'"
            Else
                Dim managementIdText As String = Nothing
                ' For example, Mark "12;12,abc,7" splits to 12, 12, abc, 7; Distinct keeps 12,
                ' abc, 7; the numeric filter then gives '12','7'.
                Dim managementIdList As List(Of String) = componentId.Split(seperator).Distinct().ToList()
                For index As Integer = 0 To managementIdList.Count - 1
                    If managementIdList(index) Is Nothing OrElse managementIdList(index) = "" OrElse Not IsNumeric(managementIdList(index)) Then
                        Continue For
                    End If
                    managementIdText += "'" & managementIdList(index) & "',"
                Next
                componentId = If(managementIdText Is Nothing, "'" & listHost(i).Id.ToString & "'", managementIdText.TrimEnd(","c))
            End If
            If componentId IsNot Nothing Then
                componentId = componentId.TrimEnd(","c)
            End If

            selIdText &= componentId & ","
        Next

        If selIdText IsNot Nothing Then
            selIdText = selIdText.TrimEnd(","c)
        End If

        If selIdText Is Nothing OrElse selIdText = "" Then
            Return False
        End If

        whereStr = "AND RC_Rebar_LTRB.管理编号 IN (" & selIdText & ")"
        Return True
    End Function


    ''' <summary>
    ''' Uses each element with a non-empty 类型: distinct quoted type names, plus the level's 编号 value
    ''' and level id. Two KL1 elements on one level with 编号 F1 and id 12345 give 工程编号 IN
    ''' ('F1','12345','F1'), because only ids are deduplicated.
    ''' </summary>
    Private Function GetJDSqlStr(ByVal listHost As List(Of Element), ByRef dgRebarSelSql As String) As Boolean
        Dim strExcludeId As String = ""
        Dim levelId As String = ""

        For index = 0 To listHost.Count - 1
            '名称
            Dim typeName As String = RevitDBOClass.GetPropertyValue(listHost(index), "类型", doc)
            If typeName = "" Then
                Continue For
            End If

            Dim level As Level = RevitFloorClass.GetElemFloorLevel(doc, listHost(index))
            Dim strFloor2d As String = RevitDBOClass.GetPropertyValue(level, "编号", doc) '工程编号

            If Not typeName Is Nothing AndAlso typeName <> "" AndAlso Not strExcludeId.Contains(QuoteSqlText(typeName)) Then
                strExcludeId += QuoteSqlText(typeName) & ","
            End If

            If Not strFloor2d Is Nothing AndAlso strFloor2d <> "" Then
                levelId = levelId + QuoteSqlText(strFloor2d) + ","
            End If

            If Not level Is Nothing AndAlso level.IsValidObject AndAlso levelId.Contains("'" + level.Id.ToString + "',") = False Then
                levelId = levelId + "'" + level.Id.ToString + "',"
            End If

        Next

        If strExcludeId.Length > 0 Then
            strExcludeId = strExcludeId.TrimEnd(","c)
        Else
            ' An empty list becomes '' so the IN clause stays valid SQL and matches only empty
            ' values.
            strExcludeId = "''"
        End If

        If levelId.Length > 0 Then
            levelId = levelId.TrimEnd(","c)
        Else
            levelId = "''"
        End If

        dgRebarSelSql = "AND RC_Rebar_JD.类型 IN (" & strExcludeId & ") AND RC_Rebar_JD.工程编号 IN (" & levelId & ")"
        ' The string is never empty here, so the method always returns True.
        If String.IsNullOrEmpty(dgRebarSelSql) Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Wraps a value in single quotes and doubles any inner quote, so a'b becomes 'a''b'. Callers
    ''' pass only values already checked to be non-empty.
    ''' </summary>
    Private Shared Function QuoteSqlText(ByVal value As String) As String
        Return "'" & value.Replace("'", "''") & "'"
    End Function

End Class
