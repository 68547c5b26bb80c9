' Implements a Revit external command that places wall carrier family instances and collects any
' errors from the run. It first isolates elements of the supported 类别 values in the active view,
' then shows QTLJForm to choose a mode. In one mode the user picks elements; in the other,
' elements are gathered level by level from the levels chosen in the form. In both modes the
' elements are sorted into pole, wall and variable-section beam lists and their geometry is
' unjoined. QTWallChangeClass then reads carrier data, loads family symbols and places instances;
' GetWallFloorCarrier must succeed before PlaceTheWallCarrier. Finally the temporary isolation is
' removed and the elements that were hidden before are hidden again.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports BaseControlLib.Progress
Imports NewUserControlProject
Imports RebarEngine
Imports RebarFunc
Imports RevitLib
Imports RevitLib.GetRevitElementClass
Imports RevitLib.RevitClass
Imports RevitLib.RevitDBOClass

''' <summary>
''' Manual transaction mode means every model change below must open its own Transaction, as each
''' step here does.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.UsingCommandData)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
Public Class QTWallRebarClass
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' The lock check runs before anything else, so a failed check returns Failed without
        ' touching the view or the model.
        If Not LockClass.WELSAVIOLockClass.GJCheckDog() Then
            Return Result.Failed
        End If
        '隐藏非泡台、墙和塔吊的图元
        Dim hideList As List(Of ElementId) = Nothing
        ' Isolates the supported categories in the active view and returns, through hideList, the
        ' targets that were hidden beforehand so the end of Execute can hide them again.
        LoadAimsElements(m_doc, hideList)
        '选择窗口
        Dim qtf As New QTLJForm()
        ' rcinfocol is filled by the dialog and later passed unchanged to QTWallChangeClass in
        ' both modes.
        Dim rcinfocol As Collection = Nothing
        qtf.m_doc = m_doc
        Dim formResult As QTLJForm.EnumQTWResult = qtf.ShowDialogForm(rcinfocol)
        '错误报警窗口
        Dim errorList As New List(Of ErrorData)
        Dim timeStr As String = ""

        ' For None nothing is generated, but control still falls through to the view restore after
        ' End Select.
        Select Case formResult
            Case QTLJForm.EnumQTWResult.None
                '不满足条件的，不执行生成 包括 选择构件不是墙和泡台，墙和泡台没有类名。误差大于规定数值的
            Case QTLJForm.EnumQTWResult.HandleChange
                Dim wallList As List(Of Element) = Nothing
                Dim poleList As List(Of Element) = Nothing
                Dim tWallList As List(Of Element) = Nothing
                '是否点击重新选择
                Dim isChooseAgain As Boolean
                Dim isStop As Boolean
                '是否继续执行
                Dim isGoOn As Boolean = True
                ' Repeats picking until the selection yields at least one wall and at least one
                ' pole or beam, until the user cancels, or until untagged elements force a stop.
                Do
                    Dim referEles As IList(Of Reference)
                    Try
                        '选择要修改的墙体
                        referEles = commandData.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element)

                        ' An empty pick shows a prompt and asks again without leaving the Try, so
                        ' a cancel here is also caught below.
                        While referEles Is Nothing OrElse referEles.Count = 0
                            ShowDialog(30052, True)
                            referEles = commandData.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element)
                        End While
                    Catch ex As Exception
                        ' PickObjects throws when the user cancels the pick, which ends the
                        ' command without generating anything.
                        isGoOn = False
                        Exit Do
                    End Try
                    QTLJJFilterWallAndPoleHandleChange(referEles, isChooseAgain, isStop, poleList, tWallList, wallList)
                    ' The empty branch is intentional: with isChooseAgain set the Do loop runs
                    ' again and the user picks anew.
                    If isChooseAgain Then

                    ElseIf isStop Then
                        isGoOn = False
                        Exit Do
                    Else
                        Exit Do
                    End If
                Loop
                If isGoOn Then
                    '进度条
                    DoubleProgress.Start()
                    DoubleProgress.SetProgress("开始计算", 1)
                    DoubleProgress.SetProgressCPT("请耐心等待~", 0)
                    ' This RoomUpdater flag is on only for the generation phase; the Finally below
                    ' turns it off even if placement throws.
                    RoomUpdater.m_bNewDreateForRoom = True
                    Dim t4 = New Transaction(Func.PubModule.doc, "解组图元")
                    Dim failOp = t4.GetFailureHandlingOptions
                    ' The FailureHandler preprocessor deals with failures raised while unjoining,
                    ' and SetClearAfterRollback clears failures if the transaction rolls back.
                    Dim pp = New FailureHandler
                    failOp.SetFailuresPreprocessor(pp)
                    failOp.SetClearAfterRollback(True)
                    t4.SetFailureHandlingOptions(failOp)
                    Try
                        ' Union merges the three lists and drops duplicates, so an element that
                        ' appears in more than one list is unjoined once.
                        Dim oldEleList = poleList.Union(wallList).Union(tWallList).ToList
                        t4.Start()
                        UnjoinGeometryList(m_doc, oldEleList)
                    Catch ex As Exception
                    Finally
                        ' Commit sits in Finally, so unjoins done before an exception are still
                        ' kept.
                        t4.Commit()
                    End Try
                    '修改构件
                    Try
                        ' The last argument is False for picked elements and True in the per-level
                        ' branch.
                        Dim qw As New QTWallChangeClass(poleList, wallList, tWallList, rcinfocol, False)
                        Dim wallFloorCarrier As Dictionary(Of String, Collection) = Nothing
                        ' GetWallFloorCarrier fills wallFloorCarrier and returns False when the
                        ' carrier family file cannot be found; in that case nothing is placed and
                        ' only a tip is shown.
                        Dim w As Boolean = qw.GetWallFloorCarrier(wallFloorCarrier)
                        '加载族文件
                        If Not w Then
                            DoubleProgress.Close()
                            PromptWindow.FloorTips(m_doc, "没有找到承重脚的族文件!")
                        Else
                            '加载族symbol
                            Dim poleSymbols As Dictionary(Of EnumWallPoleShape, FamilySymbol) = qw.LoadWallFimilyType()
                            '放置墙承载脚
                            qw.PlaceTheWallCarrier(wallFloorCarrier, poleSymbols)
                            '错误的记录起来的
                            For Each er As ErrorData In qw.ErrorCol
                                ' Errors from QTWallChangeClass are copied into the shared
                                ' errorList so a single ErrorFrm can show them after the run.
                                errorList.Add(er)
                            Next
                        End If
                    Catch ex As Exception
                        ' An unexpected exception is logged against the first selected wall,
                        ' carrying its message and stack trace, so the error window has an element
                        ' to point to.
                        If wallList IsNot Nothing AndAlso wallList.Count > 0 Then
                            errorList.Add(New ErrorData(wallList(0).Id.IntegerValue, ex.Message & ex.StackTrace, "生成墙承重出错!", 0, 0))
                        End If
                    Finally
                        DoubleProgress.Close()
                        '新建房间标记
                        RoomUpdater.m_bNewDreateForRoom = False
                    End Try


                    ' An empty time string skips the elapsed-time message box.
                    timeStr = DoubleProgress.GetNumTime()
                    If timeStr <> "" Then
                        System.Windows.Forms.MessageBox.Show("本次程序运行，总计用时：" + timeStr, "温馨提示")
                    End If
                    '报错的图元
                    If errorList.Count > 0 Then
                        ' The error list is deleted and then saved again before the form is shown
                        ' non-modally and on top.
                        Dim ef As New ErrorFrm
                        '错误框的
                        ef.InitData(commandData, errorList)
                        ef.DelGj_compute_errorlist()
                        ef.SaveGj_compute_errorlist()
                        ef.TopMost = True
                        ef.Show()
                    End If

                End If
            Case QTLJForm.EnumQTWResult.LevelChange
                ' With no levels chosen, nothing is generated and only the view restore runs.
                If qtf.mListLevel IsNot Nothing AndAlso qtf.mListLevel.Count > 0 Then
                    Dim previousLeveName As String = ""
                    Dim previousPoleList As List(Of Element) = Nothing
                    Dim previousWallList As List(Of Element) = Nothing
                    Dim previousTWallList As List(Of Element) = Nothing
                    Dim previousQTWallList As List(Of Element) = Nothing
                    '进度条
                    DoubleProgress.Start()
                    DoubleProgress.SetProgress("开始计算", qtf.mListLevel.Count)
                    RoomUpdater.m_bNewDreateForRoom = True

                    Try
                        ' The carrier dictionary and the symbols are created once and shared
                        ' across all levels; they are filled on the first level that has walls.
                        Dim wallFloorCarrier As Dictionary(Of String, Collection) = New Dictionary(Of String, Collection)
                        Dim poleSymbols As Dictionary(Of EnumWallPoleShape, FamilySymbol) = Nothing
                        For Each l As Level In qtf.mListLevel

                            DoubleProgress.SetProgress("正在处理" + l.Name + "楼层", 0)
                            DoubleProgress.SetProgressCPT("请耐心等待~", 0)
                            '获取墙、泡台、墙承
                            GetChangeElemByLevel(l, previousPoleList, previousWallList, previousTWallList, previousQTWallList)
                            ' A level with no "墙承" or "墙柱" elements is skipped, so its old "墙承重"
                            ' elements are not deleted.
                            If previousWallList.Count = 0 Then
                                Continue For
                            End If
                            ' previousLeveName is set here but not read anywhere else in this
                            ' method.
                            previousLeveName = l.Name
                            '解组图元
                            Dim t3 = New Transaction(Func.PubModule.doc, "解组图元")
                            Dim failOp = t3.GetFailureHandlingOptions
                            Dim pp = New FailureHandler
                            failOp.SetFailuresPreprocessor(pp)
                            failOp.SetClearAfterRollback(True)
                            t3.SetFailureHandlingOptions(failOp)
                            Try
                                ' Unjoins poles, walls and beams of the current level only; the
                                ' existing "墙承重" elements are left out because they are deleted
                                ' below.
                                Dim oldEleList = previousPoleList.Union(previousWallList).Union(previousTWallList).ToList
                                t3.Start()
                                UnjoinGeometryList(m_doc, oldEleList)
                            Catch ex As Exception
                            Finally
                                t3.Commit()
                            End Try
                            Dim qw As New QTWallChangeClass(previousPoleList, previousWallList, previousTWallList, rcinfocol, True)

                            ' poleSymbols stays Nothing until the first processed level, so
                            ' carrier data and family symbols are loaded once. If the family file
                            ' is missing, the loop stops for all remaining levels.
                            If poleSymbols Is Nothing Then
                                Dim w As Boolean = qw.GetWallFloorCarrier(wallFloorCarrier)
                                '加载族symbol
                                poleSymbols = qw.LoadWallFimilyType()
                                '加载族文件
                                If Not w Then
                                    DoubleProgress.Close()
                                    PromptWindow.FloorTips(m_doc, "没有找到承重脚的族文件!")
                                    Exit For
                                End If
                            End If
                            '删除已放置的墙承重
                            If previousQTWallList IsNot Nothing AndAlso previousQTWallList.Count > 0 Then
                                '墙承重ID集合
                                Dim eleIDs As New List(Of ElementId)
                                ' Deleting the "墙承重" elements already on this level means a rerun
                                ' replaces earlier carriers instead of adding duplicates.
                                For Each ele As Element In previousQTWallList
                                    eleIDs.Add(ele.Id)
                                Next
                                t3 = New Transaction(m_doc, "删除已经放置的墙承重" + "族")
                                t3.Start()
                                m_doc.Delete(eleIDs)
                                t3.Commit()
                            End If
                            '放置墙承载脚
                            qw.PlaceTheWallCarrier(wallFloorCarrier, poleSymbols)
                            '错误的记录起来的
                            For Each er As ErrorData In qw.ErrorCol
                                errorList.Add(er)
                            Next
                        Next

                    Catch ex As Exception
                        ' One exception stops all remaining levels and is logged against the first
                        ' wall of the level being processed when it was thrown.
                        If previousWallList IsNot Nothing AndAlso previousWallList.Count > 0 Then
                            Dim errData As New ErrorData(previousWallList(0).Id.IntegerValue, ex.Message & ex.StackTrace, "层类型转换对应有误!", 0, 0)
                            errorList.Add(errData)
                        End If

                    Finally
                        DoubleProgress.Close()
                        '新建房间标记
                        RoomUpdater.m_bNewDreateForRoom = False
                    End Try


                    timeStr = DoubleProgress.GetNumTime()
                    If timeStr <> "" Then
                        System.Windows.Forms.MessageBox.Show("本次程序运行，总计用时：" + timeStr, "温馨提示")
                    End If
                    '报错的图元
                    If errorList.Count > 0 Then
                        Dim ef As New ErrorFrm
                        '错误框的
                        ef.InitData(commandData, errorList)
                        ef.DelGj_compute_errorlist()
                        ef.SaveGj_compute_errorlist()
                        ef.TopMost = True
                        ef.Show()
                    End If

                End If

        End Select


        ' Runs whatever the dialog result was: it leaves temporary hide/isolate mode and hides
        ' again the targets that LoadAimsElements had unhidden. Execute then returns Succeeded.
        Dim t1 = New Transaction(m_doc, "隐藏图元")
        Try
            t1.Start()
            m_doc.ActiveView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryHideIsolate)
            '重新把不是管沟，泡台和墙的隐藏
            If hideList IsNot Nothing AndAlso hideList.Count > 0 Then
                HideElements(m_doc, m_doc.ActiveView, hideList)
            End If
        Catch ex As Exception

        Finally
            ' Commit in Finally keeps the change to the view mode even if re-hiding throws.
            t1.Commit()
        End Try
        Return Result.Succeeded
    End Function


    ''' <summary>
    ''' Finds elements in the active view whose 类别 is one of the supported values and records which
    ''' of them are hidden. It unhides those and temporarily isolates all found targets, leaving
    ''' only them visible while the user picks.
    ''' </summary>
    Private Sub LoadAimsElements(m_doc As Document, ByRef hideList As List(Of ElementId))
        '进度条
        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("正在处理过滤非墙、承重脚类型和泡台的族实例，请耐心等待!")
        Try
            hideList = New List(Of ElementId)
            Dim idList As New List(Of ElementId)
            Dim t1 = New Transaction(m_doc, "启用显示隐藏图元!")
            Try
                t1.Start()
                m_doc.ActiveView.EnableRevealHiddenMode()
                ' The collection runs while reveal-hidden mode is on inside t1, which is rolled
                ' back afterwards, so the mode switch is not kept.
                Dim eleCol = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).ToElements
                For Each ele As Element In eleCol
                    '得到构件的类型id
                    Dim typeId As ElementId = ele.GetTypeId
                    ' Elements with no type or an invalid type id are skipped. So is any element
                    ' whose type element's .NET type name contains "Instance".
                    If typeId Is Nothing OrElse typeId = New ElementId(-1) Then
                        Continue For
                    End If
                    '判断是不是族
                    If m_doc.GetElement(typeId).GetType.ToString.Contains("Instance") Then
                        Continue For
                    End If
                    ' Elements with a blank or missing 类别 value are never isolated.
                    Dim classifyString As String = GetPropertyValue(ele, "类别", Func.PubModule.doc)
                    If String.IsNullOrWhiteSpace(classifyString) Then
                        Continue For
                    End If
                    '双梁，管沟，墙或者泡台要满足要求
                    If "外墙板,悬挑板,封闭板,墙承,墙柱,变截面双梁,变截面单梁".Split(","c).Contains(classifyString) Then
                        ' Elements of the seven pole, wall and beam categories and of "墙承重" are
                        ' treated the same way: each is added to the isolate set and, if hidden,
                        ' to hideList.
                        idList.Add(ele.Id)
                        If ele.IsHidden(m_doc.ActiveView) Then
                            hideList.Add(ele.Id)
                        End If
                    ElseIf classifyString = "墙承重" Then
                        idList.Add(ele.Id)
                        If ele.IsHidden(m_doc.ActiveView) Then
                            hideList.Add(ele.Id)
                        End If
                    End If
                Next

            Catch ex As Exception

            Finally
                ' Rolling back discards the reveal-hidden switch; the ids gathered while it was
                ' active are kept in the lists.
                t1.RollBack()
            End Try
            Dim t2 = New Transaction(m_doc, "隐藏图元")
            Try
                t2.Start()
                If hideList IsNot Nothing AndAlso hideList.Count > 0 Then
                    ' Hidden targets must be unhidden first; otherwise isolating them would still
                    ' leave them invisible.
                    UnhideElements(m_doc, m_doc.ActiveView, hideList)
                End If
                m_doc.ActiveView.IsolateElementsTemporary(idList)
            Catch ex As Exception

            Finally
                t2.Commit()
            End Try
        Catch ex As Exception

        Finally
            ' Any exception in this method is swallowed. hideList may then be partly filled, but
            ' the marquee progress is always closed.
            MarqueeProgress.close()
        End Try
    End Sub

    '对选择阶段的相关条件判断
    ''' <summary>
    ''' 过滤墙和泡台 选择图元要求
    ''' </summary>
    ''' <param name="referEles">选择图元</param>
    Sub QTLJJFilterWallAndPoleHandleChange(referEles As IList(Of Reference), ByRef isChooseAgain As Boolean, ByRef isStop As Boolean, ByRef poleList As List(Of Element), ByRef tWallList As List(Of Element), ByRef wallList As List(Of Element))
        ' Resolves the picked references and sorts elements by their 类别 value into poles, walls
        ' and beams. Untagged family instances and walls are counted separately, and elements of
        ' any other category are ignored. Untagged elements set isStop; otherwise
        ' QTLJJSelectOnlyOneClassClues decides whether the user must pick again.
        Dim list = New List(Of Element)
        For Each refer As Reference In referEles
            list.Add(m_doc.GetElement(refer))
        Next
        '初始化是否选择重选为false
        isChooseAgain = False
        wallList = New List(Of Element)
        poleList = New List(Of Element)
        tWallList = New List(Of Element)
        Dim notClassPoleList = New List(Of Element)
        Dim notClassWallList = New List(Of Element)
        Dim isCountern = False
        For Each ele As Element In list
            '得到类名构件参数的属性值
            Dim classifyString As String = GetPropertyValue(ele, "类别", m_doc)
            ' In Visual Basic a Nothing string compares equal to "", so a missing parameter also
            ' counts as untagged. Untagged elements that are neither a FamilyInstance nor a Wall
            ' are dropped.
            If classifyString = "" Then
                If TypeOf ele Is FamilyInstance Then
                    '泡台
                    notClassPoleList.Add(ele)
                ElseIf TypeOf ele Is Wall Then
                    '墙
                    notClassWallList.Add(ele)
                End If

            Else
                Select Case classifyString
                    Case "外墙板", "悬挑板", "封闭板"
                        poleList.Add(ele)
                    Case "墙承", "墙柱"
                        wallList.Add(ele)
                    Case "变截面双梁", "变截面单梁"
                        tWallList.Add(ele)
                End Select
            End If
        Next
        '是否终止运行
        isStop = False
        '判断是否有墙或者泡台没有类名
        QTLJJNotClassClues(notClassPoleList, notClassWallList, isStop)
        ' The stop check comes before the reselect check, so an untagged element ends the command
        ' even when the tagged lists would otherwise be enough.
        If isStop Then
            '终止运行
            Exit Sub
        End If
        ' Example: two "墙承" walls and one "悬挑板" pass with isChooseAgain False, while walls alone
        ' trigger a reselect.
        QTLJJSelectOnlyOneClassClues(poleList, tWallList, wallList, isChooseAgain)
    End Sub

    ''' <summary>
    ''' 判断墙和泡台是否有类名提示
    ''' </summary>
    ''' <param name="notClassPoleList">泡台没有类名构件集合</param>
    ''' <param name="notClassWallList">墙没有类名构件集合</param>
    ''' <param name="isStop">是否停止运行</param>
    Sub QTLJJNotClassClues(notClassPoleList As List(Of Element), notClassWallList As List(Of Element), ByRef isStop As Boolean)
        '都有类名
        If notClassPoleList.Count = 0 AndAlso notClassWallList.Count = 0 Then
            ' When every picked pole and wall has a 类别 value, isStop keeps the False set by the
            ' caller.
            Exit Sub
        End If
        ' Either list being non-empty shows a tip, and the command stops in every such case.
        If notClassPoleList.Count <> 0 AndAlso notClassWallList.Count <> 0 Then
            PromptWindow.ComponentTip(m_doc, "墙或泡台缺失类名参数，请在属性栏中添加完毕后再次生成墙承重配筋!")
        ElseIf notClassPoleList.Count <> 0 Then
            PromptWindow.ComponentTip(m_doc, "泡台缺失类名参数，请选中墙或泡台在属性栏中添加类名!")
        ElseIf notClassWallList.Count <> 0 Then
            PromptWindow.ComponentTip(m_doc, "墙或泡台缺失类名参数，请在属性栏中添加完毕后再次生成墙承重配筋!")
        End If
        isStop = True
        Exit Sub
    End Sub

    ''' <summary>
    ''' 判断选项不同搜集不同构件的提示
    ''' </summary>
    Sub QTLJJSelectOnlyOneClassClues(PoleList As List(Of Element), tWallList As List(Of Element), WallList As List(Of Element), ByRef isChooseAgain As Boolean)
        '创建墙筋   泡台 墙体为空时
        If PoleList.Count = 0 AndAlso tWallList.Count = 0 AndAlso WallList.Count = 0 Then
            ' The checks are ordered, so only the first failing condition shows its prompt. All
            ' three empty, then no pole and no beam, then no wall.
            ShowDialog(50594, True)
            isChooseAgain = True
        ElseIf PoleList.Count = 0 AndAlso tWallList.Count = 0 Then
            ShowDialog(50638, True)
            isChooseAgain = True
        ElseIf WallList.Count = 0 Then
            ShowDialog(50700, True)
            isChooseAgain = True
        End If

    End Sub

    ''' <summary>
    ''' 获取标高对应的构件
    ''' </summary>
    ''' <param name="curLevel">标高</param>
    ''' <param name="poleList">泡台构件</param>
    ''' <param name="wallList">墙构件</param>
    ''' <param name="tWallList">变截面梁构件</param>
    ''' <param name="qtWallList">墙承重构件</param>
    Private Sub GetChangeElemByLevel(curLevel As Level, ByRef poleList As List(Of Element), ByRef wallList As List(Of Element), ByRef tWallList As List(Of Element), ByRef qtWallList As List(Of Element))
        ' Collects the elements of each category on the given level, including existing "墙承重"
        ' elements so the caller can delete them before placing new ones.
        Dim classList = New String() {"外墙板", "悬挑板", "封闭板", "墙承", "墙柱", "变截面双梁", "变截面单梁", "墙承重"}

        ' All four lists are always new, never Nothing, so the caller can read Count without a
        ' null check.
        poleList = New List(Of Element)
        wallList = New List(Of Element)
        tWallList = New List(Of Element)
        qtWallList = New List(Of Element)
        Dim classOtherList = New List(Of Element)
        For Each calss In classList
            '按照类名获取的构件
            Dim eles = GetRevitElementClass.GetElementByClassName(m_doc, calss, curLevel).ToList
            If eles Is Nothing OrElse eles.Count = 0 Then
                Continue For
            End If
            Select Case calss
                Case "外墙板", "悬挑板", "封闭板"
                    ' Union adds this category's elements to those already gathered and drops
                    ' duplicates. For example, 3 "外墙板" plus 2 "悬挑板" give 5 poles when all are
                    ' distinct.
                    poleList = poleList.Union(eles).ToList
                Case "墙承", "墙柱"
                    wallList = wallList.Union(eles).ToList
                Case "变截面双梁", "变截面单梁"
                    tWallList = tWallList.Union(eles).ToList
                Case "墙承重"
                    qtWallList = qtWallList.Union(eles).ToList
            End Select
        Next
    End Sub


    ''' <summary>
    ''' Shows msg in a TaskDialog only when isShow is True; the callers pass numeric codes, which
    ''' Visual Basic turns into their digit strings.
    ''' </summary>
    Private Sub ShowDialog(msg As String, Optional isShow As Boolean = True)
        If isShow Then
            TaskDialog.Show("温馨提示", msg)
        End If
        Return
    End Sub

End Class
