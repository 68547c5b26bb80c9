' Turns calculated rebar results into Revit rebar elements in two passes over the same result
' list. SettingRebarBarTypeAndHookParameter gives every CxRebar a RecordNumber and resolves its
' bar type and hook types into a dictionary keyed by that number. ArrangeRebar then reads that
' dictionary to create the elements: curve rebars go through CreateCxRebar, which hands off to
' CreateCxCurvesRebar or CreateFreeCurveRebar, and shape rebars go through CreateCxShapeRebar. Bar
' types and hook types are cached in string-keyed dictionaries on ParamMgr.RvtRebarParam, every
' element is created in the shared document m_doc, and GetRebarPro tags each new rebar with custom
' properties. The setting pass must run before ArrangeRebar on the same results, because
' ArrangeRebar finds its types only through RecordNumber.
Imports Autodesk.Revit.DB
Imports Rebar = Autodesk.Revit.DB.Structure
Imports CXSolidClass
Imports RevitTranCxSolid
Imports RebarEngine
Imports Func
Public Class RebarCreateClass
    ''' <summary>
    ''' Shared by every caller. The list overload of CreateModelLine empties it after drawing.
    ''' </summary>
    Public Shared Const_Model_Curve As New List(Of ModelLineClass)
    ''' <summary>
    ''' Creates the Revit rebars for each result that has a CxRebar list. Draws with no dictionary
    ''' entry are skipped, which covers draws that failed in SettingRebarBarTypeAndHookParameter.
    ''' After its draws are placed, the result's SteelModule stores the first rebar's id and the
    ''' comma-joined ids of all its rebars.
    ''' </summary>
    Public Shared Sub ArrangeRebar(createTypeDataDic As Dictionary(Of Integer, RvtRebarCreateTypeData),
                                   CalDoc As CalculateDocumentBase, ByRef mCalParamMgr As CalParamManager,
                                   listResultData As IEnumerable(Of CxStorageData))


        Dim iCount As Integer = 0
        For Each eachResult As CxStorageData In listResultData
            Dim ListRebar = eachResult.CxRebar
            If ListRebar Is Nothing Then Continue For
            Dim sm = eachResult.SteelModule
            iCount += 1
            Try
                Dim rebarList As New List(Of Rebar.Rebar)
                ' In calculation-only mode no element is created, so rebarList stays empty and the
                ' SteelModule ids are left unchanged.
                If mCalParamMgr.InputParam.IsOnlyCalc = False Then

                    For Each eachDraw As CxRebar In ListRebar

                        If eachDraw Is Nothing Then Continue For

                        ' RecordNumber was assigned in SettingRebarBarTypeAndHookParameter, which
                        ' is why that pass has to run first on these same objects.
                        If Not createTypeDataDic.ContainsKey(eachDraw.RecordNumber) Then Continue For
                        Dim rvtRebarType = createTypeDataDic(eachDraw.RecordNumber)

                        Dim rvtRebarList As New List(Of Rebar.Rebar)
                        If TypeOf eachDraw Is CxCurvesRebar Then
                            Dim curvesRebar = CType(eachDraw, CxCurvesRebar)

                            ' Exactly one plane sets isSinglePlane to True and two or more set it
                            ' to False. With zero planes neither branch runs, so the draw adds an
                            ' empty list.
                            If curvesRebar.listPlaneCurve.Count = 1 Then
                                rvtRebarList = CreateCxRebar(rvtRebarType, CType(eachDraw, CxCurvesRebar), True, CDbl(sm.Zj), sm.Lb, mCalParamMgr)
                            ElseIf curvesRebar.listPlaneCurve.Count > 1 Then
                                rvtRebarList = CreateCxRebar(rvtRebarType, CType(eachDraw, CxCurvesRebar), False, CDbl(sm.Zj), sm.Lb, mCalParamMgr)
                            End If
                        ElseIf TypeOf eachDraw Is CxShapeRebar Then
                            rvtRebarList = CreateCxShapeRebar(rvtRebarType, CType(eachDraw, CxShapeRebar), CDbl(sm.Zj), sm.Lb, mCalParamMgr)
                        End If

                        rebarList.AddRange(rvtRebarList)
                    Next

                End If
                ' rebarList is never Nothing here, so only the count matters. sm.Id keeps just the
                ' first rebar's id, and the full set goes into RebarIdStr.
                If rebarList IsNot Nothing AndAlso rebarList.Count > 0 Then
                    sm.Id = rebarList(0).Id.IntegerValue
                    sm.RebarIdStr = GetRebarIdStr(rebarList)
                End If
            Catch ex As Exception
                ' An exception stops the current result only; the loop carries on with the next
                ' result. Because the ids are assigned after the draw loop, sm.Id and RebarIdStr
                ' are not updated for the failed result.
                CalDoc.JudgeBox(ex.Message, sm.Fid, sm.Name, 0, 0)
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Joins the element ids with commas. For ids 101 and 205 it builds "101,205," and the trim
    ''' turns that into "101,205". An empty list gives an empty string.
    ''' </summary>
    Private Shared Function GetRebarIdStr(ByVal listRebarId As List(Of Rebar.Rebar)) As String
        Dim RebarIdStr = ""
        For Each eachRebar In listRebarId
            RebarIdStr &= eachRebar.Id.ToString & ","
        Next
        RebarIdStr = RebarIdStr.TrimEnd(CChar(","))
        Return RebarIdStr
    End Function

    '获取钢筋类型和弯钩
    Public Shared Function SettingRebarBarTypeAndHookParameter(CalDoc As CalculateDocumentBase,
                                                               ByRef ParamMgr As CalParamManager,
                                                               ByRef listResultData As IEnumerable(Of CxStorageData)) _
                                                               As Dictionary(Of Integer, RvtRebarCreateTypeData)
        ' Keyed by RecordNumber. Because iCount runs across every result, the keys start at 1 and
        ' are unique over the whole list, so Add cannot meet a duplicate.
        Dim createTypeDataDic As New Dictionary(Of Integer, RvtRebarCreateTypeData)

        Dim iCount As Integer = 0

        For Each eachResult As CxStorageData In listResultData
            Dim listRebar = eachResult.CxRebar
            If listRebar Is Nothing Then Continue For

            Dim sm As SteelModuleDb = eachResult.SteelModule
            ' The grade value is derived from sm.Lb. It feeds every factor lookup below and
            ' becomes part of the bar type cache key.
            Dim DjTypeValue = ParamMgr.CustomPrjParam.GetGJTypeValueByDJ(sm.Lb)
            Dim zj As Double = CDbl(sm.Zj)
            For Each eachDraw As CxRebar In listRebar
                If eachDraw Is Nothing Then Continue For

                ' The number is assigned before any lookup can fail. A draw that fails therefore
                ' still has a RecordNumber but no dictionary entry, and ArrangeRebar skips it.
                iCount += 1
                eachDraw.RecordNumber = iCount

                ' Curve rebars also need the standard bend-radius multiplier, which is taken from
                ' the grade, the diameter and the draw's bendingData. Any failed lookup reports
                ' through JudgeBox and leaves the draw out of the dictionary.
                If TypeOf eachDraw Is CxCurvesRebar Then
                    Dim pCxRebar = CType(eachDraw, CxCurvesRebar)
                    Dim bendRadiusMultiplier As Double = 0.0
                    If Not RebarFactor.GetExactStandardBendMutiplier(DjTypeValue, zj, eachDraw.bendingData, bendRadiusMultiplier) Then
                        CalDoc.JudgeBox(sm.Th & "获取弯曲半径对应系数计算随机出错", sm.Fid, sm.Name, 0, 0)
                        Continue For
                    End If

                    ' Stirrup-style curve rebars get their own error text. The other styles use
                    ' the generic message.
                    Dim basicErrorStr As String = sm.Th & "获取钢筋弯钩属性信息出错"
                    If pCxRebar.RebarStyle = CxRebarStyle.Stirrup Then
                        basicErrorStr = sm.Th & "获取马蹄筋钢筋弯钩属性信息出错"
                    End If

                    Dim hookMutilpiler As HookTypeMultiplier = Nothing
                    Dim barTypeMultiplier0 As BarTypeMultiplier = Nothing
                    ' Each end is resolved separately from its hook angle and its hook result. The
                    ' call fills both a hook multiplier and a bar type multiplier through ByRef
                    ' arguments.
                    If Not RebarFactor.GetExactRebarBarTypeMultiplierAndHookMutilpiler _
                        (DjTypeValue, zj, eachDraw.StartHookAng, eachDraw.rebar_hook_Start_Result, hookMutilpiler, barTypeMultiplier0) Then
                        CalDoc.JudgeBox(basicErrorStr & "计算缩短值出错", sm.Fid, sm.Name, 0, 0)
                        Continue For
                    End If

                    Dim hookMutilpiler1 As HookTypeMultiplier = Nothing
                    Dim barTypeMultiplier1 As BarTypeMultiplier = Nothing
                    If Not RebarFactor.GetExactRebarBarTypeMultiplierAndHookMutilpiler _
                        (DjTypeValue, zj, eachDraw.EndHookAng, eachDraw.rebar_hook_End_Result, hookMutilpiler1, barTypeMultiplier1) Then
                        CalDoc.JudgeBox(basicErrorStr & "计算缩短值出错", sm.Fid, sm.Name, 0, 0)
                        Continue For
                    End If

                    Dim findBarType As BarTypeMultiplier = Nothing

                    ' The end whose bar type multiplier has the larger StandHookMultiplier decides
                    ' the bar type. On a tie the end side is used, so 0.5 against 0.5 picks
                    ' barTypeMultiplier1.
                    If barTypeMultiplier0.StandHookMultiplier > barTypeMultiplier1.StandHookMultiplier Then
                        findBarType = barTypeMultiplier0
                    Else
                        findBarType = barTypeMultiplier1
                    End If
                    ' Only the chosen multiplier object gets the bend-radius multiplier, and it is
                    ' then the one passed to GetNewRebarBarType.
                    findBarType.SetStandardBendMultiplier(bendRadiusMultiplier)

                    Dim startHook As Rebar.RebarHookType = Nothing
                    Dim endHook As Rebar.RebarHookType = Nothing
                    ' A missing hook multiplier leaves that end without a hook type. GetHookType
                    ' also returns Nothing when the angle is 0.
                    If hookMutilpiler IsNot Nothing Then
                        startHook = GetHookType(pCxRebar.RebarStyle, hookMutilpiler, ParamMgr)
                    End If
                    If hookMutilpiler1 IsNot Nothing Then
                        endHook = GetHookType(pCxRebar.RebarStyle, hookMutilpiler1, ParamMgr)
                    End If

                    Dim barType = GetNewRebarBarType(zj, DjTypeValue, findBarType, ParamMgr)
                    Dim rvtDtata As New RvtRebarCreateTypeData(barType, startHook, endHook)
                    createTypeDataDic.Add(eachDraw.RecordNumber, rvtDtata)
                Else
                    Dim hookMutilpiler As HookTypeMultiplier = Nothing
                    Dim barTypeMultiplier0 As BarTypeMultiplier = Nothing
                    If Not RebarFactor.GetExactRebarBarTypeMultiplierAndHookMutilpiler _
                        (DjTypeValue, zj, eachDraw.StartHookAng, eachDraw.rebar_hook_Start_Result, hookMutilpiler, barTypeMultiplier0) Then
                        CalDoc.JudgeBox("计算缩短值出错", sm.Fid, sm.Name, 0, 0)
                        Continue For
                    End If

                    Dim hookMutilpiler1 As HookTypeMultiplier = Nothing
                    Dim barTypeMultiplier1 As BarTypeMultiplier = Nothing
                    If Not RebarFactor.GetExactRebarBarTypeMultiplierAndHookMutilpiler _
                        (DjTypeValue, zj, eachDraw.EndHookAng, eachDraw.rebar_hook_End_Result, hookMutilpiler1, barTypeMultiplier1) Then
                        CalDoc.JudgeBox("计算缩短值出错", sm.Fid, sm.Name, 0, 0)
                        Continue For
                    End If

                    Dim startHook As Rebar.RebarHookType = Nothing
                    Dim endHook As Rebar.RebarHookType = Nothing
                    If hookMutilpiler IsNot Nothing Then
                        startHook = GetHookType(eachDraw.RebarStyle, hookMutilpiler, ParamMgr)
                    End If
                    If hookMutilpiler1 IsNot Nothing Then
                        endHook = GetHookType(eachDraw.RebarStyle, hookMutilpiler1, ParamMgr)
                    End If

                    ' Both hook arguments are Nothing, so the overload takes its no-hook branch.
                    ' The multiplier is then built from grade and diameter alone, and the hook
                    ' results are not read on that path.
                    Dim barType = GetNewRebarBarType(CDbl(sm.Zj), sm.Lb, eachDraw.rebar_hook_Start_Result, eachDraw.rebar_hook_End_Result, Nothing, Nothing, ParamMgr)

                    Dim rvtDtata As New RvtRebarCreateTypeData(barType, startHook, endHook)
                    createTypeDataDic.Add(eachDraw.RecordNumber, rvtDtata)
                End If

            Next
        Next

        Return createTypeDataDic
    End Function


    ''' <summary>
    ''' The hook family is chosen by style: only HorseShoe maps to "马蹄筋", and every other style,
    ''' Stirrup included, maps to "标准钩". Together with the angle and PzdMultiplier, that family
    ''' forms the cache key in GetRebarHookType.
    ''' </summary>
    Private Shared Function GetHookType(rebarStyle As CxRebarStyle, hookMutiplier As HookTypeMultiplier, ByRef ParamMgr As CalParamManager) As Rebar.RebarHookType
        If hookMutiplier Is Nothing OrElse hookMutiplier.Angle = 0 Then Return Nothing
        Dim hookType As Rebar.RebarHookType = Nothing
        Dim hookStyleStr As String = ""
        If rebarStyle = CxRebarStyle.HorseShoe Then
            hookStyleStr = "马蹄筋"
        Else
            hookStyleStr = "标准钩"
        End If

        hookType = GetRebarHookType(hookStyleStr, CDbl(hookMutiplier.Angle), hookMutiplier.PzdMultiplier, ParamMgr)
        Return hookType
    End Function

    ''' <summary>
    ''' Looks up the bar type in the cache or creates it. The key repeats the diameter at both ends;
    ''' for example zj 12, grade "A" and a multiplier whose ToString is "M" give "12_A_M_12".
    ''' </summary>
    Private Shared Function GetNewRebarBarType(zj As Double, gh As String,
                                               pBarTypeMultiplier As BarTypeMultiplier,
                                                ByRef ParamMgr As CalParamManager) As Rebar.RebarBarType

        Dim strRebarBarType As String = CStr(zj) & "_" & gh & "_" & pBarTypeMultiplier.ToString & "_" & CStr(zj)
        Dim pRebarBarType As Rebar.RebarBarType = Nothing

        If ParamMgr.RvtRebarParam.BarTypes.ContainsKey(strRebarBarType) Then
            pRebarBarType = ParamMgr.RvtRebarParam.BarTypes.Item(strRebarBarType)
        Else
            pRebarBarType = ParamMgr.RvtRebarParam.CreateNewRebarType(m_doc, gh, zj, pBarTypeMultiplier)
            ' A Nothing result is not cached, so the next call with the same key tries to create
            ' the type again.
            If pRebarBarType IsNot Nothing Then ParamMgr.RvtRebarParam.BarTypes.Add(strRebarBarType, pRebarBarType)
        End If

        Return pRebarBarType
    End Function
    ''' <summary>
    ''' Builds the bar type from hook types when any are given, and otherwise from grade and
    ''' diameter alone. The grade is looked up again from lb instead of being passed in.
    ''' </summary>
    Private Shared Function GetNewRebarBarType(zj As Double, lb As String,
                                               startHookResult As JssResult, endHookResult As JssResult,
                                               startHook As Rebar.RebarHookType, endHook As Rebar.RebarHookType,
                                               ByRef ParamMgr As CalParamManager) As Rebar.RebarBarType

        '设置起始和结束的缩短系数
        Dim gh = ParamMgr.CustomPrjParam.GetGJTypeValueByDJ(lb)

        Dim pBarTypeMultiplier As BarTypeMultiplier = Nothing
        ' With no hooks, BarTypeMultiplier.Create is used directly. With a hook at only one end,
        ' RvtBarTypeMultiplier is built from that end's hook and result.
        If startHook Is Nothing AndAlso endHook Is Nothing Then
            pBarTypeMultiplier = BarTypeMultiplier.Create(gh, zj, Nothing, Nothing)
        ElseIf startHook IsNot Nothing AndAlso endHook Is Nothing Then
            pBarTypeMultiplier = RvtBarTypeMultiplier.Create(gh, zj, startHook, startHookResult)
        ElseIf startHook Is Nothing AndAlso endHook IsNot Nothing Then
            pBarTypeMultiplier = RvtBarTypeMultiplier.Create(gh, zj, endHook, endHookResult)
        Else
            If CInt(startHook.IsValidObject) = endHookResult.Value Then
                pBarTypeMultiplier = RvtBarTypeMultiplier.Create(gh, zj, startHook, startHookResult)
            Else
                ' Builds a multiplier for each end and keeps the one with the larger
                ' StandHookMultiplier; on a tie the end side wins.
                Dim bultipiler = RvtBarTypeMultiplier.Create(gh, zj, startHook, startHookResult)
                Dim bultipiler1 = RvtBarTypeMultiplier.Create(gh, zj, endHook, endHookResult)
                If bultipiler.StandHookMultiplier > bultipiler1.StandHookMultiplier Then
                    pBarTypeMultiplier = bultipiler
                Else
                    pBarTypeMultiplier = bultipiler1
                End If
            End If
        End If

        ' This key has no underscore before the trailing diameter. For the same inputs it gives
        ' "12_A_M12", where the other overload gives "12_A_M_12", so the two overloads never share
        ' a cache entry.
        Dim strRebarBarType As String = CStr(zj) & "_" & gh & "_" & pBarTypeMultiplier.ToString & CStr(zj)
        Dim pRebarBarType As Rebar.RebarBarType = Nothing

        If ParamMgr.RvtRebarParam.BarTypes.ContainsKey(strRebarBarType) Then
            pRebarBarType = ParamMgr.RvtRebarParam.BarTypes.Item(strRebarBarType)
        Else
            pRebarBarType = ParamMgr.RvtRebarParam.CreateNewRebarType(m_doc, gh, zj, pBarTypeMultiplier)
            If pRebarBarType IsNot Nothing Then ParamMgr.RvtRebarParam.BarTypes.Add(strRebarBarType, pRebarBarType)
        End If

        Return pRebarBarType
    End Function


    ''' <summary>
    ''' Builds Revit curves for every plane, chains them end to start, and merges the planes when
    ''' they join. It then picks a creation path based on the Revit version. The chained curves are
    ''' only used by the free-form path; CreateCxCurvesRebar rebuilds its curves from listPlaneCurve
    ''' itself.
    ''' </summary>
    Private Shared Function CreateCxRebar(pRvtRebarTypeData As RvtRebarCreateTypeData,
                                   cxRebar As CxCurvesRebar,
                                   isSinglePlane As Boolean,
                                   zj As Double, lb As String, ByRef ParamMgr As CalParamManager) As List(Of Rebar.Rebar)
        Dim restult As New List(Of Rebar.Rebar)
        Dim diffPlaneCurves As New List(Of IList(Of Curve))
        For i As Integer = 0 To cxRebar.listPlaneCurve.Count - 1
            Dim crxv As List(Of CxCurve) = cxRebar.listPlaneCurve(i)
            Dim revitCurves As New List(Of Curve)
            For Each cxeachcv As CxCurve In crxv
                ' Segments with a CalcDistance below 0.8 are dropped. If every segment of a plane
                ' is dropped, that plane adds nothing to diffPlaneCurves.
                If cxeachcv.CalcDistance < 0.8 Then Continue For
                Dim rcervit_curve As Curve = TransformCxAndRvt.CxCurveToRvtCurve(cxeachcv)
                revitCurves.Add(rcervit_curve)
            Next
            Dim continuousCurves As New List(Of Curve)
            ' The first curve is kept as given, so the whole chain follows its direction.
            If revitCurves.Count > 0 Then continuousCurves.Add(revitCurves(0))
            ' Each following curve is reversed when its start lies more than 0.0001 from the end
            ' of the preceding curve as already placed in the chain. This makes the
            ' plane's curves run end to start.
            For k As Integer = 0 To revitCurves.Count - 2
                ' Exactly one curve is added for each k, so continuousCurves(k) is always the
                ' placed form of revitCurves(k).
                If continuousCurves(k).GetEndPoint(1).DistanceTo(revitCurves(k + 1).GetEndPoint(0)) > 0.0001 Then
                    continuousCurves.Add(revitCurves(k + 1).CreateReversed())
                Else
                    continuousCurves.Add(revitCurves(k + 1))
                End If
            Next
            If continuousCurves.Count > 0 Then diffPlaneCurves.Add(continuousCurves)
        Next
        GetContinuousCurvesForMultiPlane(diffPlaneCurves)
        ' For version 2019 and later, only a single plane whose style is Straight or Horse goes
        ' through the per-plane creator. Every other case becomes a single free-form rebar.
        If ParamMgr.VersionNumber >= 2019 Then
            ' The style is read from the first plane's raw CxCurves, not from the filtered Revit
            ' curves.
            Dim continuousCurvesStyle As CurveStyleEnum = CxStorageDataClass.GetCxCurvesStyle(cxRebar.listPlaneCurve(0))
            If isSinglePlane AndAlso (continuousCurvesStyle = CurveStyleEnum.Straight OrElse continuousCurvesStyle = CurveStyleEnum.Horse) Then
                '新版在创建只有两段的马蹄型线时，选择继续使用原有的方式创建，以提高与老模型的兼容性
                restult = CreateCxCurvesRebar(pRvtRebarTypeData, cxRebar, zj, lb, ParamMgr)
            Else
                ' A Nothing result adds nothing, so the returned list can be empty.
                Dim freeCurveRebar As Rebar.Rebar = CreateFreeCurveRebar(pRvtRebarTypeData, diffPlaneCurves, cxRebar, zj, lb, ParamMgr)
                If freeCurveRebar IsNot Nothing Then restult.Add(freeCurveRebar)
            End If
        Else
            If isSinglePlane Then
                Dim curvesPlane As List(Of CxCurve) = cxRebar.listPlaneCurve.Item(0)
                Dim styleType As CurveStyleEnum = CxStorageDataClass.GetCxCurvesStyle(curvesPlane)
                ' A single Nike plane is split into several planes, and SetHookReversed is set on
                ' the CxRebar object itself. That makes CreateCxCurvesRebar swap which end
                ' receives each hook.
                If styleType = CurveStyleEnum.Nike Then '三段弯转为标准样式
                    cxRebar.listPlaneCurve = CxStorageDataClass.SplitPlaneCurve(curvesPlane)
                    cxRebar.SetHookReversed = True
                End If
            End If
            restult = CreateCxCurvesRebar(pRvtRebarTypeData, cxRebar, zj, lb, ParamMgr)
        End If
        Return restult
    End Function

    ''' <summary>
    ''' Merges all planes into one curve list only when every plane ends where the next one starts;
    ''' a single gap leaves every plane separate. For example, with three planes where planes 1 and
    ''' 2 meet but 2 and 3 do not, the list keeps all three entries.
    ''' </summary>
    Private Shared Sub GetContinuousCurvesForMultiPlane(ByRef diffPlaneCurves As List(Of IList(Of Curve)))
        ' With zero planes or one the list is left as given.
        If diffPlaneCurves Is Nothing OrElse diffPlaneCurves.Count <= 1 Then Exit Sub
        Dim previousCurve As IList(Of Curve) = diffPlaneCurves.Item(0)
        Dim i As Integer = 1
        Dim judge As Boolean = True
        While i < diffPlaneCurves.Count
            Dim curCurves As IList(Of Curve) = diffPlaneCurves.Item(i)
            ' The join test compares the last point of the previous plane with the first point of
            ' the current one, using Revit's IsAlmostEqualTo tolerance.
            If previousCurve.Last.GetEndPoint(1).IsAlmostEqualTo(curCurves.First.GetEndPoint(0)) Then
                previousCurve = curCurves
                i += 1
            Else
                judge = False
                Exit While
            End If
        End While
        If judge = True Then
            Dim assembleCurveList As New List(Of Curve)
            ' The curves are appended in plane order, so the merged list keeps the chain direction
            ' built in CreateCxRebar.
            diffPlaneCurves.ForEach(Sub(x) assembleCurveList.AddRange(x))
            diffPlaneCurves.Clear()
            diffPlaneCurves.Add(assembleCurveList)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Creates one rebar per plane that keeps at least one curve. Hooks go only to the first and
    ''' last planes by index. With three planes, plane 0 takes the start hook, plane 2 takes the end
    ''' hook, and plane 1 has none; a single plane takes both.
    ''' </summary>
    Public Shared Function CreateCxCurvesRebar(pRvtRebarTypeData As RvtRebarCreateTypeData,
                                   cxRebar As CxCurvesRebar,
                                   zj As Double, lb As String, ByRef ParamMgr As CalParamManager) As List(Of Rebar.Rebar)
        ' Stirrup maps to StirrupTie, and every other style becomes Standard.
        Dim rvtRebarStyle As Rebar.RebarStyle = Rebar.RebarStyle.Standard
        If cxRebar.RebarStyle = CxRebarStyle.Stirrup Then
            rvtRebarStyle = Rebar.RebarStyle.StirrupTie
        End If
        Dim startHook As Rebar.RebarHookType = pRvtRebarTypeData.StartHook
        Dim endHook As Rebar.RebarHookType = pRvtRebarTypeData.EndHook
        Dim barType = pRvtRebarTypeData.BarType

        Dim startOrient = Rebar.RebarHookOrientation.Left
        Dim endOrient = Rebar.RebarHookOrientation.Left
        ' An orientation value of -1 means Right. Any other value keeps Left.
        If cxRebar.StartHookOrient = -1 Then startOrient = Rebar.RebarHookOrientation.Right

        If cxRebar.EndHookOrient = -1 Then endOrient = Rebar.RebarHookOrientation.Right

        Dim hostElement As Element = m_doc.GetElement(New ElementId(cxRebar.RebarHostId))
        Dim boardLine As Element = Nothing
        ' A BoardLineId of 0 means no board line. GetRebarPro then records the host id in its
        ' place.
        If cxRebar.BoardLineId <> 0 Then boardLine = m_doc.GetElement(New ElementId(cxRebar.BoardLineId))


        Dim continuousRebarList As New List(Of Rebar.Rebar)
        For i As Integer = 0 To cxRebar.listPlaneCurve.Count - 1
            Dim crxv As List(Of CxCurve) = cxRebar.listPlaneCurve(i)
            Dim revitCurves As New List(Of Curve)
            For Each cxeachcv As CxCurve In crxv
                If cxeachcv.CalcDistance < 0.8 Then Continue For
                Dim rcervit_curve As Curve = TransformCxAndRvt.CxCurveToRvtCurve(cxeachcv)
                revitCurves.Add(rcervit_curve)
            Next
            ' Empty planes are skipped, but the hook test still uses the index in listPlaneCurve.
            ' If the first or last plane is empty, its hook is placed on no rebar.
            If revitCurves.Count = 0 Then Continue For
            Dim startHookParam As Rebar.RebarHookType = Nothing
            Dim endHookParam As Rebar.RebarHookType = Nothing

            If i = 0 Then
                ' When reversed, the first plane carries the start hook at its end, and the last
                ' plane carries the end hook at its start.
                If cxRebar.SetHookReversed Then
                    endHookParam = startHook
                Else
                    startHookParam = startHook
                End If

            End If
            If i = cxRebar.listPlaneCurve.Count - 1 Then
                If cxRebar.SetHookReversed Then
                    startHookParam = endHook
                Else
                    endHookParam = endHook
                End If
            End If

            Dim normal As XYZ = Nothing
            ' Without a stored normal, the normal is fitted from the curves' plane. If that gives
            ' no usable vector, the default normal is used instead.
            If cxRebar.Normal Is Nothing Then
                Dim tempNormal As XYZ = GetLayerNormal(revitCurves)
                If ThreeDCalcClass.IsXYZDblNothing(tempNormal) Then tempNormal = GetDefaultNormal(revitCurves)
                '判断钢筋法向量方向是否平行于两端点的连线
                If revitCurves.Count = 1 Then
                    If Not TypeOf revitCurves(0) Is Arc Then
                        Dim tt As XYZ = (revitCurves(0).GetEndPoint(1) - revitCurves(0).GetEndPoint(0)).Normalize
                        If tempNormal.IsAlmostEqualTo(tt) OrElse tempNormal.IsAlmostEqualTo(-tt) Then
                            tempNormal = GetDefaultNormal(revitCurves)
                        End If
                    End If
                End If


                If cxRebar.Normal Is Nothing Then normal = tempNormal
            Else
                ' A stored normal is copied as a new XYZ and used unchanged.
                normal = New XYZ(cxRebar.Normal.X, cxRebar.Normal.Y, cxRebar.Normal.Z)
            End If

            Dim eachRebar = CreateReBarByCurve(cxRebar.ExtensionName, hostElement, barType,
                                                              revitCurves, normal, rvtRebarStyle,
                                                              startHookParam, endHookParam, startOrient, endOrient,
                                                              cxRebar.UseExistingShapeIfPossible, cxRebar.CreateNewShape, boardLine)
            continuousRebarList.Add(eachRebar)
        Next
        Return continuousRebarList
    End Function

    ''' <summary>
    ''' Fits a plane through the curves and returns its normal. Fewer than two curves use the
    ''' default normal. If plane creation returns Nothing or throws, the result is Nothing, and the
    ''' caller then falls back to the default normal.
    ''' </summary>
    Public Shared Function GetLayerNormal(temp_gj As IList(Of Curve)) As XYZ

        If temp_gj.Count < 2 Then Return GetDefaultNormal(temp_gj)

        Dim normal As XYZ = Nothing
        Try
            Dim crArr As New CurveArray()
            For Each eachCurve As Curve In temp_gj
                crArr.Append(eachCurve)
            Next
            Dim pplane As Plane = RevitLib.RevitVersionClass.NewPlane(m_doc, crArr)
            If pplane Is Nothing Then Return Nothing
            normal = pplane.Normal
        Catch ex As Exception
            '错误信息
            '0000114: 提供给 Plane 的信息无效。您必须提供至少 6 个非线性的唯一点。
        End Try
        Return normal
    End Function
    ''' <summary>
    ''' The first curve is read, so the list must hold at least one curve. An arc gives its own
    ''' normal. Otherwise the normal is a global axis crossed with the first curve's direction.
    ''' </summary>
    Private Shared Function GetDefaultNormal(temp_gj As IList(Of Curve)) As XYZ
        Dim normal As XYZ = Nothing
        If TypeOf temp_gj(0) Is Arc Then
            normal = CType(temp_gj(0), Arc).Normal
            Return normal
        End If
        Dim layer_z As XYZ = (temp_gj(0).GetEndPoint(1) - temp_gj(0).GetEndPoint(0)).Normalize
        ' For a bar that is not vertical, Z is crossed with the direction, which gives a
        ' horizontal normal. For direction (1,0,0) the result is (0,1,0).
        If Not ThreeDCalcClass.IsSameXYZ(XYZ.BasisZ, layer_z) AndAlso Not ThreeDCalcClass.IsSameXYZ(-XYZ.BasisZ, layer_z) Then
            normal = XYZ.BasisZ.CrossProduct(layer_z)
        Else
            ' For a vertical bar the Y axis is used instead. For direction (0,0,1), Y crossed with
            ' Z gives (1,0,0).
            If Not ThreeDCalcClass.IsSameXYZ(XYZ.BasisY, layer_z) AndAlso Not ThreeDCalcClass.IsSameXYZ(-XYZ.BasisY, layer_z) Then
                normal = XYZ.BasisY.CrossProduct(layer_z)
            ElseIf Not ThreeDCalcClass.IsSameXYZ(XYZ.BasisX, layer_z) AndAlso Not ThreeDCalcClass.IsSameXYZ(-XYZ.BasisX, layer_z) Then
                normal = XYZ.BasisX.CrossProduct(layer_z)
            End If
        End If

        Return normal
    End Function
    ''' <summary>
    ''' Creates the rebar from curves in m_doc and then sets the hook orientation at both ends.
    ''' Nothing is caught here, so any exception reaches the caller; in ArrangeRebar that means the
    ''' Catch that reports through JudgeBox.
    ''' </summary>
    Public Shared Function CreateReBarByCurve(extensionName As String,
                                   host As Element,
                                   barType As Rebar.RebarBarType,
                                   listCurve As IList(Of Curve),
                                   normal As XYZ,
                                   Optional rebarStyle As Rebar.RebarStyle = Rebar.RebarStyle.Standard,
                                   Optional startHook As Rebar.RebarHookType = Nothing,
                                   Optional endHook As Rebar.RebarHookType = Nothing,
                                   Optional sHooko As Rebar.RebarHookOrientation = Rebar.RebarHookOrientation.Left,
                                   Optional eHooko As Rebar.RebarHookOrientation = Rebar.RebarHookOrientation.Left,
                                   Optional useExistingShapeIfPossible As Boolean = True,
                                   Optional createNewShape As Boolean = True,
                                   Optional ByVal boardLine As Element = Nothing
                                   ) As Rebar.Rebar
        Dim barRebar = Rebar.Rebar.CreateFromCurves(m_doc, rebarStyle, barType, startHook, endHook, host, normal, listCurve, sHooko, eHooko, useExistingShapeIfPossible, createNewShape)
        barRebar.SetHookOrientation(0, sHooko)
        barRebar.SetHookOrientation(1, eHooko)
        GetRebarPro(barRebar, extensionName, boardLine)
        Return barRebar
    End Function

    ''' <summary>
    ''' Returns an empty list when the shape name is not cached. It returns an empty
    ''' list when "图心方位直径" is missing or not positive.
    ''' </summary>
    Public Shared Function CreateCxShapeRebar(pRvtRebarTypeData As RvtRebarCreateTypeData,
                                   cxRebar As CxShapeRebar,
                                   zj As Double,
                                   lb As String,
                                   ByRef ParamMgr As CalParamManager) As List(Of Rebar.Rebar)

        Dim shapeName As String = cxRebar.RebarShapeName
        Dim pRebarShapeType As Rebar.RebarShape
        If Not ParamMgr.RvtRebarParam.BarShapes.ContainsKey(shapeName) Then
            Return New List(Of Rebar.Rebar)
        Else
            pRebarShapeType = ParamMgr.RvtRebarParam.BarShapes.Item(shapeName)
        End If
        Dim m_element As Element = m_doc.GetElement(New ElementId(cxRebar.RebarHostId))
        Dim origin_point As XYZ = TransformCxAndRvt.CxXYZToRvtXYZ(cxRebar.origin)
        Dim x_dir As XYZ = TransformCxAndRvt.CxXYZToRvtXYZ(cxRebar.xVec)
        Dim y_dir As XYZ = TransformCxAndRvt.CxXYZToRvtXYZ(cxRebar.yVec)
        Dim restult As New List(Of Rebar.Rebar)

        ' The value of "图心方位直径" is the box size passed to ScaleToBoxFor3D after the rebar is
        ' created.
        Dim shapeParam = cxRebar.ShapePara.GetParamenter("图心方位直径")
        If shapeParam Is Nothing OrElse CDbl(shapeParam.Value) <= 0 Then
            Return restult
        End If
        Dim boxIns As Double = CDbl(shapeParam.Value)

        Dim rvtBarType As Rebar.RebarBarType = pRvtRebarTypeData.BarType

        ' The rebar shape is placed at the converted origin, with the converted x and y
        ' directions.
        Dim shapeRebar = Rebar.Rebar.CreateFromRebarShape(m_doc, pRebarShapeType,
                                                    rvtBarType, m_element, origin_point, x_dir, y_dir)
        If shapeRebar IsNot Nothing Then

            RevitLib.RevitVersionClass.ScaleToBoxFor3D(shapeRebar, origin_point, x_dir, y_dir, boxIns)

            ' Each stored parameter is written to the built-in parameter whose id matches
            ' ParameterID. Parameters the rebar lacks are skipped, and only Double, String and
            ' Integer values are written.
            For Each eachPair As KeyValuePair(Of String, CxParameter) In cxRebar.ShapePara.GetDic
                Dim cxParam As CxParameter = eachPair.Value
                Dim rvtParam As Parameter = shapeRebar.Parameter(CType(cxParam.ParameterID, BuiltInParameter))
                If rvtParam Is Nothing Then Continue For
                If TypeOf cxParam.Value Is Double Then
                    rvtParam.Set(CDbl(cxParam.Value))
                ElseIf TypeOf cxParam.Value Is String Then
                    rvtParam.Set(CStr(cxParam.Value))
                ElseIf TypeOf cxParam.Value Is Integer Then
                    rvtParam.Set(CInt(cxParam.Value))
                End If
            Next
            ' No board line is passed, so "板主筋ID" receives the host id.
            GetRebarPro(shapeRebar, cxRebar.ExtensionName, Nothing)
            restult.Add(shapeRebar)
        End If
        Return restult
    End Function

    ''' <summary>
    ''' Builds one free-form rebar from all of the plane curve lists, sets both hook orientations to
    ''' Left, and then assigns the hooks through their named parameters.
    ''' </summary>
    Public Shared Function CreateFreeCurveRebar(pRvtRebarTypeData As RvtRebarCreateTypeData,
                                                listIListCurve As List(Of IList(Of Curve)),
                                                cxRebar As CxCurvesRebar,
                                                zj As Double,
                                                lb As String, ByRef ParamMgr As CalParamManager) As Rebar.Rebar

        Dim m_element As Element = m_doc.GetElement(New ElementId(cxRebar.RebarHostId))

        Dim boardLine As Element = Nothing
        If cxRebar.BoardLineId <> 0 Then boardLine = m_doc.GetElement(New ElementId(cxRebar.BoardLineId))

        Dim startHook As Rebar.RebarHookType = pRvtRebarTypeData.StartHook
        Dim endHook As Rebar.RebarHookType = pRvtRebarTypeData.EndHook

        Dim barType = pRvtRebarTypeData.BarType
        Dim freeRebar As Rebar.Rebar = RevitLib.RevitVersionClass.FreeCurveRebar(m_doc, barType, m_element, listIListCurve)
        freeRebar.SetHookOrientation(0, Rebar.RebarHookOrientation.Left)
        freeRebar.SetHookOrientation(1, Rebar.RebarHookOrientation.Left)
        Try
            '设置弯钩
            If startHook IsNot Nothing Then
                ' The hook is written through the first parameter named "起点弯钩"; the end hook uses
                ' "终点弯钩". An exception in either write is swallowed, so the rebar is returned with
                ' whatever hooks were set before it.
                Dim par As Parameter = freeRebar.GetParameters("起点弯钩")(0)
                par.Set(startHook.Id)
            End If
            If endHook IsNot Nothing Then
                Dim par As Parameter = freeRebar.GetParameters("终点弯钩")(0)
                par.Set(endHook.Id)
            End If

        Catch ex As Exception
        End Try
        If freeRebar IsNot Nothing Then GetRebarPro(freeRebar, cxRebar.ExtensionName, boardLine)
        Return freeRebar
    End Function

    ''' <summary>
    ''' Attaches the "钢筋" entity and fills in its fields. "钢筋类型" takes gjType, except that an empty
    ''' value becomes "标准钩"; VB string equality also treats Nothing as empty, so Nothing becomes
    ''' "标准钩" too. "板主筋ID" takes the board line id when one is given and the host id otherwise.
    ''' </summary>
    Private Shared Sub GetRebarPro(ByVal rvtRebar As Rebar.Rebar, ByVal gjType As String, boardLine As Element)
        If rvtRebar Is Nothing Then Return

        RevitLib.RevitDBOClass.AddProperty(rvtRebar, RevitLib.RevitDBOClass.GetEntity("钢筋", m_doc, Nothing, ""))
        If gjType = "标准钩" Or gjType = "" Then
            RevitLib.RevitDBOClass.SetPropertyValue(rvtRebar, "钢筋类型", "标准钩", m_doc)
        Else
            RevitLib.RevitDBOClass.SetPropertyValue(rvtRebar, "钢筋类型", gjType, m_doc)
        End If
        If boardLine Is Nothing Then
            RevitLib.RevitDBOClass.SetPropertyValue(rvtRebar, "板主筋ID", rvtRebar.GetHostId.IntegerValue.ToString, m_doc)
        Else
            RevitLib.RevitDBOClass.SetPropertyValue(rvtRebar, "板主筋ID", boardLine.Id.ToString, m_doc)
        End If

    End Sub

    ''' <summary>
    ''' Chooses the hook family with the same HorseShoe rule as the other overload. Here the hook
    ''' length factor comes from RebarFactor's default for the diameter and hook result, not from a
    ''' multiplier.
    ''' </summary>
    Private Shared Function GetHookType(zj As Double, hookResult As JssResult, rebarStyle As CxRebarStyle,
                                        hookAng As Integer, ByRef ParamMgr As CalParamManager) As Rebar.RebarHookType
        Dim hookStyleStr As String = ""
        If rebarStyle = CxRebarStyle.HorseShoe Then
            hookStyleStr = "马蹄筋"
        Else
            hookStyleStr = "标准钩"
        End If
        Dim HookType = GetRebarHookType(zj, hookResult, hookStyleStr, CDbl(hookAng), ParamMgr)

        Return HookType
    End Function


    Private Shared Function GetRebarHookType(zj As Double,
                                             hookResult As JssResult,
                                             HOOK_STYLE As String,
                                             HOOK_ANGLE As Double,
                                             ByRef ParamMgr As CalParamManager) As Rebar.RebarHookType

        Dim HOOK_LINE_LEN_FACTOR = RebarFactor.GetPzdMultiplierAsDefault(zj, hookResult)

        Return GetRebarHookType(HOOK_STYLE, HOOK_ANGLE, HOOK_LINE_LEN_FACTOR, ParamMgr)
    End Function

    ''' <summary>
    ''' Returns the cached hook type for style, length factor and angle, and otherwise creates and
    ''' caches one. For example, "标准钩" with factor 4 and angle 135 gives the key "标准钩_4_135".
    ''' </summary>
    Private Shared Function GetRebarHookType(ByVal HOOK_STYLE As String,
                                              ByVal HOOK_ANGLE As Double,
                                              ByVal HOOK_LINE_LEN_FACTOR As Double,
                                              ByRef ParamMgr As CalParamManager) As Rebar.RebarHookType

        Dim strHookKey As String = HOOK_STYLE & "_" & CStr(HOOK_LINE_LEN_FACTOR) & "_" & CStr(HOOK_ANGLE)

        Dim pRebarHookType As Autodesk.Revit.DB.Structure.RebarHookType = Nothing
        If ParamMgr.RvtRebarParam.BarHookTypes.ContainsKey(strHookKey) Then
            pRebarHookType = ParamMgr.RvtRebarParam.GetRebarHookType(strHookKey)
        Else
            ' In calculation-only mode a missing hook type is not created, so only cached types
            ' are returned and the other ends get no hook.
            If ParamMgr.InputParam.IsOnlyCalc Then Return Nothing
            pRebarHookType = ParamMgr.RvtRebarParam.CreateRebarHookType(HOOK_STYLE, HOOK_ANGLE, HOOK_LINE_LEN_FACTOR)
            If pRebarHookType IsNot Nothing Then ParamMgr.RvtRebarParam.BarHookTypes.Add(strHookKey, pRebarHookType)
        End If

        Return pRebarHookType
    End Function
    ''' <summary>
    ''' Draws each curve on its own sketch plane, which passes through the curve's start point with
    ''' the given normal. No transaction is opened here, so Revit requires the caller to have one
    ''' open. The first exception stops the loop silently, and the remaining curves are not drawn.
    ''' </summary>
    Private Shared Sub CreateModelLine(listCurve As IList(Of Curve), planeNormal As XYZ)
        Try
            For Each eachCurve In listCurve
                Dim plan As Plane = RevitLib.RevitVersionClass.NewPlane(planeNormal, eachCurve.GetEndPoint(0))

                Dim SP As SketchPlane = SketchPlane.Create(m_doc, plan)
                m_doc.Create.NewModelCurve(eachCurve, SP)
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs in its own transaction. Commit sits in Finally, so curves drawn before an exception are
    ''' still kept.
    ''' </summary>
    Public Shared Sub CreateModelLine(curves() As Curve, planeNormal As XYZ)
        Dim trans As New Transaction(m_doc, "Create model line")
        trans.Start()
        Try
            For Each eachCurve In curves
                Dim plan As Plane = RevitLib.RevitVersionClass.NewPlane(planeNormal, eachCurve.GetEndPoint(0))
                Dim SP As SketchPlane = SketchPlane.Create(m_doc, plan)
                Dim e As ModelCurve = m_doc.Create.NewModelCurve(eachCurve, SP)
                If e IsNot Nothing Then
                    Dim id As ElementId = e.Id
                End If
            Next
        Catch ex As Exception

        Finally
            trans.Commit()
        End Try
    End Sub

    ''' <summary>
    ''' Each ModelLineClass supplies its own normal for all of its curves. After the commit,
    ''' Const_Model_Curve is cleared whichever list was passed in.
    ''' </summary>
    Public Shared Sub CreateModelLine(listNodelLine As List(Of ModelLineClass))
        Dim trans As New Transaction(m_doc, "Create model line")
        trans.Start()
        Try

            For Each eachModel As ModelLineClass In listNodelLine
                Dim tempCurves() As Curve = eachModel.Model_Curves
                Dim planeNormal As XYZ = eachModel.Normal
                For Each eachCurve In tempCurves
                    Dim plan As Plane = RevitLib.RevitVersionClass.NewPlane(planeNormal, eachCurve.GetEndPoint(0))
                    Dim SP As SketchPlane = SketchPlane.Create(m_doc, plan)
                    m_doc.Create.NewModelCurve(eachCurve, SP)
                Next
            Next
        Catch ex As Exception

        Finally
            trans.Commit()
        End Try
        Const_Model_Curve.Clear()
    End Sub

End Class
