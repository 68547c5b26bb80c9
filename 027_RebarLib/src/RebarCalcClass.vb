' Runs batch rebar calculation and Revit rebar creation, level by level and class by class. For
' each level and class name, BatchCalc filters the valid host elements and clears their earlier
' stored results. It then runs either the standard calculation or the general-profile calculation
' on each element, and collects the old rebar belonging to those hosts. After both passes it
' deletes the old rebar, groups the results held in CalDoc.CalResultMgr.ListResult by host, and
' sets each host's cover before creating its rebar. Each per-element calculation clears ListResult
' first and copies out what it produced. Revit transaction failures are caught by a FailureHandler
' and turned into error marks by ErrorCollect.
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports RebarEngine
Imports RebarFunc
Imports RevitLib.RevitDBOClass
Imports RevitLib.RevitFloorClass

Partial Public Class RebarCalcClass

    ''' <summary>
    ''' One LimbCalcClass instance per RebarCalcClass. CalSingleStandardCPT assigns this same object
    ''' to every standard calculation it builds.
    ''' </summary>
    Public DrawGJZSGraph As RebarEngine.LimbCalcClass = New LimbCalcClass
    ''' <summary>
    ''' These collections are created once per RebarCalcClass and never reset here.
    ''' CalSingleStandardCPT assigns them to every standard cpt, so all elements of a batch are
    ''' handed the same four objects.
    ''' </summary>
    Dim SaveFamilyCol As New Collection
    Dim SaveInstanceCol As New Collection
    Dim SaveColGJ As New Collection
    Dim ArrangeInfosPL As New Collection

    Dim PoleRelationCol As New Collection

    ''' <summary>
    ''' Overwritten for every element in CalSingleStandardCPT, so it holds the solids of the element
    ''' calculated most recently. InitPillarOriginalSolid and BaseGraphy calculations read it.
    ''' </summary>
    Public pillarSolids As Solid() = Nothing

    ''' <summary>
    ''' Together with BoolTYGJCalc, this picks which passes BatchCalc runs and how many passes its
    ''' progress bar is divided into. When it is False, CalSingleStandardCPT builds no calculation
    ''' and still returns True.
    ''' </summary>
    Public Property BoolStandardCalc As Boolean = True
    Public Property BoolTYGJCalc As Boolean = True

    ''' <summary>
    ''' Keyed by the level/floor/class string built in BatchCalcClassNameByItem. When
    ''' GetProcessedCPT reports a hit, the stored component set is reused, and filtering, result
    ''' cleanup and old-rebar collection are skipped for that level and class.
    ''' </summary>
    Private mProcessedCPTMgr As RevitCalcManager.ProcessedCPTManager = Nothing

    Private mCalParamMgr As CalParamManager

    ''' <summary>
    ''' Queried by a belong-id string (host id, plus a class suffix for walls and span slabs) to
    ''' list the existing rebar of each host that is to be deleted.
    ''' </summary>
    Private mRebarData As RvtRebarData

    ''' <summary>
    ''' Passed to BatchCalcClassNameByItem to say which pass is running. GetCalcItemName turns it
    ''' into the label shown in the progress text.
    ''' </summary>
    Private Enum RebarCalcItem As Integer
        Standard = 0
        TYGJ = 1
    End Enum

    ''' <summary>
    ''' Each instance starts with an empty processed-component cache, so a new run never reuses
    ''' component sets found by an earlier instance.
    ''' </summary>
    Public Sub New(pParamMgr As CalParamManager)
        mProcessedCPTMgr = New RevitCalcManager.ProcessedCPTManager
        mCalParamMgr = pParamMgr

        '清楚计算文档的缓存数据
        CalDoc.ClearCacheData()
    End Sub


    ''' <summary>
    ''' For type names listed in BoardRebarLine.names, the element is cast to FamilyInstance and
    ''' cover is set on its Host instead of on the element itself. BatchCalc calls this for each
    ''' host just before CreateRevitRebar.
    ''' </summary>
    Private Sub SettingCover(ByVal elem As Element)
        If elem Is Nothing Then Exit Sub
        Dim Name As String = GetPropertyValue(elem, PropertyNames.TYPE_NAME, m_doc)
        Dim cInstance As RebarFunc.DB.CInstance = Nothing
        If BoardRebarLine.names.Contains(Name) Then
            cInstance = RebarFunc.DB.CElementCreate.CreateCInstance(Func.PubModule.doc, CType(elem, FamilyInstance).Host, Nothing)
        Else
            cInstance = RebarFunc.DB.CElementCreate.CreateCInstance(Func.PubModule.doc, elem, Nothing)
        End If

        mCalParamMgr.SetSingleRebarCoverType(cInstance)
    End Sub


#Region "标准计算——批量自动布置"

    ''' <summary>
    ''' Calculates one element with the standard calculation and returns copies of the results it
    ''' produced. It returns False only when no CalBase can be built for the element id. Calculation
    ''' errors are recorded through JudgeBox and still end in True. A ProgressException is rethrown
    ''' at each level so that a cancelled batch leaves the loop.
    ''' </summary>
    Private Function CalSingleStandardCPT(elem As Element, TypeName As String, eleFloor As Element, ByRef isBoardDataClear As Boolean,
                                   ByRef storageDatas As List(Of CxStorageData)) As Boolean
        storageDatas = New List(Of CxStorageData)

        ' ListResult is cleared first, so the copies taken at the end hold only this element's
        ' results.
        CalDoc.CalResultMgr.ListResult.Clear()

        Dim cbase As Calculate.CalBase = CalDoc.CreateCalBase(elem.Id.IntegerValue)
        If cbase Is Nothing Then Return False

        ' The solids are read before the calculation object exists, because
        ' InitPillarOriginalSolid needs them on the CalBase and BaseGraphy calculations take them
        ' as well.
        pillarSolids = RebarClass.GetPillarOriSolid(m_doc, elem)

        InitPillarOriginalSolid(cbase, pillarSolids)

        Dim cpt As CptCalBase = Nothing
        If BoolStandardCalc Then
            Try
                cpt = CalDoc.CreateCptCalBase(cbase, TypeName)
                If cpt IsNot Nothing Then

                    cpt.ClassName = TypeName

                    cpt.DrawGJZSGraph = DrawGJZSGraph
                    cpt.SaveFamilyCol = SaveFamilyCol
                    cpt.SaveInstanceCol = SaveInstanceCol
                    cpt.SaveColGJ = SaveColGJ
                    cpt.ArrangeInfosPL = ArrangeInfosPL
                    cpt.versionNmber = mCalParamMgr.VersionNumber

                    ' BaseGraphy calculations run inside a transaction whose failures go to
                    ' failureHandle. The Finally block commits even when Calc throws, so whatever
                    ' the calculation changed before the error is kept.
                    If TypeOf cpt Is BaseGraphy Then
                        Dim tmpBase As BaseGraphy = CType(cpt, BaseGraphy)
                        tmpBase.InitData(mCalParamMgr)

                        Dim failureHandle As New FailureHandler
                        Dim t As New Transaction(m_doc, "靴、帽、橙记录删除")
                        Dim tops As FailureHandlingOptions = t.GetFailureHandlingOptions()
                        ' Routing failures to the preprocessor keeps Revit's own failure dialogs
                        ' from interrupting the batch, and SetClearAfterRollback discards the
                        ' posted failures if the transaction is rolled back.
                        tops.SetFailuresPreprocessor(failureHandle).SetClearAfterRollback(True)
                        t.SetFailureHandlingOptions(tops)
                        t.Start()

                        Try
                            tmpBase.InitData(mCalParamMgr)
                            tmpBase.eleFloor = eleFloor
                            tmpBase.pillarSolids = pillarSolids
                            tmpBase.Calc()

                            CalDoc.CalResultMgr.AddSuccedCalcEle(cbase.Id)
                        Catch ex As Exception
                            ' A ProgressException is rethrown before JudgeBox so that a cancel is
                            ' not recorded as a per-element error.
                            If TypeOf ex Is Exceptions.ProgressException Then Throw ex
                            CalDoc.JudgeBox(ex, tmpBase.CBase)
                        Finally
                            t.Commit()
                        End Try

                        ' This runs after the commit, because Revit hands failures to the
                        ' preprocessor while the transaction is committed.
                        ErrorCollect(m_doc, failureHandle.errorList)

                    Else
                        ' Other cpts whose class name is in TypeCollection.TypeList, except PT梁,
                        ' get a calculation beam attached. DirectCast throws if the cpt is not a
                        ' NewGirderBaseClass, and the outer Catch then reports it.
                        If (Not TypeName.Equals("PT梁")) AndAlso BaseControlLib.TypeCollection.TypeList.Contains(TypeName) Then
                            DirectCast(cpt, NewGirderBaseClass).mBeam = CalDoc.CreateCalBeam(elem.Id.IntegerValue, False)
                        End If

                        '清除或分段数据收集
                        Try
                            ' The flag is passed ByRef, so only the first element that reaches
                            ' this point clears the shared data. The caller's variable then turns
                            ' False, and later elements in the same level/class loop add to the
                            ' data instead of clearing it.
                            If isBoardDataClear Then
                                cpt.ClearData()
                                isBoardDataClear = False
                            End If
                            cpt.Calc()
                            CalDoc.CalResultMgr.AddSuccedCalcEle(cbase.Id)
                        Catch ex As Exception
                            If TypeOf ex Is Exceptions.ProgressException Then Throw ex
                            CalDoc.JudgeBox(ex, cpt.CBase)
                        End Try

                    End If


                End If
            Catch ex As Exception
                ' Catches errors raised while building or wiring the cpt. When creation itself
                ' failed, cpt is Nothing and the error is not reported.
                If TypeOf ex Is Exceptions.ProgressException Then Throw ex
                If cpt IsNot Nothing Then CalDoc.JudgeBox(ex, cpt.CBase)
            End Try
        End If

        ' Each item is copied with ShallowCopy, so the returned list stays filled when the next
        ' element clears ListResult. Objects referenced by an item are still shared with the
        ' original.
        For Each item In CalDoc.CalResultMgr.ListResult
            storageDatas.Add(item.ShallowCopy())
        Next

        Return True
    End Function
#End Region

#Region "通用轮廓——批量自动布置"

    ''' <summary>
    ''' General-profile pass for one element. For any class other than 立柱, an element that has
    ''' stored Cx views is calculated with the 立柱 calculation whatever its own class is. Elements of
    ''' class 立柱 get no calculation here. Errors are recorded by message and never rethrown, and the
    ''' method returns False only when no CalBase can be built.
    ''' </summary>
    Private Function CalSingleGJTYCPT(elem As Element, TypeName As String, ByRef isBoardDataClear As Boolean,
                                    ByRef storageDatas As List(Of CxStorageData)) As Boolean

        storageDatas = New List(Of CxStorageData)
        CalDoc.CalResultMgr.ListResult.Clear()


        Dim eleFloor As Element = GetElemFloorLevel(m_doc, elem, mCalParamMgr.ListAllLevels)

        Dim cbase As Calculate.CalBase = CalDoc.CreateCalBase(elem.Id.IntegerValue)
        If cbase Is Nothing Then Return False

        If Not New String() {"立柱"}.Contains(TypeName) Then
            Try
                If CxToolDBClass.HasDbCxViews(cbase.Id) Then
                    ' The CptCalBase returned for 立柱 is used as a BaseGraphy. If it is some other
                    ' type, the cast throws and the Catch records the error.
                    Dim tmpGraphy As BaseGraphy = CalDoc.CreateCptCalBase(cbase, "立柱")
                    tmpGraphy.InitData(mCalParamMgr)
                    tmpGraphy.Calc()
                    CalDoc.CalResultMgr.AddSuccedCalcEle(cbase.Id)
                End If
            Catch ex As Exception
                CalDoc.JudgeBox(ex.Message, elem.Id.IntegerValue, TypeName, 0, 0)
            End Try
        End If

        For Each item In CalDoc.CalResultMgr.ListResult
            storageDatas.Add(item.ShallowCopy())
        Next

        Return True
    End Function

#End Region


    ''' <summary>
    ''' Merges results per component id. When the id already exists, the new items are appended to
    ''' the list stored under it, so the first list passed for that id is the one that grows.
    ''' </summary>
    Private Sub AddComponentIDAndStorage(eid As Integer, storageDatas As List(Of CxStorageData),
                                         ByRef componentIDAndStorage As Dictionary(Of Integer, List(Of CxStorageData)))
        If componentIDAndStorage.ContainsKey(eid) Then
            componentIDAndStorage(eid).AddRange(storageDatas)
        Else
            componentIDAndStorage.Add(eid, storageDatas)
        End If
    End Sub

    ''' <summary>
    ''' Keeps ids unique and in first-seen order by a linear Contains check before adding.
    ''' </summary>
    Private Sub AddSuccedID(id As Integer, ByRef sucIds As List(Of Integer))
        If Not sucIds.Contains(id) Then sucIds.Add(id)
    End Sub

    ''' <summary>
    ''' Creates the Revit rebar for one host in two transactions: the first sets bar types and hook
    ''' parameters, the second arranges the bars using the dictionary the first returned. Nothing
    ''' happens when IsOnlyCalc is set or when there are no results.
    ''' </summary>
    Private Sub CreateRevitRebar(eleId As Integer, ByRef storageDatas As List(Of CxStorageData))
        ' The CalBase is used here only to attach errors from either step to the host.
        Dim cBase As Calculate.CalBase = CalDoc.CreateCalBase(eleId)

        If Not mCalParamMgr.InputParam.IsOnlyCalc Then
            If storageDatas.Count > 0 Then
                Dim t As New Transaction(m_doc, "生成三维钢筋")

                '七、设置钢筋样式
                Dim dicTypeData As Dictionary(Of Integer, RvtRebarCreateTypeData) = Nothing
                Try
                    t.Start()

                    ' If this call throws, dicTypeData stays Nothing, and that value is what
                    ' ArrangeRebar then receives.
                    dicTypeData = RebarCreateClass.SettingRebarBarTypeAndHookParameter(CalDoc, mCalParamMgr, storageDatas)
                Catch ex As Exception
                    CalDoc.JudgeBox(ex, cBase)
                Finally
                    t.Commit()
                End Try

                '布置三维钢筋
                t = New Transaction(m_doc, "实际生成三维钢筋")

                ' The failure handler is attached only to the arranging transaction, so only
                ' failures raised while placing bars become error marks.
                Dim failureHandle As New FailureHandler
                Dim tops As FailureHandlingOptions = t.GetFailureHandlingOptions()
                tops.SetFailuresPreprocessor(failureHandle).SetClearAfterRollback(True)
                t.SetFailureHandlingOptions(tops)

                ' The outer Catch handles exceptions thrown by the Commit in the inner Finally,
                ' and rolls back if the transaction is still open.
                Try
                    Try
                        t.Start()

                        RebarCreateClass.ArrangeRebar(dicTypeData, CalDoc, mCalParamMgr, storageDatas)
                    Catch ex As Exception
                        CalDoc.JudgeBox(ex, cBase)
                    Finally
                        t.Commit()
                    End Try
                Catch ex As Exception
                    If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
                    CalDoc.JudgeBox(ex, cBase)
                End Try

                ErrorCollect(m_doc, failureHandle.errorList)

            End If
        End If
    End Sub

    ''' <summary>
    ''' 批量自动布置生成三唯钢筋,只包括标准与非标准
    ''' </summary>
    ''' <param name="ckLevelList"></param>
    ''' <param name="ClassNames"></param>
    ''' <param name="pModelc"></param>
    Private Sub BatchCalc(ckLevelList As List(Of Level), ClassNames As List(Of String),
                          pModelc As ModelCheck)
        ' totalModule counts the enabled passes and feeds the progress step. With 2 levels, 3
        ' classes and both passes, the step is 100 / (2 × 3 × 2) ≈ 8.33, so after all twelve
        ' level/class steps curProgressVal reaches 100. An empty list makes the divisor zero; in
        ' Double division that gives Infinity rather than an exception, and the loops then do
        ' nothing.
        Dim totalModule As Integer = 1
        If BoolStandardCalc AndAlso BoolTYGJCalc Then
            totalModule = 2
        End If

        Dim progressVal As Double = 100.0 / (ckLevelList.Count * ClassNames.Count * totalModule)
        Dim curProgressVal As Double = 0.0

        '1:所选楼层判断----------------------------------------------
        For Each itemLevel In ckLevelList
            ' Every selected level is checked before any calculation starts. The first level
            ' without a floor name is reported and the whole batch ends with nothing calculated.
            Dim curFloor As String = GetPropertyValue(itemLevel, PropertyNames.NAME_CN_FLOOR, m_doc)
            If String.IsNullOrWhiteSpace(curFloor) Then
                CalDoc.JudgeBox(Language.L_CBSZJ00535, itemLevel.Name)
                Return
            End If
        Next

        '2:开始批量计算----------------------------------------------
        Dim delListRebar As New List(Of ElementId)
        ' The standard pass covers every level and class before the general-profile pass starts.
        ' Both passes add the old rebar of the hosts they process to the same delListRebar.
        If BoolStandardCalc Then
            '标准 
            For Each itemLevel In ckLevelList
                For Each TypeName In ClassNames
                    BatchCalcClassNameByItem(TypeName, itemLevel, progressVal, RebarCalcItem.Standard, delListRebar)
                    curProgressVal += progressVal
                    Progress.DoubleProgress.SetProgress(curProgressVal)
                Next
            Next
        End If

        ' Called once between the two passes, even when the standard pass is disabled.
        pModelc.StopAll()

        If BoolTYGJCalc Then
            '一般轮廓
            For Each itemLevel In ckLevelList
                For Each TypeName In ClassNames
                    BatchCalcClassNameByItem(TypeName, itemLevel, progressVal, RebarCalcItem.TYGJ, delListRebar)
                    curProgressVal += progressVal
                    Progress.DoubleProgress.SetProgress(curProgressVal)
                Next
            Next
        End If

        Progress.DoubleProgress.SetProgress("计算完成!", Progress.DoubleProgress.GetCurProgress())
        Progress.DoubleProgress.SetProgressCPT("计算完成!", Progress.DoubleProgress.GetCurProgressCPT())

        ' Old rebar is deleted only after both passes, so it is gone before the new rebar is
        ' created. A failed delete is rolled back and reported, and no new rebar is created.
        If delListRebar.Count > 0 Then
            Dim t As Transaction = Nothing
            Try
                t = New Transaction(m_doc, "删除草图上生失败的钢筋")
                t.Start()
                m_doc.Delete(delListRebar)
            Catch ex As Exception
                If t IsNot Nothing AndAlso t.GetStatus() = TransactionStatus.Started Then t.RollBack()
                CalDoc.JudgeBox(ex.Message, "删除草图上生失败的钢筋")
                Return
            Finally
                ' Reached after a successful Delete. After a failure the transaction was already
                ' rolled back, so its status is no longer Started and nothing is committed.
                If t IsNot Nothing AndAlso t.GetStatus() = TransactionStatus.Started Then t.Commit()
            End Try
        End If

        '3:生成钢筋----------------------------------------------
        Progress.DoubleProgress.SetProgress("开始生成三维钢筋", Progress.DoubleProgress.GetCurProgress())
        ' The component bar restarts at 0 here, because the creation loop below advances it from
        ' the value it currently has.
        Progress.DoubleProgress.SetProgressCPT("计算完成!", 0)
        If Not mCalParamMgr.InputParam.IsOnlyCalc Then
            If CalDoc.CalResultMgr.ListResult.Count > 0 Then
                ' Groups what ListResult holds at this point by SteelModule.Fid, so each host gets
                ' a single CreateRevitRebar call. perProgress leaves one share unused: with 3
                ' hosts it is 25, and the component bar reaches 75 before being set to the final
                ' value.
                Dim createCalResult = CalDoc.CalResultMgr.ListResult.GroupBy(Function(itemCx) itemCx.SteelModule.Fid)
                Dim perProgress As Double = 100 / (createCalResult.Count() + 1)
                For Each itemRes In createCalResult
                    Progress.DoubleProgress.SetProgressCPT("正在创建 ID:" & itemRes.Key & " 钢筋", Progress.DoubleProgress.GetCurProgressCPT() + perProgress)
                    '设置构建的保护层为基础设置值
                    Dim hostElm As Element = Func.PubModule.doc.GetElement(New ElementId(itemRes.Key))
                    SettingCover(hostElm)
                    CreateRevitRebar(itemRes.Key, itemRes.ToList())
                Next
            End If
        End If

        ' The results and steel modules are saved even when IsOnlyCalc skipped rebar creation.
        CalDoc.CalResultMgr.SaveCxStorageData()
        Progress.DoubleProgress.SetProgressCPT("生成三维钢筋完成!", Progress.DoubleProgress.GetCurProgress())

        '保存钢筋到数据库.位图等
        RebarProperUtility.SaveRebarBitMapShapeCol()
        CalDoc.CalResultMgr.SaveSteelModule()
    End Sub

    ''' <summary>
    ''' 批量自动钢筋布置时,根据具体某一类别生成其三维钢筋,包括标准与非标准.
    ''' </summary>
    ''' <param name="checkedName"></param>
    ''' <param name="eleFloor"></param>
    ''' <param name="perTypeVal"></param>
    ''' <param name="calItem"></param>
    ''' <remarks></remarks>
    Private Sub BatchCalcClassNameByItem(checkedName As String, eleFloor As Level, perTypeVal As Double, calItem As RebarCalcItem,
                                         ByRef delListRebar As List(Of ElementId))
        ' Runs one pass for one class on one level. It resolves the component set (from the cache
        ' or by filtering), then calculates each element and reports progress on both bars.
        Dim curCalItem As String = GetCalcItemName(calItem)
        Dim curFloor As String = GetPropertyValue(eleFloor, PropertyNames.NAME_CN_FLOOR, m_doc)

        Dim floorStr As String = "楼层号:" & curFloor & "," & "CLASS:" & checkedName & "," & curCalItem
        Progress.DoubleProgress.SetProgress(floorStr, Progress.DoubleProgress.GetCurProgress())

        ' The key contains the level id, the floor name and the class name but not calItem, so the
        ' standard and general-profile passes for the same level and class look up the same cache
        ' entry.
        Dim pHedSolid As String = eleFloor.Id.ToString() & "-楼层号：" & curFloor & "-divideClass:" & checkedName
        Dim effectiveCpts As RevitCalcManager.EffectiveCPT = Nothing

        ' Only on a cache miss are stored results cleaned up and the hosts' old rebar added to
        ' delListRebar.
        If Not mProcessedCPTMgr.GetProcessedCPT(pHedSolid, effectiveCpts) Then
            effectiveCpts = FilterCPTWhenBatchCalc(checkedName, eleFloor)

            '处理批量布置前的单图元结果的问题
            ProcCPTResultInDataBase(effectiveCpts, checkedName, eleFloor)

            If effectiveCpts IsNot Nothing Then
                Dim allEleIds As List(Of ElementId) = effectiveCpts.GetAllHostId()

                For Each eleId As ElementId In allEleIds
                    Dim pId As String = eleId.ToString()
                    Dim delRebarLst As List(Of ElementId) = Nothing
                    ' The belong id is the host id as a string, with a class suffix for two
                    ' classes. For example, host 1234 under 剪力墙 becomes "1234-剪力墙", while a host
                    ' of any other class stays "1234".
                    If checkedName = "剪力墙" Then
                        pId += "-剪力墙"
                    ElseIf checkedName = "跨间板" Then
                        pId += "-跨间板"
                    End If

                    delRebarLst = mRebarData.GetRebarByBelongId(pId)
                    delListRebar.AddRange(delRebarLst)
                Next
            End If
        End If

        If effectiveCpts Is Nothing OrElse effectiveCpts.IsNothing() Then
            Return
        End If

        Dim listEle As List(Of Element)

        listEle = effectiveCpts.CalElems
        ' This step's share of the main bar is split evenly across the elements. With perTypeVal
        ' 8.33 and 4 elements, each element adds about 2.08 to the main bar and 25 to the
        ' component bar.
        Dim peElmVal As Double = perTypeVal / listEle.Count '分解单图元进度条
        Dim progressVal As Double = 100.0 / listEle.Count   'CPT进度条
        Dim curProgressVal As Double = 0.0

        ' Starts True for every level/class call and is passed ByRef, so the per-element
        ' calculation can clear shared data once and then turn it off.
        Dim isCptClear As Boolean = True
        Dim sucIds As New HashSet(Of Integer)

        '1:进行标准或者非标准计算 ---------------------------------------------
        For index As Integer = 0 To listEle.Count - 1
            ' In study mode only the first 50 elements (indices 0 to 49) are calculated, after
            ' which the method returns.
            If mCalParamMgr.InputParam.IsStudy Then
                If index = 50 Then
                    Return
                End If
            End If

            Dim item As Element = listEle(index)
            ' Nothing entries and groups are skipped before the progress bars move, so they use up
            ' no progress.
            If item Is Nothing OrElse TypeOf item Is Group Then Continue For

            Dim curName As String = GetPropertyValue(item, PropertyNames.TYPE_NAME, m_doc)
            ' An element typed 暗柱 is calculated as 剪力墙 during the 剪力墙 class, and every element met
            ' during the 跨间板 class is calculated as 跨间板.
            If curName = "暗柱" AndAlso checkedName = "剪力墙" Then
                curName = "剪力墙"
            ElseIf checkedName = "跨间板" Then
                curName = "跨间板"
            End If

            curProgressVal += progressVal
            Progress.DoubleProgress.SetProgress(Progress.DoubleProgress.GetCurProgress() + peElmVal)

            Dim refreshStr As String = "图元:" & item.Name & " 当前ID:" & item.Id.IntegerValue
            Progress.DoubleProgress.SetProgressCPT(refreshStr, curProgressVal)

            Try
                CalSingleCPT(item, curName, calItem, isCptClear)
            Catch ex As Exception
                ' A ProgressException closes the progress window and leaves the calculation.
                If TypeOf ex Is Exceptions.ProgressException Then
                    Progress.DoubleProgress.Close()
                    Throw
                Else
                    ' Any other exception is recorded against the element with its stack trace,
                    ' and the loop moves on to the next element.
                    CalDoc.JudgeBox(ex.Message + ex.StackTrace, item.Id.IntegerValue, curName, 0, 0)
                End If
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Any value other than the two enum members gives an empty label.
    ''' </summary>
    Private Function GetCalcItemName(calItem As RebarCalcItem) As String
        Dim curCalItem As String = ""
        If calItem = RebarCalcItem.Standard Then
            curCalItem = "标准"
        ElseIf calItem = RebarCalcItem.TYGJ Then
            curCalItem = "通用轮廓"
        End If

        Return curCalItem
    End Function

    ''' <summary>
    ''' Returns Nothing when the class has no arrange component name or the level has no elements of
    ''' it. ProcCPTResultInDataBase then deletes the stored results for the whole class on that
    ''' floor.
    ''' </summary>
    Private Function FilterCPTWhenBatchCalc(checkedName As String, eleFloor As Level) As RevitCalcManager.EffectiveCPT
        Dim classType As String = DefineCatalogueOfBatchArrange.GetNeedArrangeComponentName(checkedName)
        If classType Is Nothing Then Return Nothing

        Dim elemsOfFloor As List(Of Element) = FilterElementClass.GetElements(m_doc, classType, eleFloor)
        If elemsOfFloor.Count = 0 Then Return Nothing

        Dim pEffectiveCpt As RevitCalcManager.EffectiveCPT = GetFilterEffectiveComponent(elemsOfFloor, False)
        Return pEffectiveCpt
    End Function

    ''' <summary>
    ''' Deletes the stored results of this class on this floor before recalculating. With a
    ''' component set, it passes the string of locked ids and then refreshes the rebar data of the
    ''' elements to be calculated.
    ''' </summary>
    Private Sub ProcCPTResultInDataBase(pEffectiveCpt As RevitCalcManager.EffectiveCPT, checkedName As String, eleFloor As Level)
        Dim curFloor As String = CalDoc.LevelMgr.GetFloorName(eleFloor.Id.IntegerValue)

        If pEffectiveCpt Is Nothing Then
            GjResultUtility.DeleteResultClassByClass(curFloor, checkedName, "")
        Else
            Dim lockStr As String = pEffectiveCpt.GetAllLockStr()
            GjResultUtility.DeleteResultClassByClass(curFloor, checkedName, lockStr)

            Dim listEle = pEffectiveCpt.CalElems
            If listEle.Count > 0 Then
                ' The shared document is assigned just before the rebar data refresh.
                Func.PubModule.doc = m_doc
                BaseGraphy.RefreshRebarDataOfHandCalc(m_doc, listEle, mCalParamMgr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads girder part properties, the floor list, all rebar data and the bitmaps before a run.
    ''' </summary>
    Private Sub InitProjectData()
        SqlRebarData.GetAllgirder_rebar_part_proper(GirderFKModelClass.GirderProperCol)
        RevitLib.RevitClass.RevitFloorList = RevitLib.RevitDBOClass.GetRevitFloor(Func.PubModule.doc)
        RebarDbClass.ReadAllData()
        RebarProperUtility.LoadAllBitmap()
    End Sub


    ''' <summary>
    ''' Collects the elements of every chosen class, without filtering by level, and classifies
    ''' their rebar. When some of that rebar is not Cx rebar, the user is asked. Only an OK answer
    ''' sets DeleteType to 1; any other answer keeps the default.
    ''' </summary>
    Private Function GetDelRebarDic(ckLevelList As List(Of Level),
                                    ClassNames As List(Of String),
                                    ByRef ProjectBoxCross As CustomElementManager) As RvtRebarData
        Dim eleList As New List(Of Element)

        For Each TypeName In ClassNames
            Dim classType As String = DefineCatalogueOfBatchArrange.GetNeedArrangeComponentName(TypeName)
            Dim oEleList As List(Of Element) = FilterElementClass.GetElements(classType)
            eleList.AddRange(oEleList)
        Next

        '取三维钢筋：标准、自定义
        Dim tmpResult = RvtRebarData.ClassiFyAllRebar(eleList)
        If tmpResult.HasNotCxRebar Then
            Dim fm As New IncludeNotCxShowForm
            fm.StartPosition = FormStartPosition.CenterParent
            Dim res = fm.ShowDialog
            If res = DialogResult.OK Then
                tmpResult.DeleteType = 1
            End If
        End If
        Return tmpResult
    End Function

    ''' <summary>
    ''' Acts only when the active view is 3D at Fine detail with one of the three listed display
    ''' styles, and the user answers Yes. Then every rebar in that view whose host id is in sucIds
    ''' is made solid and unobscured.
    ''' </summary>
    Private Sub ShowRebar(sucIds As List(Of Integer), displayInView As Boolean)
        If displayInView Then  '显示钢筋
            If TypeOf m_doc.ActiveView Is View3D Then
                Dim view3d As View3D = CType(m_doc.ActiveView, View3D)
                If view3d.DetailLevel = ViewDetailLevel.Fine AndAlso
                    (view3d.DisplayStyle = DisplayStyle.ShadingWithEdges OrElse view3d.DisplayStyle = DisplayStyle.FlatColors OrElse
                     view3d.DisplayStyle = DisplayStyle.RealisticWithEdges) Then

                    '可以进行控制
                    Dim result As Integer = MessageBox.Show(
                        CommandResString.L_UcknsDlgsUckdssckluDadsncsdlDoui,
                        "提示",
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question
                    )
                    If result = DialogResult.Yes Then
                        Dim t As New Transaction(m_doc, "钢筋展示")
                        Try
                            t.Start()

                            Dim tmpRebarIds As New List(Of ElementId)
                            ' The collector is limited to the view's id, so only rebar visible in
                            ' that 3D view is considered. Ids are gathered first and changed
                            ' afterwards.
                            Dim filterElem = New FilteredElementCollector(m_doc, view3d.Id).OfClass(GetType(Autodesk.Revit.DB.Structure.Rebar))
                            For Each ite As Autodesk.Revit.DB.Structure.Rebar In filterElem
                                If sucIds.Contains(ite.GetHostId.IntegerValue) Then
                                    tmpRebarIds.Add(ite.Id)
                                End If
                            Next

                            For Each itemId As ElementId In tmpRebarIds
                                Dim elem As Element = m_doc.GetElement(itemId)
                                CType(elem, Autodesk.Revit.DB.Structure.Rebar).SetSolidInView(view3d, True)
                                CType(elem, Autodesk.Revit.DB.Structure.Rebar).SetUnobscuredInView(view3d, True)
                            Next
                            tmpRebarIds.Clear()

                        Catch ex As Exception

                        Finally
                            t.Commit()
                        End Try
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only 墩承台 and 墩帽 CalBases receive original solids, converted from Revit solids to CxSolid.
    ''' The DirectCast relies on the CalBase being the subclass that matches its class name.
    ''' </summary>
    Private Sub InitPillarOriginalSolid(ByRef pCbase As Calculate.CalBase, pillarSolids As Solid())
        If Not New String() {"墩承台", "墩帽"}.Contains(pCbase.ClassName) Then Return
        If pillarSolids Is Nothing OrElse pillarSolids.Length = 0 Then Return

        Dim tmpCxSolids As New List(Of CXSolidClass.CxSolid)
        For Each ite As Solid In pillarSolids
            Dim tmpCxSolid As CXSolidClass.CxSolid = RevitTranCxSolid.TransformCxAndRvt.RvtSolidToCxSolid(ite)
            tmpCxSolids.Add(tmpCxSolid)
        Next

        If pCbase.ClassName = "墩承台" Then
            DirectCast(pCbase, Calculate.CalPier).OriginalSolids = tmpCxSolids.ToArray()
        ElseIf pCbase.ClassName = "墩帽" Then
            DirectCast(pCbase, Calculate.CalPillarCap).OriginalSolids = tmpCxSolids.ToArray()
        End If
    End Sub

    ''' <summary>
    ''' Returns each listed element followed by the elements it crosses, without duplicates; the
    ''' first occurrence of each id is kept. The class checks use String.Contains on a joined
    ''' string, so they are substring tests. For example, a type named 暗柱 matches inside 标准暗柱 and
    ''' takes the 剪力墙 branch.
    ''' </summary>
    Private Function GetCrossElement(actualCalcList As List(Of ElementId)) As List(Of Element)
        Dim divideClassList As String = "跨间板"
        Dim skeletonClassList As String = "标准剪力墙,标准暗梁,标准端柱,标准暗柱"
        Dim elemList As New List(Of Element)

        For Each ite As ElementId In actualCalcList
            Dim itemElem As Element = m_doc.GetElement(ite)
            elemList.Add(itemElem)
            Dim crossList As List(Of Element) = Nothing
            Dim itemTypeName As String = GetPropertyValue(itemElem, PropertyNames.TYPE_NAME, Func.PubModule.doc)
            If divideClassList.Contains(itemTypeName) Then
                crossList = GetDetailLineCrossElement(itemElem, "暗柱")

            ElseIf skeletonClassList.Contains(itemTypeName) Then
                crossList = GetDetailLineCrossElement(itemElem, "剪力墙")

            Else
                crossList = GetCommonCrossElement(itemElem)
            End If
            If crossList IsNot Nothing Then elemList.AddRange(crossList)
        Next

        Dim newList As New List(Of Element)
        Dim newIdHash As New HashSet(Of Integer)
        For Each ite As Element In elemList
            Dim curId As Integer = ite.Id.IntegerValue
            If newIdHash.Contains(curId) Then Continue For
            newIdHash.Add(curId)
            newList.Add(ite)
        Next
        Return newList
    End Function

    ''' <summary>
    ''' 获取与当前构件相交的所有构件
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Private Function GetCommonCrossElement(elem As Element, Optional className As String = Nothing, Optional range As Double = 10) As List(Of Element)
        Dim retList As List(Of Element) = RebarFunc.FilterElementClass.GetIntersectElements(m_doc, elem, className, range)
        Return retList
    End Function

    '获取与梁纵筋钢筋相交或者内含梁纵筋的所有图元
    Private Function GetDetailLineCrossElement(detailLineEle As Element, searchName As String) As List(Of Element)
        Dim typeName As String = GetPropertyValue(detailLineEle, PropertyNames.TYPE_NAME, Func.PubModule.doc)
        '单跨跨间的钢筋如果跨越了与其相交的任何图元,则找到所有图元
        Dim divideList As List(Of Element) = GetCommonCrossElement(detailLineEle, searchName)
        If divideList Is Nothing Then Return Nothing

        Dim retList As New List(Of Element)
        For Each ite As Element In divideList
            Dim itemList As List(Of Element) = GetCommonCrossElement(ite)
            If itemList IsNot Nothing Then retList.AddRange(itemList)
        Next
        If retList Is Nothing Then Return divideList
        divideList.AddRange(retList)

        Return divideList
    End Function

    ''' <summary>
    ''' Turns each failure message into an error mark tagged with the element's type name. Failures
    ''' whose element no longer exists in the document are skipped.
    ''' </summary>
    Private Sub ErrorCollect(doc As Document, errorList As Dictionary(Of ElementId, String))
        For Each ite As KeyValuePair(Of ElementId, String) In errorList
            Dim itemElem As Element = doc.GetElement(ite.Key)

            If itemElem Is Nothing Then Continue For
            Dim curName As String = GetPropertyValue(itemElem, PropertyNames.TYPE_NAME, doc)

            Dim errInfo As New ErrorData(itemElem.Id.IntegerValue, ite.Value, curName, 0, 0)
            CalDoc.CalResultMgr.AddErrorMark(errInfo)
        Next

        errorList = New Dictionary(Of ElementId, String)
    End Sub

    ''' <summary>
    ''' Returns True when there are no errors, and False otherwise. A single error in single-element
    ''' arrangement is shown in a message box. Any other case opens a non-modal, topmost error
    ''' window after replacing the stored error list.
    ''' </summary>
    Private Function ShowErrorForm(pCalDoc As RebarEngine.CalculateDocumentBase) As Boolean
        Dim listError As List(Of ErrorData) = pCalDoc.CalResultMgr.ListError

        If listError IsNot Nothing AndAlso listError.Count > 0 Then
            If mCalParamMgr.InputParam.ArrSingleEle AndAlso listError.Count = 1 Then
                Dim tmpError As RebarEngine.ErrorData = listError(0)
                Dim failedReason As String = String.Format("图元id：{0}，类型：{1}，布置失败的原因是：{2}.",
                                                              tmpError.Id, tmpError.ClassName, tmpError.Describe)
                MessageHelper.MessageBoxTool.ShowMessageBox(failedReason, "提示")
            Else
                Dim mErrorWin As New ErrorFrm
                mErrorWin.InitData(CommandData1, listError)
                ControlHelper.FormTool.SetFormCurrentScreen(mErrorWin)
                mErrorWin.DelGj_compute_errorlist()
                mErrorWin.SaveGj_compute_errorlist()
                mErrorWin.TopMost = True
                mErrorWin.Show()
            End If

            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True as soon as any id is in the lock table, and False for an empty list. The lock
    ''' table is fetched anew on every call.
    ''' </summary>
    Public Shared Function JudgeComIsLock(elmList As List(Of Integer)) As Boolean
        Dim dicLockInfo As Dictionary(Of Integer, Integer) = RebarEngine.RebarDbUtility.GetLockComInfo()
        Dim retJudge As Boolean = False

        For Each item As Integer In elmList
            If dicLockInfo.ContainsKey(item) Then
                retJudge = True
                Exit For
            End If
        Next

        Return retJudge
    End Function

    ''' <summary>
    ''' Checks run in a fixed order, and only some rejections set errorMark. Callers report a
    ''' rejection only when errorMark is not blank. Because 跨间板 and 剪力墙 are renamed to 标准剪力墙 before
    ''' the family check, and that name contains 剪力墙, elements of those classes never reach the
    ''' family check.
    ''' </summary>
    Private Function IsValidHost(elm As Element, className As String, Optional ByRef errorMark As String = Nothing) As Boolean
        If elm Is Nothing Then Return False
        If TypeOf elm Is Autodesk.Revit.DB.Structure.Rebar Then Return False

        If Not elm.IsValidObject Then
            Return False
        End If

        If elm.Name = "OmniClass" OrElse className = "OmniClass" Then Return False

        If className = "跨间板" OrElse className = "剪力墙" Then className = "标准剪力墙"
        If TypeOf elm Is DirectShape Then
            errorMark = "模型图元为DirectShape"
            Return False
        End If


        If Not GraphyTransFormClass.BoolIsEffectiveType(elm) Then
            If elm.Category IsNot Nothing AndAlso (elm.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_Mass)) Then
                errorMark = "内建模型为体量"
            End If
            Return False
        End If

        '主体实体模型为楼梯时,判断是否已经进行三维草图设计 
        If TypeOf elm Is Autodesk.Revit.DB.Architecture.Stairs Then
            ' Stairs in that category are rejected only when neither of the two built-in
            ' parameters is present on the element.
            If elm.Category IsNot Nothing AndAlso (elm.Category.Id.IntegerValue = -2000120) Then
                If elm.Parameter(CType(-1013440, BuiltInParameter)) Is Nothing AndAlso
                    elm.Parameter(CType(-1018502, BuiltInParameter)) Is Nothing Then
                    errorMark = "构件未进行3D草图设计"
                    Return False
                End If
            End If
        End If

        '标准构件被修改或不支持钢筋布置时无效
        If TypeOf elm Is FamilyInstance AndAlso Not className.Contains("跨间板") And Not className.Contains("剪力墙") Then
            Dim pSym As Family = CType(elm, FamilyInstance).Symbol.Family
            Dim LibraryFamily As Parameter = pSym.LookupParameter("EnvisageWallClass")
            ' A family that carries the EnvisageWallClass parameter is rejected when its built-in
            ' parameter reads 标准构件. A family without it must be a valid rebar host.
            If LibraryFamily IsNot Nothing Then
                Dim m_rpp As String = CType(pSym, Autodesk.Revit.DB.Element).Parameter(CType(-1013441, BuiltInParameter)).AsValueString()
                If m_rpp.Equals("标准构件") Then
                    errorMark = "标准构件被修改"
                    Return False
                End If
            Else
                '如果是族,必须支持钢筋布置
                Dim bHost As Boolean = Autodesk.Revit.DB.Structure.RebarHostData.IsValidHost(elm)
                If Not bHost Then
                    errorMark = "不支持钢筋布置"
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' 处理立柱连接多个梁的情况把与柱相连的梁的ID添加到列表中
    ''' </summary>
    ''' <param name="griderObj"></param>
    ''' <param name="isTs"></param>
    Private Function GetLinkGirderId(griderObj As Integer, isTs As Boolean) As List(Of Integer)
        Dim returnLst As New List(Of Integer)
        Dim hostTreeObj As Element = m_doc.GetElement(New ElementId(griderObj))
        Dim reObj As New Collection
        Dim sFamily As String = GetPropertyValue(hostTreeObj, PropertyNames.TYPE_NAME, m_doc)

        If sFamily <> "PT梁" AndAlso New String() {"连接暗柱", "连接端柱", "连接梁端柱阵列钢筋"}.Contains(sFamily) Then
            Dim linkedIds As List(Of ElementId) = Nothing
            RebarGriderClass.GetArrangeGriderKsCol(m_doc, hostTreeObj, reObj, RebarPublicClass.GetAllLevels(Func.PubModule.doc), linkedIds)
            CheckSpans(reObj, isTs)

            ' VB Collection indices start at 1.
            For j As Integer = 1 To reObj.Count
                Dim newGObj As NewGriderInfo = reObj(j)
                returnLst.Add(newGObj.Obj.element.Id.IntegerValue)
            Next
        End If

        Return returnLst
    End Function

    ''' <summary>
    ''' Checks neighbours only when there are two or more spans: the first must have a right girder,
    ''' the last a left girder, and each middle one both. With 3 spans, span 1 needs a right
    ''' neighbour, span 3 a left one, and span 2 both.
    ''' </summary>
    Private Sub CheckSpans(reObj As Collection, Optional isTs As Boolean = False)
        If reObj.Count > 1 Then
            For j As Integer = 1 To reObj.Count
                Dim newGObj As NewGriderInfo = reObj(j)
                Dim errorMsg As String = "柱成功连接梁：" & newGObj.Obj.eleId & ChrW(166) & j & ChrW(166) & "个梁"
                If j = 1 Then
                    If newGObj.rightObj Is Nothing Then
                        Throw New RebarEngine.RebarException(String.Format(errorMsg, ChrW(166) & "识别右侧梁失败！"))
                    End If
                ElseIf j = reObj.Count Then
                    If newGObj.leftObj Is Nothing Then
                        Throw New RebarEngine.RebarException(String.Format(errorMsg, ChrW(166) & "识别左侧梁失败！"))
                    End If
                Else
                    If newGObj.rightObj Is Nothing Then
                        Throw New RebarEngine.RebarException(String.Format(errorMsg, ChrW(166) & "识别右侧梁失败！"))
                    End If
                    If newGObj.leftObj Is Nothing Then
                        Throw New RebarEngine.RebarException(String.Format(errorMsg, ChrW(166) & "识别左侧梁失败！"))
                    End If
                End If
            Next
        End If

        ' When isTs is set, collects each span element, its child spans, and the elements
        ' GetDxFilterElement returns around them, and removes repeated ids.
        If isTs Then
            Dim tmpList As New List(Of Element)
            For j As Integer = 1 To reObj.Count
                Dim newGObj As NewGriderInfo = reObj(j)
                Dim tmpCol As List(Of Element) = RebarFunc.FilterElementClass.GetDxFilterElement(newGObj.Obj.element, Nothing, 10)
                tmpList.AddRange(tmpCol)
                For Each col As NewGriderInfo In newGObj.ObjCol
                    tmpList.AddRange(RebarFunc.FilterElementClass.GetDxFilterElement(col.Obj.element, Nothing, 10))
                    tmpList.Add(col.Obj.element)
                Next
                tmpList.Add(newGObj.Obj.element)
            Next

            Dim newList As New List(Of Element)
            Dim newIdHash As New HashSet(Of Integer)
            For Each ite As Element In tmpList
                Dim curId As Integer = ite.Id.IntegerValue
                If newIdHash.Contains(curId) Then
                    Continue For
                Else
                    newList.Add(ite)
                End If
            Next
        End If

    End Sub

    '过滤出有效构件
    Private Function GetFilterEffectiveComponent(listEle As List(Of Element), isTs As Boolean) As RevitCalcManager.EffectiveCPT
        Dim unClassEles As New List(Of Element)
        Dim dicLinkGirdIds As New HashSet(Of Integer)

        Dim retEffCpt As New RevitCalcManager.EffectiveCPT


        For Each item As Element In listEle
            If TypeOf item Is Group Then Continue For
            ' Girders already taken by an earlier link column are skipped when they come up in the
            ' list themselves.
            If dicLinkGirdIds.Contains(item.Id.IntegerValue) Then Continue For

            Dim curClassName As String = GetPropertyValue(item, PropertyNames.TYPE_NAME, m_doc)
            Dim errorMark As String = Nothing
            '判断是否是有效主体模型
            If Not IsValidHost(item, curClassName, errorMark) Then
                If Not String.IsNullOrWhiteSpace(errorMark) Then CalDoc.JudgeBox(errorMark, item.Id.IntegerValue, curClassName, 0, 0)
                Continue For
            End If

            ' This list holds every valid host, not only unclassified ones; its count drives the
            ' single-element check below.
            unClassEles.Add(item)

            If String.IsNullOrWhiteSpace(curClassName) Then
                retEffCpt.AddUnClassifyEle(item)
                Continue For
            End If

            Dim eleIdList As New List(Of Integer)
            '连接梁类型的柱的钢筋布置需要梁的Id用于跨柱钢筋布置
            If Not curClassName.Equals("PT梁") AndAlso New String() {"连接暗柱", "连接端柱", "连接梁端柱阵列钢筋"}.Contains(curClassName) Then
                If TypeOf item Is FamilyInstance Then
                    Dim tmpLocation As Location = item.Location
                    If TypeOf tmpLocation Is LocationPoint Then
                        ' A link column placed by a point is reported but still processed.
                        CalDoc.JudgeBox("" & Language.L_TbhzdzbyzxywBxms, item.Id.IntegerValue, curClassName, 0, 0)
                    End If
                End If

                Dim pIntList As List(Of Integer) = Nothing
                Try
                    pIntList = GetLinkGirderId(item.Id.IntegerValue, isTs)
                Catch ex As Exception
                    CalDoc.JudgeBox(ex.Message, item.Id.IntegerValue, curClassName, 0, 0)
                End Try

                If pIntList Is Nothing OrElse pIntList.Count = 0 Then Continue For
                '连接柱成功，将id插入到集合中，用于判断
                If dicLinkGirdIds.Contains(pIntList(0)) Then Continue For

                ' For example, a column linking girders 501 and 502 is stored as girder 501 with
                ' ids [501, 502]. A later column whose first girder is 501 is skipped, and so is
                ' girder 502 when it appears in the list.
                item = m_doc.GetElement(New ElementId(pIntList(0)))

                For Each ite As Integer In pIntList
                    eleIdList.Add(ite)
                    dicLinkGirdIds.Add(ite)
                Next

            Else
                eleIdList.Add(item.Id.IntegerValue)
            End If

            ' The whole id group counts as locked when any one id in it is locked.
            If JudgeComIsLock(eleIdList) Then
                retEffCpt.AddLockIds(eleIdList)
            Else
                retEffCpt.Add(item, eleIdList)
            End If


        Next

        Dim tmpUnList As List(Of Element) = retEffCpt.UnClassifyList

        ' When isTs is set and the only valid host is unclassified, a prompt is shown and the
        ' method returns before the per-element reports below.
        If isTs AndAlso tmpUnList.Count > 0 Then
            If unClassEles.Count = 1 Then
                '单图元出现类型未分类
                NewUserControlProject.PromptWindow.ComponentTip(m_doc, "单图元出现类型未分类！")
                Return retEffCpt
            End If
        End If

        For Each item As Element In tmpUnList
            CalDoc.JudgeBox("" & Language.L_TbhlxwfxlzdbgpzuyesmtsKcsrbdscsqljc, item.Id.IntegerValue, "" _
                                & Language.L_Tbhsbcbhyc, 0, 0)
        Next
        Return retEffCpt
    End Function


End Class
