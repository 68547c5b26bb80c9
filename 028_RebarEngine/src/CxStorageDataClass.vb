' Turns one calculated rebar layer into a stored quantity result. CalcCXRebar builds a
' CxCurvesRebar or CxShapeRebar from a CxRebarDataClass, adds hook adjustment terms to the length
' formulas, works out the bend adjustment, picks a picture id and hands everything to
' CxStorageData and CalResultMgr. The other members are helpers on that path: GetLayerNormal
' derives a plane normal for single-plane curves, GetRebarHookLen with GetHookTypeArr turns hook
' strings into adjustment results through PrjMgr, and CalcRebarAndRebarShapeCurveAngle with
' CalcCurveAngle counts bend angles along the curve chain for the bending table. Apart from the
' angle tolerance, the class keeps no state.
Imports CXSolidClass
Imports CadLib
Imports GraphicsMathLib
Imports PubModule.CalDoc
Imports RebarEngine.Calculate
Public Class CxStorageDataClass
    ''' <summary>
    ''' Tolerance in degrees used by GetLayerNormal when deciding that two chord directions are
    ''' parallel or opposite.
    ''' </summary>
    Private Shared Precision As Double = 0.0001
    ''' <summary>
    ''' 钢筋结果类转换与存储
    ''' </summary>
    ''' <param name="pCEle"></param>
    ''' <param name="className"></param>
    ''' <param name="rebarHostId"></param>
    ''' <param name="rebarHostName"></param>
    ''' <param name="gjName"></param>
    ''' <param name="extensionName"></param>
    ''' <param name="gjxx"></param>
    ''' <param name="zj"></param>
    ''' <param name="lb"></param>
    ''' <param name="hzType"></param>
    ''' <param name="djTypeName"></param>
    ''' <param name="jsj"></param>
    ''' <param name="gszj"></param>
    ''' <param name="gsJss"></param>
    ''' <param name="rebarData"></param>
    ''' <param name="jtgs"></param>
    ''' <param name="angle"></param>
    ''' <param name="fid"></param>
    Public Shared Sub CalcCXRebar(ByVal pCEle As CalBase, ByVal className As String, ByVal rebarHostId As Integer,
                                  ByVal rebarHostName As String,
                                  ByVal gjName As String, ByVal extensionName As String, ByVal gjxx As String, ByVal zj As Double, ByVal lb As String, ByVal hzType As String, ByVal djTypeName As String, ByVal jsj As String,
                    ByVal gszj As String, ByVal gsJss As String, ByVal rebarData As CxRebarDataClass, ByVal jtgs As Integer, ByVal angle As Double, ByVal fid As Integer)
        '工程量结果类，赋值
        Dim thId As Integer = 0 '索引到图形类，有一个图形模板群，对应不同的弯钩角度。用户也可以自定义一个图形以达到更逼真的效果。
        ' Stays null for arrangement types other than curve or shape, and then no hook result or
        ' bending data is attached to anything.
        Dim perRebarData As CxRebar = Nothing
        If rebarData.ArrangeType = CxRebarArrangeEnum.CurveArrange Then ' 曲线布置层所用的图形
            ' The curves are grouped by plane, and a null or empty grouping ends the call without
            ' storing any result.
            Dim listPlaneCurve As List(Of List(Of Cxcurve)) = ListCXCurveAndPlan.GetSiglePlaneCurves(rebarData.listCurve)
            If listPlaneCurve Is Nothing OrElse listPlaneCurve.Count = 0 Then
                Return
            End If
            If listPlaneCurve.Count = 1 Then ' 单平面的曲线
                Dim curvesRebar As New CxCurvesRebar()
                curvesRebar.Normal = rebarData.normal
                perRebarData = curvesRebar
                ' A normal is derived only when the data carries none and the single plane has at
                ' least two curves; with one curve the null normal is kept.
                If curvesRebar.Normal Is Nothing AndAlso listPlaneCurve(0).Count > 1 Then
                    curvesRebar.Normal = GetLayerNormal(listPlaneCurve(0))
                End If
                ' The fid argument becomes BoardLineId, and both shape flags are passed as True.
                CType(perRebarData, CxCurvesRebar).InitData(
                    rebarHostId, gjName, extensionName, rebarData.GS, rebarData.Space, rebarData.RebarStyle, listPlaneCurve,
                    curvesRebar.Normal, rebarData.BegHookStr, rebarData.EndHookStr, rebarData.sHooko, rebarData.eHooko, True, True, fid)
            Else
                If listPlaneCurve.Count > 1 Then ' 多个平面曲线
                    Dim cvCurvesRebar As New CxCurvesRebar()
                    perRebarData = cvCurvesRebar
                    ' For several planes the normal from the data is passed on as it is, without
                    ' any derivation.
                    CType(perRebarData, CxCurvesRebar).InitData(rebarHostId, gjName, extensionName, rebarData.GS, rebarData.Space, rebarData.RebarStyle, listPlaneCurve, rebarData.normal, rebarData.BegHookStr, rebarData.EndHookStr, rebarData.sHooko, rebarData.eHooko, True, True, fid)
                End If
            End If

            ' A ThId of 1 is skipped here, so thId stays 0 and the picture id is later derived
            ' from the rebar record by GetBitmapIdOfCxCurves.
            If rebarData.ThId <> 1 Then
                thId = rebarData.ThId '索引到图形类
            End If
        ElseIf rebarData.ArrangeType = CxRebarArrangeEnum.ShapeArrange Then '图集布置层所用的图形
            perRebarData = New CxShapeRebar()
            CType(perRebarData, CxShapeRebar).InitData(rebarData.RebarStyle, rebarHostId, gjName, extensionName, rebarData.ShapeName,
                                                       rebarData.origin, rebarData.xVec, rebarData.yVec, rebarData.ParaStorage)
            thId = rebarData.ThId '索引到图形类，有一个图形模板群，对应不同的弯钩角度。用户也可以自定义一个图形以达到更逼真的效果。
        Else
            thId = rebarData.ThId
        End If
        ' The hook results start from those already in rebarData and are replaced only when a hook
        ' lookup below yields a positive value.
        Dim rebar_hook_Start_Result As JssResult = rebarData.rebar_hook_Start_Result
        Dim rebar_hook_End_Result As JssResult = rebarData.rebar_hook_End_Result
        If rebarData.IsAddHook AndAlso rebarData.BoolHookAddedToJss Then
            '显示弯钩
            Dim startHook As String = rebarData.BegHookStr
            Dim endHook As String = rebarData.EndHookStr
            ' When both ends share one hook string, a single lookup is counted twice: gszj gains
            ' '+2*弯钩调整值', jsj gains '+2*(' plus the expression plus ')', and both ends get the
            ' same result.
            If startHook.Length > 0 AndAlso rebarData.IsSameHookStr Then
                Dim rebarHookLen As JssResult = GetRebarHookLen(startHook, zj, lb, pCEle.Kzdj)
                If rebarHookLen.Value > 0 Then
                    gszj = gszj & "+2*弯钩调整值"
                    jsj = jsj & "+2*(" & rebarHookLen.Express & ")"
                    rebar_hook_Start_Result = rebarHookLen
                    rebar_hook_End_Result = rebarHookLen
                End If
            Else
                If startHook.Length > 0 Then
                    Dim rebarHookLen As JssResult = GetRebarHookLen(startHook, zj, lb, pCEle.Kzdj)
                    If rebarHookLen.Value > 0 Then
                        ' The start term goes in front of both formulas and the end term after
                        ' them, which keeps the text in start-to-end order.
                        gszj = "起点弯钩调整值" & "+" & gszj
                        jsj = "(" & rebarHookLen.Express & ")+" & jsj
                        rebar_hook_Start_Result = rebarHookLen
                    End If
                End If
                If endHook.Length > 0 Then
                    Dim rebarHookLen As JssResult = GetRebarHookLen(endHook, zj, lb, pCEle.Kzdj)
                    If rebarHookLen.Value > 0 Then
                        gszj = gszj & "+终点弯钩调整值"
                        jsj = jsj & "+(" & rebarHookLen.Express & ")"
                        rebar_hook_End_Result = rebarHookLen
                    End If
                End If
            End If
        End If
        If perRebarData IsNot Nothing Then
            perRebarData.SetRebarHookResult(rebar_hook_Start_Result, rebar_hook_End_Result)
        End If
        Dim wqtz As String = ""
        Dim barBendingData As BarBendingMultiplier = Nothing
        If PrjMgr.IsCalcWqtzz Then
            ' This reduces to IsCircle, or a name of '环形补强筋' or '环形加强筋'; those ring bars get the
            ' fixed text '3.14*d'.
            If Not (Not rebarData.IsCircle AndAlso gjName <> "环形补强筋") OrElse gjName = "环形加强筋" Then ' 环板
                wqtz = "3.14*d"
            Else
                ' Curve-derived bending data is used when BoolCanGetWQTZ allows it. Otherwise a
                ' library shape with thId above 0 gets its angle description from GetWqzAngRelate,
                ' which JSSRegexClass.CalcWqtzValue evaluates with wqtz as its last argument.
                If rebarData.BoolCanGetWQTZ Then
                    barBendingData = CalcRebarAndRebarShapeCurveAngle(rebarData.listCurve, zj, lb)
                    If barBendingData IsNot Nothing Then wqtz = barBendingData.jssResult.Express
                Else
                    ''图库弯起钢筋
                    If thId > 0 Then
                        Dim sWqzzAng As String = RebarProperUtility.GetWqzAngRelate(thId)

                        Dim jssR As New JSSRegexClass
                        Dim mapData As New JssMapData("D", zj, False)
                        jssR.CalcWqtzValue(sWqzzAng, PrjMgr.WQTZSetValus, PrjMgr.GJTypeCol, mapData, zj, lb, 0, wqtz)
                    End If
                End If
            End If
        End If
        If perRebarData IsNot Nothing Then
            ' Only a non-null table result is attached, so ring bars and library shapes leave
            ' bendingData null.
            If barBendingData IsNot Nothing Then
                perRebarData.SetBarBendingData(barBendingData)
            End If
        End If

        Dim cgId As Integer = 1
        ' thId 0 means no library picture was chosen, so the id is derived from the rebar record;
        ' otherwise the library index is used directly.
        If thId = 0 Then
            cgId = RebarProperUtility.GetBitmapIdOfCxCurves(perRebarData)
        Else cgId = thId
        End If
        Dim gjzj As New CxStorageData(perRebarData)
        Dim gs As Integer = rebarData.GS
        Dim fidHostId As Integer = fid
        ' A fid of 0 falls back to rebarHostId as the owner id of the stored result.
        If fid = 0 Then
            fidHostId = rebarHostId
        End If
        gjzj.SetCxSteelModule(pCEle, className, fidHostId, rebarHostName, gjName, gjxx, zj, lb, cgId, jsj, gszj, gs, gsJss,
                                       jtgs, wqtz, hzType, djTypeName, angle, rebarData.Note)
        CalResultMgr.AddResultModule(gjzj)
    End Sub
    ''' <summary>
    ''' 获取某一层钢筋碰到的边界的法向量。
    ''' </summary>
    ''' <param name="AllFreeCurve"></param>
    ''' <param name="singleExVert">核心筒的柱子的方向向量</param>
    ''' <returns></returns>
    Private Shared Function GetLayerNormal(ByVal AllFreeCurve As List(Of CxCurve), Optional ByVal singleExVert As CxXYZ = Nothing) As CxXYZ
        Dim layerNormal As CxXYZ = Nothing
        Dim curveStyle As CurveStyleEnum = GetCxCurvesStyle(AllFreeCurve)
        ' When the curves include an arc, the first arc's plane normal is returned and the line
        ' checks below are skipped.
        If curveStyle = CurveStyleEnum.Arc OrElse curveStyle = CurveStyleEnum.LineAndArc Then
            Dim arc As CxArc = Nothing
            For Each cvItem As CxCurve In AllFreeCurve
                If TypeOf cvItem Is CxArc Then
                    arc = CType(cvItem, CxArc)
                    Exit For
                End If
            Next
            layerNormal = arc.Plane.Normal
        Else
            ' Only the chord from the start point to the end point of the first curve serves as
            ' the reference direction.
            Dim line0 As New CxLine(AllFreeCurve(0).Starxyz, AllFreeCurve(0).Endxyz)
            If singleExVert IsNot Nothing Then ' 核心筒中
                layerNormal = line0.Direction.CrossProduct(singleExVert)
            Else
                ' This is a first guess: the chord crossed with the Z axis. If the chord runs
                ' along Z, the cross product has a length below 0.01 and the X axis is used
                ' instead.
                layerNormal = line0.Direction.CrossProduct(CxXYZ.BasisZ)
                If layerNormal.GetLength < 0.01 Then
                    layerNormal = line0.Direction.CrossProduct(CxXYZ.BasisX)
                End If
            End If
            If AllFreeCurve.Count >= 2 Then
                For i As Integer = 1 To AllFreeCurve.Count - 1
                    Dim itemCurve As CxCurve = AllFreeCurve(i)
                    Dim startPt As CxXYZ = itemCurve.Starxyz
                    Dim endPt As CxXYZ = itemCurve.Endxyz
                    Dim nextLine As New CxLine(startPt, endPt)
                    ' Chords within Precision degrees of parallel or opposite to the first one
                    ' span no plane and are skipped.
                    If Math.Abs(line0.Direction.GetTowVectorAngle(nextLine.Direction) - 180) < Precision _
                        OrElse Math.Abs(line0.Direction.GetTowVectorAngle(nextLine.Direction)) < Precision Then
                        Continue For
                    End If
                    ' The first non-parallel chord sets the normal, for example a first chord
                    ' along X and a next one along Y give X × Y = Z; later curves are not
                    ' examined.
                    layerNormal = line0.Direction.CrossProduct(nextLine.Direction)
                    Exit For
                Next
            End If
        End If
        ' If every chord is parallel to the first, the axis-based guess from above is returned.
        Return layerNormal
    End Function
    ''' <summary>
    ''' 获取当前曲线类型
    ''' </summary>
    ''' <param name="listCurve"></param>
    ''' <returns></returns>
    Public Shared Function GetCxCurvesStyle(ByVal listCurve As List(Of CxCurve)) As CurveStyleEnum
        Dim isLine As Boolean = False '是否直线钢筋
        Dim isArc As Boolean = False '是否有圆弧段钢筋
        For Each curveItem As CxCurve In listCurve
            If TypeOf curveItem Is CxLine Then
                isLine = True
            ElseIf TypeOf curveItem Is CxArc Then
                isArc = True
            End If
        Next
        ' Line is also the answer for an empty list or for one holding neither CxLine nor CxArc
        ' items.
        Dim curveStyle As CurveStyleEnum = CurveStyleEnum.Line
        If isLine AndAlso isArc Then
            curveStyle = CurveStyleEnum.LineAndArc
        ElseIf isLine Then
            curveStyle = CurveStyleEnum.Line
        ElseIf isArc Then
            curveStyle = CurveStyleEnum.Arc
        End If
        Return curveStyle
    End Function
    ''' <summary>
    ''' 将弯曲很大的曲线进行平面分割。（认为相邻两曲线面法向量相同）
    ''' </summary>
    ''' <param name="listCurve"></param>
    ''' <returns></returns>
    Public Shared Function SplitPlaneCurve(ByVal listCurve As List(Of CxCurve)) As List(Of List(Of CxCurve))
        ' Each curve becomes its own one-element group in input order, so three curves give three
        ' groups.
        Dim allPlaneCurves As New List(Of List(Of CxCurve))
        For Each cvItem As CxCurve In listCurve
            Dim addCurves As New List(Of CxCurve)
            addCurves.Add(cvItem)
            allPlaneCurves.Add(addCurves)
        Next
        Return allPlaneCurves
    End Function
    ''' <summary>
    ''' 计算钢筋的弯钩调整值的工程量
    ''' </summary>
    ''' <param name="hookValue"></param>
    ''' <param name="zj"></param>
    ''' <param name="lb"></param>
    ''' <param name="kzdj">控制点距</param>
    ''' <returns></returns>
    Public Shared Function GetRebarHookLen(ByVal hookValue As String, ByVal zj As Double, ByVal lb As String, ByVal kzdj As String) As JssResult
        ' A zero result with an empty expression is returned for anything that cannot be looked
        ' up, and CalcCXRebar only uses results above 0.
        Dim rebarHookLen As New JssResult("", 0)
        Dim hookArr As String() = GetHookTypeArr(hookValue)
        If hookArr Is Nothing Then Return rebarHookLen
        ' Only 90, 135 and 180 degree hooks get an adjustment, so '直筋-45' returns the zero result.
        If hookArr(1) <> "90" AndAlso hookArr(1) <> "135" AndAlso hookArr(1) <> "180" Then Return rebarHookLen
        Dim hookType As String = hookArr(0)
        Dim ang As Integer = CInt(hookArr(1))
        Dim isSN As Boolean = False
        ' A third part, the lock parameter, switches on isSN; its own value is not used here.
        If hookArr.Length = 3 Then isSN = True
        rebarHookLen = GetNewSingleWGTZ(ang, hookType, zj, lb, kzdj, isSN)
        Return rebarHookLen
    End Function

    Private Shared Function GetHookTypeArr(ByVal hookValue As String) As String()
        ' Same cleanup as in CxRebar: spaces and '度' are removed, then the text is split on '-'.
        Dim hookArr As String() = hookValue.Replace(" ", "").Replace("度", "").Split("-"c)
        If hookArr.Length < 2 Then Return Nothing
        Dim hookType As String = hookArr(0)
        Dim hookAng As String = hookArr(1)
        ' '直筋' and '箍筋' with 90 or 135 degrees become '箍筋'; with 180 or any other angle the type
        ' is kept, so '直筋-180' stays '直筋'.
        If hookType = "直筋" OrElse hookType = "箍筋" Then
            Select Case hookAng
                Case "90"
                    hookType = "箍筋"
                Case "135"
                    hookType = "箍筋"
                Case "180"
            End Select
        ElseIf hookType = "镫筋/箍筋" OrElse hookType = "镫筋" Then '镫筋
            hookType = "箍筋"
        End If
        Dim HookArr0 As String() = {hookType, hookAng}
        If hookArr.Length = 3 Then '有锁扣参数
            HookArr0 = {hookType, hookAng, hookArr(2)}
        End If
        Return HookArr0
    End Function
    ''' <summary>
    ''' 新弯起筋弯钩砖孔
    ''' </summary>
    ''' <param name="angle"></param>
    ''' <param name="gjType"></param>
    ''' <param name="zj"></param>
    ''' <param name="lb"></param>
    ''' <returns></returns>
    Private Shared Function GetNewSingleWGTZ(ByVal angle As Integer, ByVal gjType As String, ByVal zj As Double, ByVal lb As String,
                                             ByVal kzdj As String, ByVal isSN As Boolean) As JssResult
        ' Only reorders the arguments for PrjMgr.GetWGTZValue, whose JssResult is returned as is.
        Return PrjMgr.GetWGTZValue(angle, zj, lb, kzdj, gjType, isSN)
    End Function
    ''' <summary>
    ''' 获取弯曲角度的固定角度
    ''' </summary>
    ''' <param name="listCurve"></param>
    ''' <returns></returns>
    Private Shared Function CalcRebarAndRebarShapeCurveAngle(ByVal listCurve As List(Of CxCurve), ByVal zj As Double, ByVal lb As String) As BarBendingMultiplier
        Dim barBendingData As BarBendingMultiplier = Nothing
        ' Returns null when bend adjustment is switched off in PrjMgr.
        If PrjMgr.IsCalcWqtzz Then
            ' Table 1 filters angles through IsAllowAngle and uses GetWqtzValue; any other table
            ' number rounds the angles and uses GetWqtzValueTable2.
            If PrjMgr.BendingTableNumber = 1 Then '弯曲表   1 ; 2 - 上一代
                Dim cs As New Dictionary(Of String, Integer)
                ' A null or empty curve list still reaches the table lookup, with an empty count
                ' dictionary.
                If listCurve IsNot Nothing AndAlso listCurve.Count > 0 Then cs = CalcCurveAngle(listCurve, 1)
                barBendingData = PrjMgr.GetWqtzValue(cs, zj, lb)
            Else
                Dim cs As New Dictionary(Of String, Integer)
                If listCurve IsNot Nothing AndAlso listCurve.Count > 0 Then cs = CalcCurveAngle(listCurve, 2)
                barBendingData = PrjMgr.GetWqtzValueTable2(cs, zj, lb)
            End If
        End If
        Return barBendingData
    End Function
    ''' <summary>
    ''' 计算曲线弯起角度
    ''' </summary>
    ''' <param name="listCurve"></param>
    ''' <returns></returns>
    Private Shared Function CalcCurveAngle(ByVal listCurve As List(Of CxCurve), ByVal wqTableNumber As Integer) As Dictionary(Of String, Integer)
        ' Each key is an angle followed by '°' and either '弯起' or '弯折'; each value counts how
        ' often that bend occurs along the chain.
        Dim dic As New Dictionary(Of String, Integer)
        If Not PrjMgr.IsCalcWqtzz Then Return dic
        ' Holds the exit direction of the previous curve and is null for the first curve, so the
        ' first curve never adds a key.
        Dim dirSVector As CxXYZ = Nothing
        Dim k As Integer = listCurve.Count - 1
        For i As Integer = 0 To k
            Dim curveItem As CxCurve = listCurve(i)
            Dim isArc As Boolean = False
            Dim StempSVec As CxXYZ = Nothing
            Dim tempEVec As CxXYZ = Nothing
            Dim initVect As CxXYZ = Nothing
            If TypeOf curveItem Is CxLine Then
                ' Lines enter along their direction; arcs enter along the derivative at their
                ' start point and leave along the derivative at their end point.
                initVect = CType(curveItem, CxLine).Direction
            ElseIf TypeOf curveItem Is CxArc Then
                isArc = True
                Dim arc As CxArc = CType(curveItem, CxArc)
                Dim oParm As CxXYZ = CType(curveItem, CxArc).Orig
                StempSVec = arc.ComputeDerivatives(curveItem.Starxyz)
                tempEVec = arc.ComputeDerivatives(curveItem.Endxyz)
                If StempSVec IsNot Nothing Then
                    initVect = StempSVec
                End If
            End If
            If dirSVector IsNot Nothing AndAlso initVect IsNot Nothing Then
                Dim ang As Double = dirSVector.GetTowVectorAngle(initVect)
                '1号表
                If wqTableNumber = 1 Then
                    ' Under table 1, an angle rejected by ComponentMath.IsAllowAngle skips the
                    ' rest of the iteration, including the dirSVector update, so the next curve is
                    ' measured against the earlier exit direction.
                    If Not ComponentMath.IsAllowAngle(ang) Then Continue For
                Else
                    '2 - 上一代
                    ang = Math.Round(ang)
                End If
                Dim isWq As Boolean = False
                Dim dic_Curve As CxCurve = Nothing
                Dim dic_dirVect As CxXYZ = Nothing
                Dim existKey As String
                ' A bend counts as a bend-up when the next curve turns back by the same angle
                ' (within 1) to run parallel to the incoming direction (within 0.1), and that
                ' angle is not about 90.
                If i < listCurve.Count - 1 Then
                    dic_Curve = listCurve(i + 1)
                    dic_dirVect = dic_Curve.Endxyz - dic_Curve.Starxyz
                    If initVect IsNot Nothing Then
                        Dim wqtzAng As Double = initVect.GetTowVectorAngle(dic_dirVect)
                        '1号表
                        If wqTableNumber = 1 Then
                            If ComponentMath.IsAllowAngle(wqtzAng) Then
                                Dim angx0 As Double = dirSVector.GetTowVectorAngle(dic_dirVect)
                                '弯折   先用手动弯曲表
                                If Math.Abs(wqtzAng - ang) < 1 And Math.Abs(angx0) < 0.1 Then
                                    '不是弯折
                                    If Math.Abs(wqtzAng - 90) > 1 Then
                                        isWq = True '弯起
                                        i = i + 1
                                        initVect = dic_dirVect
                                    End If
                                End If
                            End If
                        Else
                            '2 - 上一代表
                            wqtzAng = Math.Round(wqtzAng)
                            Dim angx0 As Double = Math.Round(dirSVector.GetTowVectorAngle(dic_dirVect))
                            If Math.Abs(wqtzAng - ang) < 1 And Math.Abs(angx0) < 0.1 Then
                                '不是弯折
                                If Math.Abs(wqtzAng - 90) > 1 Then
                                    isWq = True '弯起
                                    ' Under table 2, a horizontal, 45° rising, horizontal line
                                    ' chain gives one '45°弯起' entry: at i = 1 the third line
                                    ' matches, i becomes 2, the loop step then ends the chain, and
                                    ' that line's chord becomes the exit direction.
                                    i = i + 1
                                    initVect = dic_dirVect
                                End If
                            End If
                        End If
                    End If
                End If
                existKey = ang.ToString
                If isWq Then '弯起
                    existKey = (existKey & "°") + "弯起"
                Else
                    existKey = (existKey & "°") + "弯折"
                End If
                If dic.ContainsKey(existKey) Then
                    dic(existKey) += 1
                Else
                    dic.Add(existKey, 1)
                End If
            End If
            ' An arc passes on its end tangent; a line passes on its direction, or the next chord
            ' when a bend-up consumed that chord.
            If isArc Then
                If tempEVec IsNot Nothing Then
                    dirSVector = tempEVec
                End If
            Else
                dirSVector = initVect
            End If
        Next
        Return dic
    End Function

    ''' <summary>
    ''' Joins consecutive points with straight lines, so n points give n-1 lines and fewer than two
    ''' points give an empty list.
    ''' </summary>
    Public Shared Function TransXyzToCurve(ByVal listXyz As List(Of CxXYZ)) As List(Of CxCurve)
        Dim listCurve As New List(Of CxCurve)
        For i As Integer = 0 To listXyz.Count - 2
            Dim line As New CxLine(listXyz(i), listXyz(i + 1))
            listCurve.Add(line)
        Next
        Return listCurve
    End Function

End Class
