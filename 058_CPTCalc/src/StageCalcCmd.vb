' Runs the floor calculation command inside Revit. It checks the lock, stores the Revit session
' objects in PubModule and loads project data. It stops early when no level division exists and
' the user declines the prompt, or when no floor qualifies. It then reads two row counts from the
' database, unjoins the geometry of every non-type element in one Revit transaction, fills memory
' settings and opens the calculation dialog. Data prepared by Init is cleared in Finally whether
' the dialog returns normally or throws.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports LockClass
Imports Func
Imports RevitLib
Imports SqlDbOperating

''' <summary>
''' 楼板计算
''' </summary>
''' <remarks></remarks>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class StageCalcCmd
    Implements Autodesk.Revit.UI.IExternalCommand

    ''' <summary>
    ''' Returns Failed if the first lock check fails, the level prompt is declined, the second lock
    ''' check gives anything but 1, 2 or 4, or no floor qualifies. Otherwise it returns Succeeded,
    ''' even when Calc throws, because that exception is shown and caught.
    ''' </summary>
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        BaseGraphy.InitAreaNum()

        If Not WELSAVIOLockClass.CheckDog Then Return Autodesk.Revit.UI.Result.Failed

        LogTextClass.WriteLogText("开始楼板计算：")

        Dim myapp As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim activeDoc As Document = commandData.Application.ActiveUIDocument.Document
        PubModule.m_doc = activeDoc
        PubModule.m_app = myapp
        PubModule.m_commandData = commandData
        PubModule.m_uiApp = commandData.Application

        Dim m_init As Init = New Init

        '初始化数据
        m_init.InitData(activeDoc)

        '没有分层不让计算：
        If Not Elevation.IsExistFloor(activeDoc, PubModule.listProjectLevel) Then
            If Not (New Prompt).ShowUnDiviseFloorMessage() Then Return Autodesk.Revit.UI.Result.Failed
        End If

        '更新加密锁授权信息
        Dim iUpdate As Integer = WELSAVIOLockClass.CaclTJCheckDog
        ' A result of 2 or 4 sets study mode and 1 clears it. A result of 3 or any other value
        ' ends the command with Failed before any database or model work.
        If iUpdate = 2 OrElse iUpdate = 4 Then
            PubModule.IsStudyVersion = True
        ElseIf iUpdate = 3 Then
            Return Autodesk.Revit.UI.Result.Failed
        ElseIf iUpdate = 1 Then
            PubModule.IsStudyVersion = False
        Else
            Return Autodesk.Revit.UI.Result.Failed
        End If

        ' The return value is discarded; the call is made only to set the two PubModule counts.
        Call GetRoomCalculatedCount()

        '该命令用于算量总面积，按总楼板求。
        Dim listFloor As List(Of Element) = GetStage(activeDoc)


        ' GetStage returns Nothing when the model has no floors and an empty list when none has
        ' the required type value, and both cases end here.
        If listFloor Is Nothing OrElse listFloor.Count = 0 Then
            Call (New Prompt).ShowMessage("当前项目中没有楼板，请放置楼板后再进行实体扣减！")
            Return Autodesk.Revit.UI.Result.Failed
        End If

        ' Every non-type element is collected, not only floors, because UnJoinGeometry processes
        ' the whole model.
        Dim listAllElem As List(Of Element) = (New FilteredElementCollector(activeDoc)).WhereElementIsNotElementType.ToElements()

        '解锁几何体
        UnJoinGeometry(activeDoc, listAllElem)

        Call m_init.InitCondition(activeDoc)
        '填写内存
        Call m_init.InitMemoryProper()

        PubModule.colHBLfids = New Collection

        ' Both flags are cleared so this run covers the whole project regardless of the values a
        ' previous command left in PubModule.
        PubModule.IsSingleComponentCalc = False
        PubModule.IsSomeComponentCalc = False

        Try
            PubModule.Zrdp = BaseGraphy.GetProjZrdpbg()
            PubModule.colProjectSettingFeature = BaseGraphy.GetProjectSettingFeature()
            '楼板计算
            Call Calc()
            ' This Return still lets Finally run before the method exits, so cleanup happens on
            ' success too.
            Return Autodesk.Revit.UI.Result.Succeeded
        Catch ex As Exception
            Call (New Prompt).ShowExceptionMessage(Nothing, ex.ToString())
        Finally
            m_init.ClearMemoryProper()
            m_init.ClearData()
        End Try
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    ''' <summary>
    ''' 楼板计算
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Calc()

        Dim CalcFrm As New StageCalcFrm

        CalcFrm.ShowDialog()
    End Sub

    ''' <summary>
    ''' 解锁全部图元
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UnJoinGeometry(ByVal doc As Document, ByVal listElem As List(Of Element))
        ' All unjoins share one Revit transaction. An exception on any element rolls back the
        ' changes made to all of them and is swallowed, so Execute continues with the model
        ' unchanged. Category names are matched in both Chinese and English forms. Elements with
        ' no 专业类型 value are skipped, and any other non-empty value falls to the last branch.
        Dim tran As New Transaction(doc, "analyse unjoin girder")
        tran.Start()
        Try
            Dim strCategoryName As String = String.Empty
            For i As Integer = 0 To listElem.Count - 1
                strCategoryName = RevitDBOClass.GetProperValue(listElem.Item(i), doc, "专业类型")
                If strCategoryName Is Nothing OrElse strCategoryName.Length = 0 Then
                    Continue For
                End If
                If strCategoryName = "楼板" OrElse strCategoryName = "Floors" Then
                    '开洞
                    UnJoinElems.RemoveElementCutting(doc, listElem.Item(i))
                ElseIf strCategoryName = "梁支撑/梁柱节点" OrElse strCategoryName = "梁钢筋" OrElse strCategoryName = "Beam Rebar" OrElse strCategoryName = "Rebar Shape" OrElse strCategoryName = "结构加强筋/钢筋附加" OrElse strCategoryName = "结构主筋/钢筋" Then
                    UnJoinElems.UnjoinGirder(doc, listElem.Item(i))
                ElseIf strCategoryName = "偏移截面" Then
                    RevitVersionClass.UnjoinGeometry(doc, listElem.Item(i), True)
                ElseIf strCategoryName = "墙饰条" OrElse strCategoryName = "墙面抹灰" OrElse strCategoryName = "墙面油漆" OrElse strCategoryName = "Walls" Then
                    '墙需要和别的解锁
                    UnJoinElems.UnjoinWallSingleWithDecorate(doc, listElem.Item(i))

                    RevitVersionClass.UnjoinGeometry(doc, listElem.Item(i), False)
                Else
                    '默认墙解锁
                    RevitVersionClass.UnjoinGeometry(doc, listElem.Item(i), False)
                    UnJoinElems.RemoveElementCutting1(doc, listElem.Item(i))
                End If

            Next
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
        End Try
    End Sub

    ''' <summary>
    ''' 取得房间计算项目和总量数目
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetRoomCalculatedCount() As Double
        ' Each count is stored only when its query succeeds; on failure the existing PubModule
        ' value is kept.
        Dim strSql As String
        strSql = "select * from indextotallist"
        ' The queue is cleared so no leftover value is bound to this query. Because the query has
        ' no "?", any leftover value would make QueryInterfacePara fail.
        SqlPublicModule.g_db.SqlParameters.Clear()
        Dim rsTmp As DataSet = Nothing
        If SqlPublicModule.g_db.QueryInterfacePara(strSql, rsTmp, "") Then
            PubModule.recordSomeZdyCount = rsTmp.Tables(0).Rows.Count
        End If

        strSql = "select * from indexAreaRoomProject"
        SqlPublicModule.g_db.SqlParameters.Clear()
        rsTmp = Nothing
        If SqlPublicModule.g_db.QueryInterfacePara(strSql, rsTmp, "") Then
            PubModule.recordSomeCount = rsTmp.Tables(0).Rows.Count
        End If
    End Function

    ''' <summary>
    ''' 取得所有楼板
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetStage(ByVal doc As Document) As List(Of Element)
        ' The element class first narrows the list to floor instances. Then the 专业类型 value is read
        ' from each floor's type, not the instance, and only floors whose type value is 楼板 are
        ' kept.
        Dim listFloor As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Floor)).WhereElementIsNotElementType.ToElements.ToList
        If listFloor Is Nothing OrElse listFloor.Count = 0 Then
            Return Nothing
        End If
        '筛选楼板
        Dim listFilterFloor As New List(Of Element)
        For Each f As Element In listFloor
            If RevitDBOClass.GetPropertyValue(doc.GetElement(f.GetTypeId()), "专业类型", doc) = "楼板" Then
                listFilterFloor.Add(f)
            End If
        Next
        Return listFilterFloor
    End Function
End Class
