' Deletes range lines picked from the drawing, together with their database records, for the
' active view of profileInfo. CommandRunning loops on picks from one layer, and each successful
' pick runs DeleteRange and then redraws the line dimension. DeleteRange asks ScreenRangeLines
' whether any steel property row still refers to each range. It deletes only the unreferenced
' ranges after a yes/no confirmation and reports the referenced ones. GetTips supplies the
' separator used when names are joined into these messages.
Imports System.Data.SqlClient
Imports MxDrawFunction.Command
Imports RebarEngine
Imports MxDrawXLib
Imports RaldaZa.MxBase
Imports SqlDbOperating

Public Class Delete_Range_Command
    Inherits ExcuteSingleCmdBase
    ''' <summary>
    ''' Supplies the active view id used for every range lookup.
    ''' </summary>
    Private profileInfo As CxToolDocument
    Public Sub New(profileInfo As CxToolDocument)
        Me.profileInfo = profileInfo
    End Sub

    Public Overrides Function GetName() As String
        Return "Delete_Range_Command"
    End Function
    Protected Overrides Sub CommandRunning(id As Short, ByVal ParamArray inObjs() As Object)
        StartDynDraw(inObjs)
        Me.CadObj.DynInput.SetTipValue($"请选择需要删除的范围线，单击右键或按ESC退出")
        Do While True
            Dim PickBase As New PickObject(CadObj)
            Do While True
                Dim sttt = PickBase.go("剖线图层")
                ' Either exit check ends the command after DrawCommon resets the drawing state.
                If IsEscOrMouseRight(sttt, inObjs) OrElse
                    BoolExitCommand(sttt, inObjs) Then
                    DrawCommon.SetNoneState(spt, ept, CadObj, inObjs)
                    Return
                End If
                If sttt = MCAD_McUiPrStatus.mcOk Then
                    Dim EntityArr As MxDrawEntity() = PickBase.EntityArr
                    If EntityArr Is Nothing OrElse EntityArr.Length = 0 Then
                        Continue Do
                    End If
                    ' A step mark is set before deletion, and afterwards the dimension is redrawn
                    ' at the current line angle.
                    CadObj.NewStep()
                    DeleteRange(EntityArr)
                    Dim angle = DrawCommon.GetLineAngle()
                    DrawCommon.DrawLineDimession(CadObj, angle)
                End If
            Loop
        Loop
    End Sub

    ''' <summary>
    ''' Returns CadObj's escape/right-click result; the arguments do not change the outcome.
    ''' </summary>
    Public Function IsEscOrMouseRight(ParamArray inObjs() As Object) As Boolean
        Dim state As MxExitState = MxCustomMethod.GetExitCommandState(CadObj.MxDraw)
        If CadObj.IsEscOrMouseRight() Then
            If inObjs.Length <> 0 Then
            End If
            Return True
        End If
        Return False
    End Function
    Private Sub DeleteRange(rangeEntitys As MxDrawEntity())
        Dim rangeIds As New List(Of Integer)
        Dim rangeNames As New List(Of String)
        Dim entitys As New List(Of MxDrawEntity)
        Dim imformationStr As String = ""
        Dim tips As String = ""
        '获取剖面中的所有rangeView
        Dim rangeViews As List(Of Integer) = GetAllRangeLine(profileInfo.ActivityView.Id)
        '筛选范围线信息
        For Each rangeEntity As MxDrawEntity In rangeEntitys
            ' The cast expects each picked entity on the layer to be a custom entity carrying a
            ' num string.
            Dim customEnt As MxDrawCustomEntity = rangeEntity
            Dim rangeNum = customEnt.GetString("num")
            ' Only numbers containing S are handled; other range lines are skipped without a
            ' message.
            If Not rangeNum.Contains("S") Then
                Continue For
            End If
            Dim rangeView = CxToolDBClass.Get_CxTool_PX_RangeForPXIdAndRangeName(profileInfo.ActivityView.Id, rangeNum)
            '过滤
            Dim rangeScState As String = ScreenRangeLines(rangeView)
            ' Every handled range is named in the confirmation prompt, including ranges that will
            ' be kept because they are in use.
            rangeNames.Add(rangeView.Rows(0).Item("name"))
            ' An empty status from ScreenRangeLines means no steel property refers to this range,
            ' so its record and entity are queued for deletion.
            If rangeScState = "" Then
                rangeIds.Add(rangeView.Rows(0).Item("rangeId"))
                entitys.Add(rangeEntity)
            Else
                imformationStr = imformationStr & rangeScState & Environment.NewLine
            End If
        Next
        If imformationStr <> "" Then
            imformationStr = imformationStr & Environment.NewLine & "需在布置范围中修改为其他范围线后再删除"
        End If
        If rangeNames.Count > 0 Then
            tips = tips & "是否删除范围线"
        End If
        ' Names are joined with the separator from GetTips; for example, three names A, B and C
        ' give A、B、C.
        For i = 0 To rangeNames.Count - 1
            tips = tips & GetTips(rangeNames(i), i, rangeNames.Count - 1)
        Next
        '删除范围线
        If tips <> "" Then
            Dim state As DialogResult = MessageBox.Show(tips, "提示", MessageBoxButtons.YesNo)
            ' Declining cancels the whole batch; nothing has been deleted at this point.
            If state = DialogResult.No Then
                Return
            End If
        End If
        ' Database rows are removed first, then the drawing entities, and the in-use report is
        ' shown last.
        For Each rangeId In rangeIds
            CxToolDBClass.Delete_CxTool_PX_RangeForRangeId(rangeId)
        Next
        For Each ent In entitys
            CadObj.DeleteEntity(ent)
        Next
        If imformationStr <> "" Then
            MessageBox.Show(imformationStr, "提示", MessageBoxButtons.OK)
        End If
    End Sub

    ''' <summary>
    ''' Collects the range ids listed by the view's steel properties. Each RangeView is a
    ''' comma-separated list, except the literal value checked below, which is skipped.
    ''' </summary>
    Private Function GetAllRangeLine(profileId As Integer) As List(Of Integer)
        Dim rangeViews As New List(Of Integer)
        Dim pxView = CxToolDBClass.Load_CxTool_Steel_Propterty(profileId)
        For Each rebar In pxView
            If rebar.RangeView = "最大范围" Then
                Continue For
            End If
            Dim rangeViewArr = rebar.RangeView.Split(",")
            For Each view In rangeViewArr
                rangeViews.Add(view)
            Next
        Next
        Return rangeViews
    End Function

    ''' <summary>
    ''' Returns an empty string when the range is unused; otherwise it returns a message naming the
    ''' range and each referring row's gjmc. For example, with rangeView 3,12 the wrapped text
    ''' ,3,12, matches rangeId 12 but not rangeId 2.
    ''' </summary>
    Private Function ScreenRangeLines(rangeView As DataTable)
        Dim tips As String = ""
        ' Quotes are doubled for the SQL literal. The match is by whole comma-separated item of rangeView.
        Dim sql As String = $"select * from CxTool_Steel_Propterty where ',' + rangeView + ',' like '%,{Convert.ToString(rangeView.Rows(0).Item("rangeId")).Replace("'", "''")},%'"
        Dim ds As DataSet = Nothing
        g_db.QueryInterfacePara(sql, ds, Nothing)
        ' No result rows, or a null first cell, counts as unused.
        If ds Is Nothing OrElse
            ds.Tables.Count = 0 OrElse
            ds.Tables(0).Rows.Count = 0 OrElse
            IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
            Return ""
        End If
        tips = tips & $"范围线{rangeView.Rows(0).Item("name")},在当前剖面"
        ' Each referring row's gjmc is added in quotes, joined by GetTips.
        For i = 0 To ds.Tables(0).Rows.Count - 1
            Dim sql1 As String = $"select * from CxTool_PX where id = {Val(Convert.ToString(ds.Tables(0).Rows(i).Item("pid")))}"
            Dim ds1 As DataSet = Nothing
            g_db.QueryInterfacePara(sql1, ds1, Nothing)
            tips = tips & GetTips($"'{ds.Tables(0).Rows(i).Item("gjmc")}'", i, ds.Tables(0).Rows.Count - 1)
        Next
        tips = tips & $"中已被使用"
        Return tips
    End Function

    ''' <summary>
    ''' Appends the list separator unless current has reached count, the last index; with count 2,
    ''' indices 0 and 1 get a trailing 、 and index 2 does not.
    ''' </summary>
    Private Function GetTips(str As String, current As Integer, count As Integer) As String
        If current < count Then
            Return $"{str}、"
        End If
        Return str
    End Function
End Class
