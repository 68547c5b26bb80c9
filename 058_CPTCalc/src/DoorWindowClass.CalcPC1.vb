Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ElevationLib.comMethod
Imports CptLib
Imports CADLib
Imports System.Windows.Forms
Imports RTY = Autodesk.Revit.DB
Imports GraphicsMathLib
Imports System.Data.SqlClient
Imports System.Math
Imports TJReportData

Partial Public Class DoorWindowClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Works only on shared state: curEle, curValue, colPole and colTWall, and
    ''' ElevationLib.MemoryProperDataClass.CurType. Its only outputs are the post-processing calls
    ''' at the end.
    ''' </summary>
    Private Sub CalcPC1()
        '获取同名实体类名称
        Dim name As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        ' Both collections are keyed by the calculation name. A VB Collection throws
        ' ArgumentException on a duplicate key, so each name may be processed only once. resultQd
        ' often receives the same CalcResult object as results, not a copy.
        Dim results As New Collection
        Dim resultQd As New Collection

        ' All dimension locals hold millimetres after conversion. They stay 0.0 when the parameter
        ' is missing, so every formula that uses them then contributes zero.
        Dim gw1 As Double = 0.0 '冒头上
        Dim d3 As Double = 0.0 '槽宽1
        Dim ww1 As Double = 0.0 '边框左
        Dim gw2 As Double = 0.0 '冒头下
        Dim ww2 As Double = 0.0 '边框右
        Dim xjh As Double = 0.0 '下缩胶高度
        Dim d1 As Double = 0.0 '厚度上
        Dim d2 As Double = 0.0 '厚度下
        Dim sjh As Double = 0.0 '上缩胶高度
        Dim ds As Double = 0.0
        Dim cjs As Double = 0.0 '槽轨数
        Dim cjw As Double = 0.0 '槽轨间距
        Dim dbt As Double = 0.0 '抵槽帮头
        Dim dbx As Double = 0.0 '抵槽下
        Dim dbs As Double = 0.0 '双帮层
        Dim bz As Double = 0.0 '边洞空
        Dim djs As Double = 0.0 '底空

        ' flag2 and flag1 each remove one side from countKs further down. flag3 gates the "边框左",
        ' "实际面积" and "缩胶面积" style terms.
        Dim flag2 As Boolean = False
        Dim flag1 As Boolean = False
        Dim flag3 As Boolean = False

        ' Each lookup may return Nothing. Every read below is guarded, so a missing parameter
        ' leaves its local at its default.
        Dim paramW1 As Parameter = GetElemParameter(curEle, "冒头上")
        Dim paramW8 As Parameter = GetElemParameter(curEle, "槽宽1")
        Dim paramW3 As Parameter = GetElemParameter(curEle, "边框左")
        Dim paramW2 As Parameter = GetElemParameter(curEle, "冒头下")
        Dim paramW5 As Parameter = GetElemParameter(curEle, "边框右")
        Dim paramW13 As Parameter = GetElemParameter(curEle, "下缩胶高度")
        Dim paramW6 As Parameter = GetElemParameter(curEle, "厚度上")
        Dim paramW7 As Parameter = GetElemParameter(curEle, "厚度下")
        Dim paramW12 As Parameter = GetElemParameter(curEle, "上缩胶高度")
        Dim paramW10 As Parameter = GetElemParameter(curEle, "槽轨数")
        Dim paramW11 As Parameter = GetElemParameter(curEle, "槽轨间距")
        Dim paramWD1 As Parameter = GetElemParameter(curEle, "抵槽下")
        Dim paramWD3 As Parameter = GetElemParameter(curEle, "抵层帮头")
        Dim paramW16 As Parameter = GetElemParameter(curEle, "边洞空")
        Dim paramW17 As Parameter = GetElemParameter(curEle, "底空")
        Dim paramW19 As Parameter = GetElemParameter(curEle, "使用损耗")
        Dim paramW14 As Parameter = GetElemParameter(curEle, "是否三抵")
        Dim paramWD2 As Parameter = GetElemParameter(curEle, "帮抵槽")

        '冒头上
        If Not paramW1 Is Nothing Then
            ' Revit stores lengths in feet, and 304.8 converts them to millimetres. CInt then
            ' rounds to the nearest whole millimetre, with ties going to even. For example, 0.5 ft
            ' becomes 152.4 and is stored as 152.
            gw1 = CInt(paramW1.AsDouble * 304.8)
        End If
        '槽宽1
        If Not paramW8 Is Nothing Then
            d3 = CInt(paramW8.AsDouble * 304.8)
        End If
        '边框左
        If Not paramW3 Is Nothing Then
            ww1 = CInt(paramW3.AsDouble * 304.8)
        End If
        '冒头下
        If Not paramW2 Is Nothing Then
            gw2 = CInt(paramW2.AsDouble * 304.8)
        End If
        '边框右
        If Not paramW5 Is Nothing Then
            ww2 = CInt(paramW5.AsDouble * 304.8)
        End If
        '下缩胶高度
        If Not paramW13 Is Nothing Then
            xjh = CInt(paramW13.AsDouble * 304.8)
        End If
        '厚度上
        If Not paramW6 Is Nothing Then
            d1 = CInt(paramW6.AsDouble * 304.8)
        End If
        '厚度下
        If Not paramW7 Is Nothing Then
            d2 = CInt(paramW7.AsDouble * 304.8)
        End If
        '上缩胶高度
        If Not paramW12 Is Nothing Then
            sjh = CInt(paramW12.AsDouble * 304.8)
        End If
        '槽轨数
        If Not paramW10 Is Nothing Then
            cjs = CInt(paramW10.AsDouble * 304.8)
        End If
        '槽轨间距
        If Not paramW11 Is Nothing Then
            cjw = CInt(paramW11.AsDouble * 304.8)
        End If
        '抵槽下
        If Not paramWD1 Is Nothing Then
            dbx = CInt(paramWD1.AsDouble * 304.8)
        End If
        '抵槽帮头
        If Not paramWD3 Is Nothing Then
            dbt = CInt(paramWD3.AsDouble * 304.8)
        End If
        '边洞空
        If Not paramW16 Is Nothing Then
            bz = CInt(paramW16.AsDouble * 304.8)
        End If
        '底空
        If Not paramW17 Is Nothing Then
            djs = CInt(paramW17.AsDouble * 304.8)
        End If
        '是否三抵
        If Not paramW14 Is Nothing Then
            ' CBool turns any non-zero integer into True, so a Yes/No parameter stored as 1 sets
            ' the flag.
            flag2 = CBool(paramW14.AsInteger)
        End If
        '帮抵槽
        If Not paramWD2 Is Nothing Then
            flag1 = CBool(paramWD2.AsInteger)
        End If
        '使用损耗
        If Not paramW19 Is Nothing Then
            flag3 = CBool(paramW19.AsInteger)
        End If

        '窗台板参数
        Dim thickYd As Double = 0.0
        Dim ydThickness As Parameter = GetElemParameter(curEle, "窗台板厚")
        If Not ydThickness Is Nothing Then
            ' Unlike the dimensions above, the sill-board values are not rounded with CInt here;
            ' they pass through CTDbl instead.
            thickYd = CDbl(CTDbl(ydThickness.AsDouble * 304.8))
        End If
        Dim ydFaces As New List(Of Autodesk.Revit.DB.Face)
        Dim ydSideFaces As New List(Of Autodesk.Revit.DB.Face)
        Dim lenYd As Double = 0.0
        Dim ydLen As Parameter = GetElemParameter(curEle, "窗台板长")
        If Not ydLen Is Nothing Then
            lenYd = CDbl(CTDbl(ydLen.AsDouble * 304.8))
        End If
        Dim widthYd As Double = 0.0
        Dim ydWidth As Parameter = GetElemParameter(curEle, "窗台板宽")
        If Not ydWidth Is Nothing Then
            widthYd = CDbl(CTDbl(ydWidth.AsDouble * 304.8))
        End If

        '宿主墙厚
        Dim wallWidth As Double = 0.0
        ' CType throws InvalidCastException if curEle is not a FamilyInstance. A non-wall host or
        ' no host leaves wallWidth at 0.0, which zeroes every term that multiplies by it.
        Dim host As Autodesk.Revit.DB.Element = CType(curEle, Autodesk.Revit.DB.FamilyInstance).Host
        If host IsNot Nothing AndAlso TypeOf host Is Autodesk.Revit.DB.Wall Then
            ' Wall.Width is in feet, so this also converts it to millimetres, without rounding.
            wallWidth = CType(host, Autodesk.Revit.DB.Wall).Width * 304.8
        End If
        ' ydFaces and ydSideFaces are passed here and then handed, unchanged in this method, to
        ' the area calculations. The returned solid is used for the volume and area intersections
        ' in the "底轨中间" cases.
        Dim ydSolid As Autodesk.Revit.DB.Solid = GetYD(curEle, wallWidth * thickYd, ydFaces, ydSideFaces)

        ' These eight locals carry values across loop iterations. The "底轨中间" and "底轨中间面积" cases
        ' write them, and the "槽匣体积" and "油漆面积" cases read them. Before those writers run, the
        ' formulas are empty and the results are 0.0.
        Dim ydVolFormula As String = ""
        Dim ydVolResult As Double = 0.0
        Dim ydAreaFormula As String = ""
        Dim ydAreaResult As Double = 0.0
        Dim ydVolFormulaQd As String = ""
        Dim ydVolResultQd As Double = 0.0
        Dim ydAreaFormulaQd As String = ""
        Dim ydAreaResultQd As Double = 0.0

        ' Called on the same collection the loop walks, before the loop starts.
        OrderCountItem(name)

        ' countKs starts at 2 and drops by one for each of flag2 and flag1, so it is 2, 1 or 0.
        ' With flag2 True and flag1 False, it is 1.
        Dim countKs As Integer = 2
        If flag2 Then
            countKs = countKs - 1
        End If
        If flag1 Then
            countKs = countKs - 1
        End If
        ' countBk is the number of flags set among flag2 and flag1. With one set, countKs is 1 and
        ' countBk is 1; with both set, countKs is 0 and countBk is 2.
        Dim countBk As Double = 2 - countKs

        ' This is computed before the zeroing below, so it uses the parameter's dbt even when dbx
        ' is zero. With gw1=1000, ww1=600, countKs=2 and dbt=50, dbs = 1000 + 1200 - 100 = 2100.
        dbs = gw1 + ww1 * countKs - countKs * dbt
        ' min is the smaller of the two 缩胶 heights. With sjh=40 and xjh=30, min is 30. IIf
        ' evaluates both arguments, which is harmless for plain doubles.
        Dim min As Double = CDbl(IIf(sjh < xjh, sjh, xjh))
        ' dbt and dbx are kept only as a pair. If either is zero, both become zero, so the "铰链上滑"
        ' terms and the dbt deductions vanish together.
        If dbt = 0.0 OrElse dbx = 0.0 Then
            dbt = 0.0
            dbx = 0.0
        End If
        ' Because dbx may have just been zeroed, ds falls back to d3 alone when the pair is
        ' incomplete. For example, dbx=0 and d3=100 give ds=100.
        ds = dbx + d3
        Dim sf As String = ElevationLib.MemoryProperDataClass.CurType
        Dim sb As String = String.Empty
        Dim familyCharacter As String = ""
        '获取CAD示意图
        AddCharacteristic(curEle, familyCharacter)
        ' familyCharacter is passed through these calls and then copied into every CalcResult's
        ' characteristic. djs and bz are passed in metres.
        AddCharacteristic("百叶窗", CTDbl(djs / 1000.0), familyCharacter)
        AddCharacteristic("封槽", CTDbl(bz / 1000.0), familyCharacter)
        AddAnnotation(curEle, familyCharacter)  '标注描述
        ' Every case that matches adds exactly one entry to each collection under curName. A name
        ' that matches no case adds nothing.
        For Each curName As String In name
            ' temp1 is used only by the rule-split branches, where it holds the second-pass result
            ' that goes to resultQd. Elsewhere it is built and discarded.
            Dim temp As New CptLib.CalcResult With {.characteristic = familyCharacter, .remark = CStr(GetRemark(curEle, curValue.cptClass, curName))}
            Dim temp1 As New CptLib.CalcResult With {.characteristic = familyCharacter, .remark = CStr(GetRemark(curEle, curValue.cptClass, curName))}
            Dim listDedeuctionName As New Collection
            Select Case curName
                Case "体积"
                    temp.formula = "（" & CTDbl(gw1 / 1000.0) & "+" & CTDbl(ww1 / 1000.0) & "x" & countKs.ToString & "）x" & CTDbl(d3 / 1000.0)
                    ' Millimetres times millimetres, divided by 1000 twice, gives square metres.
                    ' With gw1=1200, ww1=800, countKs=2 and d3=100, the result is (1200 + 1600) ×
                    ' 100 / 1e6 = 0.28.
                    temp.result = (gw1 + ww1 * countKs) * d3 / 1000.0 / 1000.0
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "面积"
                    temp.formula = "：" & CTDbl(djs / 1000.0) & "X" & CTDbl(bz / 1000.0)
                    ' With djs=600 and bz=400, the result is 240000 / 1e6 = 0.24.
                    temp.result = djs * bz / 1000.0 / 1000.0
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "数量"
                    temp.formula = "1"
                    temp.result = 1
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "槽匣体积"
                    ' In the rule-split mode, CalcPcVol1 computes the value under each rule list
                    ' and then skips the shared code below. This branch never reaches
                    ' GetDedectionsCheckContent here.
                    If PubModule.isQDDERule Then
                        Dim ruleDe As ArrayList = Nothing
                        Dim ruleQd As ArrayList = Nothing
                        ' The shortcut applies only when GetUserDefineRule returns True and both
                        ' "底轨中间" volumes agree within PRECISION. If "底轨中间" has not run yet, both
                        ' are 0.0 and they agree. In the shortcut, one result object goes to both
                        ' collections.
                        If GetUserDefineRule(sf, curName, ruleDe, ruleQd) AndAlso Math.Abs(ydVolResultQd - ydVolResult) < PRECISION Then
                            CalcPcVol1(gw2, xjh, ww2, d1, sjh, d2, min, ds, cjs, cjw, dbs, dbt, dbx, ydVolFormula, ydVolResult, flag3, flag2, flag1, ruleDe, temp, curName)
                            results.Add(temp, curName)
                            resultQd.Add(temp, curName)
                            Continue For
                        End If
                        ' Otherwise the calculation runs twice: once with ruleDe into temp, and
                        ' once with ruleQd into temp1. The second pass reads the Qd copy of the
                        ' "底轨中间" volume.
                        CalcPcVol1(gw2, xjh, ww2, d1, sjh, d2, min, ds, cjs, cjw, dbs, dbt, dbx, ydVolFormula, ydVolResult, flag3, flag2, flag1, ruleDe, temp, curName)
                        CalcPcVol1(gw2, xjh, ww2, d1, sjh, d2, min, ds, cjs, cjw, dbs, dbt, dbx, ydVolFormulaQd, ydVolResultQd, flag3, flag2, flag1, ruleQd, temp1, curName)
                        results.Add(temp, curName)
                        resultQd.Add(temp1, curName)
                        Continue For
                    End If

                    ' Each component term below is included only if its name appears in the user
                    ' rule list. An empty or Nothing list leaves every flag False, and the case
                    ' then adds only what temp already holds.
                    Dim list__1 As ArrayList = GetUserDefineRule(sf, curName)
                    Dim flagbza As Boolean = False
                    Dim flagbzs As Boolean = False
                    Dim flagddsx As Boolean = False
                    Dim flagddzj As Boolean = False
                    Dim flagjtsx As Boolean = False

                    ' ArrayList.Contains compares with Equals, so these are exact, case-sensitive
                    ' string matches.
                    If list__1 IsNot Nothing AndAlso list__1.Count > 0 Then
                        If list__1.Contains("边框左") Then
                            flagbza = True
                        End If
                        If list__1.Contains("边框下滑") Then
                            flagbzs = True
                        End If
                        If list__1.Contains("底轨上滑") Then
                            flagddsx = True
                        End If
                        If list__1.Contains("底轨中间") Then
                            flagddzj = True
                        End If
                        If list__1.Contains("铰链上滑") Then
                            flagjtsx = True
                        End If
                    End If

                    ' This term is the first to assign formula and result. Later terms append with
                    ' &= and +=, so when this term is skipped they start from temp's initial
                    ' values. VB treats a Nothing string as empty when concatenating.
                    If flag3 Then
                        If flagbza Then
                            temp.formula = "边框左：（" & CTDbl(gw2 / 1000.0) & "x" & CTDbl(xjh / 1000.0) & "x" & CTDbl(ww2 / 1000.0) & "）+"
                            temp.result = gw2 * xjh * ww2 / 1000.0 / 1000.0 / 1000.0
                        End If
                    End If
                    ' The volume terms are width times height times depth in mm³, divided by 1000
                    ' three times to give m³. For example, 100 × 40 × 50 = 200000 mm³, which is
                    ' 0.0002 m³.
                    If flagbzs Then
                        temp.formula &= "边框下滑：（" & CTDbl(d1 / 1000.0) & "x" & CTDbl(sjh / 1000.0) & "x" & CTDbl(d2 / 1000.0) & "）+"
                        temp.result += d1 * sjh * d2 / 1000.0 / 1000.0 / 1000.0
                    End If
                    ' The left 上滑 term is gated by flag2 and uses cjs; the right term is gated by
                    ' flag1 and uses cjw. Both are also gated by the same "底轨上滑" rule flag.
                    If flag2 Then
                        If flagddsx Then
                            temp.formula &= "底轨上滑左：（" & CTDbl(min / 1000.0) & "x" & CTDbl(cjs / 1000.0) & "x" & CTDbl(ds / 1000.0) & "）+"
                            temp.result += min * cjs * ds / 1000.0 / 1000.0 / 1000.0
                        End If
                    End If
                    If flag1 Then
                        If flagddsx Then
                            temp.formula &= "底轨上滑右：（" & CTDbl(min / 1000.0) & "x" & CTDbl(cjw / 1000.0) & "x" & CTDbl(ds / 1000.0) & "）+"
                            temp.result += min * cjw * ds / 1000.0 / 1000.0 / 1000.0
                        End If
                    End If
                    ' Uses dbs, dbt and dbx as they stand after the pair-zeroing above. If either
                    ' was zero, this term adds 0.
                    If flagjtsx Then
                        temp.formula &= "铰链上滑：（" & CTDbl(dbs / 1000.0) & "x" & CTDbl(dbt / 1000.0) & "x" & CTDbl(dbx / 1000.0) & "）+"
                        temp.result += dbs * dbt * dbx / 1000.0 / 1000.0 / 1000.0
                    End If
                    ' Reuses the formula and volume left by an earlier "底轨中间" iteration. If that
                    ' name comes later in the collection or is absent, this appends "（）" and adds
                    ' 0.0.
                    If flagddzj Then
                        temp.formula &= "底轨中间：（" & ydVolFormula & "）"
                        temp.result += ydVolResult
                    End If

                    ' Each term ends with "+" so the next can follow. Trimming one trailing
                    ' character removes the dangling operator when the last included term was not
                    ' "底轨中间".
                    If temp.formula IsNot Nothing AndAlso temp.formula.EndsWith("+") Then
                        temp.formula = temp.formula.Substring(0, temp.formula.Length - 1)
                    End If

                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "边框左"
                    ' With flag3 False, temp keeps its initial formula and result, and is still
                    ' stored.
                    If flag3 Then
                        temp.formula = "：" & CTDbl(gw2 / 1000.0) & "x" & CTDbl(xjh / 1000.0) & "x" & CTDbl(ww2 / 1000.0)
                        temp.result = gw2 * xjh * ww2 / 1000.0 / 1000.0 / 1000.0
                    End If
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "边框下滑"
                    ' Appends and accumulates onto a freshly created temp, so the result is just
                    ' this one product.
                    temp.formula &= "：" & CTDbl(d1 / 1000.0) & "x" & CTDbl(sjh / 1000.0) & "x" & CTDbl(d2 / 1000.0)
                    temp.result += d1 * sjh * d2 / 1000.0 / 1000.0 / 1000.0
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "底轨上滑"
                    ' Same left/right split as the "槽匣体积" terms, without rule flags. The trailing
                    ' "+" after the left part stays when flag1 is False, because this case does no
                    ' trimming.
                    If flag2 Then
                        temp.formula = "底轨上滑左：（" & CTDbl(min / 1000.0) & "x" & CTDbl(cjs / 1000.0) & "x" & CTDbl(ds / 1000.0) & "）+"
                        temp.result = min * cjs * ds / 1000.0 / 1000.0 / 1000.0
                    End If
                    If flag1 Then
                        temp.formula &= "底轨上滑右：（" & CTDbl(min / 1000.0) & "x" & CTDbl(cjw / 1000.0) & "x" & CTDbl(ds / 1000.0) & "）"
                        temp.result += min * cjw * ds / 1000.0 / 1000.0 / 1000.0
                    End If
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "底轨中间"
                    ' On the shortcut path, the De result is copied into the Qd variables. That
                    ' makes a later "槽匣体积" see equal volumes and take its own shortcut.
                    If PubModule.isQDDERule Then
                        Dim ruleDe As ArrayList = Nothing
                        Dim ruleQd As ArrayList = Nothing
                        ' The same CalcResult goes to both collections here; the two-pass path
                        ' below uses temp1 for resultQd.
                        If GetUserDefineRule(sf, curName, ruleDe, ruleQd) Then
                            CalcYdVol1(ydSolid, d1, lenYd, widthYd, wallWidth, thickYd, ruleDe, temp, ydVolFormula, ydVolResult, curName)
                            ydVolFormulaQd = ydVolFormula
                            ydVolResultQd = ydVolResult
                            results.Add(temp, curName)
                            resultQd.Add(temp, curName)
                            Continue For
                        End If
                        ' Each pass writes its own formula and result pair, which later cases
                        ' read: ydVolFormula and ydVolResult, or their Qd copies.
                        CalcYdVol1(ydSolid, d1, lenYd, widthYd, wallWidth, thickYd, ruleDe, temp, ydVolFormula, ydVolResult, curName)
                        CalcYdVol1(ydSolid, d1, lenYd, widthYd, wallWidth, thickYd, ruleQd, temp1, ydVolFormulaQd, ydVolResultQd, curName)
                        results.Add(temp, curName)
                        resultQd.Add(temp1, curName)
                        Continue For
                    End If

                    ' The rule list opts in to deducting intersections. "柱" selects colPole and
                    ' "边框下滑" selects colTWall. A collection left as Nothing is passed to
                    ' GetInterVol as Nothing.
                    Dim ruleList As ArrayList = GetUserDefineRule(sf, curName)
                    Dim poleCol As Collection = Nothing
                    Dim wallCol As Collection = Nothing
                    If ruleList IsNot Nothing AndAlso ruleList.Count > 0 Then
                        If ruleList.Contains("柱") Then
                            poleCol = colPole
                        End If
                        If ruleList.Contains("边框下滑") Then
                            wallCol = colTWall
                        End If
                    End If
                    Dim poleVol As Double = 0.0
                    Dim wallVol As Double = 0.0
                    ' poleVol and wallVol come back through the last arguments. They are treated
                    ' as mm³, because the line below subtracts them before the single division by
                    ' 1e9.
                    GetInterVol(ydSolid, poleCol, wallCol, poleVol, wallVol, curName)
                    ydVolFormula = "：" & CTDbl(d1 / 1000.0 + (lenYd + widthYd) / 1000.0) & "x" & CTDbl(wallWidth / 1000.0) & "x" & CTDbl(thickYd / 1000.0) & "－扣柱" & CTDbl(poleVol / 1000.0 / 1000.0 / 1000.0) & "－扣墙" & CTDbl(wallVol / 1000.0 / 1000.0 / 1000.0)
                    ' Length (d1 + lenYd + widthYd) × wall width × board thickness, minus the
                    ' deductions, in m³. With d1=1000, lenYd=100, widthYd=100, wallWidth=200,
                    ' thickYd=50 and no deductions, the result is 1200 × 200 × 50 / 1e9 = 0.012.
                    ydVolResult = ((d1 + (lenYd + widthYd)) * wallWidth * thickYd - poleVol - wallVol) / 1000.0 / 1000.0 / 1000.0
                    temp.formula = ydVolFormula
                    temp.result = ydVolResult
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "铰链上滑"
                    temp.formula = "：" & CTDbl(dbs / 1000.0) & "x" & CTDbl(dbt / 1000.0) & "x" & CTDbl(dbx / 1000.0)
                    temp.result = dbs * dbt * dbx / 1000.0 / 1000.0 / 1000.0
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "油漆面积"
                    If PubModule.isQDDERule Then
                        Dim ruleDe As ArrayList = Nothing
                        Dim ruleQd As ArrayList = Nothing
                        If GetUserDefineRule(sf, curName, ruleDe, ruleQd) AndAlso Math.Abs(ydAreaResultQd - ydAreaResult) < PRECISION Then
                            CalcPcArea1(gw2, xjh, ww2, d1, sjh, d2, min, ds, cjs, cjw, gw1, countKs, dbt, dbx, ydAreaFormula, ydAreaResult, flag3, flag2, flag1, ruleDe, temp, curName)
                            results.Add(temp, curName)
                            resultQd.Add(temp, curName)
                            Continue For
                        End If
                        CalcPcArea1(gw2, xjh, ww2, d1, sjh, d2, min, ds, cjs, cjw, gw1, countKs, dbt, dbx, ydAreaFormula, ydAreaResult, flag3, flag2, flag1, ruleDe, temp, curName)
                        CalcPcArea1(gw2, xjh, ww2, d1, sjh, d2, min, ds, cjs, cjw, gw1, countKs, dbt, dbx, ydAreaFormulaQd, ydAreaResultQd, flag3, flag2, flag1, ruleQd, temp1, curName)
                        results.Add(temp, curName)
                        resultQd.Add(temp1, curName)
                        Continue For
                    End If

                    ' Mirrors the "槽匣体积" rule handling, but matches the "…面积" component names.
                    Dim ruleList As ArrayList = GetUserDefineRule(sf, curName)
                    Dim flagbza As Boolean = False
                    Dim flagbzs As Boolean = False
                    Dim flagddsx As Boolean = False
                    Dim flagddzj As Boolean = False
                    Dim flagjtsx As Boolean = False
                    If ruleList IsNot Nothing AndAlso ruleList.Count > 0 Then
                        If ruleList.Contains("边框左面积") Then
                            flagbza = True
                        End If
                        If ruleList.Contains("边框下滑面积") Then
                            flagbzs = True
                        End If
                        If ruleList.Contains("底轨上滑面积") Then
                            flagddsx = True
                        End If
                        If ruleList.Contains("底轨中间面积") Then
                            flagddzj = True
                        End If
                        If ruleList.Contains("铰链上滑面积") Then
                            flagjtsx = True
                        End If
                    End If

                    If flag3 Then
                        If flagbza Then
                            temp.formula = "边框左：（" & CTDbl(gw2 / 1000.0) & "x" & CTDbl(xjh / 1000.0) & "+（" & CTDbl(gw2 / 1000.0) & "+2x" & CTDbl(xjh / 1000.0) & "）x" & CTDbl(ww2 / 1000.0) & "）+"
                            ' The surface area of the 边框左 part: one gw2 × xjh face plus the
                            ' perimeter strip (gw2 + 2·xjh) times depth ww2, in m². With gw2=100,
                            ' xjh=40 and ww2=50, the result is (4000 + 180 × 50) / 1e6 = 0.013.
                            temp.result = (gw2 * xjh + (gw2 + 2.0 * xjh) * ww2) / 1000.0 / 1000.0
                        End If
                    End If
                    If flagbzs Then
                        temp.formula &= "边框下滑：（" & CTDbl(d1 / 1000.0) & "x" & CTDbl(sjh / 1000.0) & "+（" & CTDbl(d1 / 1000.0) & "+2x" & CTDbl(sjh / 1000.0) & "）x" & CTDbl(d2 / 1000.0) & "）+"
                        temp.result += (d1 * sjh + (d1 + 2.0 * sjh) * d2) / 1000.0 / 1000.0
                    End If
                    If flag2 Then
                        If flagddsx Then
                            temp.formula &= "底轨上滑左：（（" & CTDbl(min / 1000.0) & "x2+" & CTDbl(cjs / 1000.0) & "）x" & CTDbl(ds / 1000.0) & "）+"
                            temp.result += (min * 2.0 + cjs) * ds / 1000.0 / 1000.0
                        End If
                    End If
                    If flag1 Then
                        If flagddsx Then
                            temp.formula &= "底轨上滑右：（（" & CTDbl(min / 1000.0) & "x2+" & CTDbl(cjw / 1000.0) & "）x" & CTDbl(ds / 1000.0) & "）"
                            temp.result += (min * 2.0 + cjw) * ds / 1000.0 / 1000.0
                        End If
                    End If
                    If flagjtsx Then
                        ' The text shows (gw1 - dbt·countKs) as one already-subtracted number. The
                        ' result line below computes the same expression term by term.
                        temp.formula &= "铰链：（" & CTDbl(gw1 / 1000.0) & "+" & CTDbl(ww1 / 1000.0) & "x" & countKs.ToString & "+" & CTDbl((gw1 - dbt * countKs) / 1000.0) & "+" & CTDbl((ww1 - dbt) / 1000.0) & "x" & countKs.ToString & "）x" & CTDbl(dbx / 1000.0) & "）+"
                        ' With gw1=1000, ww1=600, countKs=2, dbt=50 and dbx=40, the sum is 1000 +
                        ' 1200 + 900 + 1100 = 4200, times 40 gives 168000, which is 0.168 m².
                        temp.result += (gw1 + ww1 * countKs + gw1 - dbt * countKs + (ww1 - dbt) * countKs) * dbx / 1000.0 / 1000.0
                    End If
                    ' Reads ydAreaFormula and ydAreaResult, so it depends on "底轨中间面积" having run
                    ' earlier in the loop, just as the volume case does.
                    If flagddzj Then
                        temp.formula &= "底轨中间：（" & ydAreaFormula & "）"
                        temp.result += ydAreaResult
                    End If

                    If temp.formula IsNot Nothing AndAlso temp.formula.EndsWith("+") Then
                        temp.formula = temp.formula.Substring(0, temp.formula.Length - 1)
                    End If

                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "边框左面积"
                    If flag3 Then
                        temp.formula = "：" & CTDbl(gw2 / 1000.0) & "x" & CTDbl(xjh / 1000.0) & "+（" & CTDbl(gw2 / 1000.0) & "+2x" & CTDbl(xjh / 1000.0) & "）x" & CTDbl(ww2 / 1000.0)
                        temp.result = (gw2 * xjh + (gw2 + 2.0 * xjh) * ww2) / 1000.0 / 1000.0
                    End If
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "边框下滑面积"
                    ' Same surface-area form as the 边框下滑 term above, stored on its own.
                    temp.formula &= "：" & CTDbl(d1 / 1000.0) & "x" & CTDbl(sjh / 1000.0) & "+（" & CTDbl(d1 / 1000.0) & "+2x" & CTDbl(sjh / 1000.0) & "）x" & CTDbl(d2 / 1000.0)
                    temp.result += (d1 * sjh + (d1 + 2.0 * sjh) * d2) / 1000.0 / 1000.0
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "底轨上滑面积"
                    If flag2 Then
                        temp.formula = "底轨上滑左：（（" & CTDbl(min / 1000.0) & "x2+" & CTDbl(cjs / 1000.0) & "）x" & CTDbl(ds / 1000.0) & "）+"
                        temp.result = (min * 2.0 + cjs) * ds / 1000.0 / 1000.0
                    End If
                    If flag1 Then
                        temp.formula &= "底轨上滑右：（（" & CTDbl(min / 1000.0) & "x2+" & CTDbl(cjw / 1000.0) & "）x" & CTDbl(ds / 1000.0) & "）"
                        temp.result += (min * 2.0 + cjw) * ds / 1000.0 / 1000.0
                    End If
                    If temp.formula IsNot Nothing AndAlso temp.formula.EndsWith("+") Then
                        temp.formula = temp.formula.Substring(0, temp.formula.Length - 1)
                    End If
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "底轨中间面积"
                    If PubModule.isQDDERule Then
                        Dim ruleDe As ArrayList = Nothing
                        Dim ruleQd As ArrayList = Nothing
                        If GetUserDefineRule(sf, curName, ruleDe, ruleQd) Then
                            CalcYdArea1(ydSolid, ydFaces, ydSideFaces, d1, d2, lenYd, widthYd, wallWidth, thickYd, ruleDe, temp, ydAreaFormula, ydAreaResult, curName)
                            ydAreaFormulaQd = ydAreaFormula
                            ydAreaResultQd = ydAreaResult
                            results.Add(temp, curName)
                            resultQd.Add(temp, curName)
                            Continue For
                        End If
                        CalcYdArea1(ydSolid, ydFaces, ydSideFaces, d1, d2, lenYd, widthYd, wallWidth, thickYd, ruleDe, temp, ydAreaFormula, ydAreaResult, curName)
                        CalcYdArea1(ydSolid, ydFaces, ydSideFaces, d1, d2, lenYd, widthYd, wallWidth, thickYd, ruleQd, temp1, ydAreaFormulaQd, ydAreaResultQd, curName)
                        results.Add(temp, curName)
                        resultQd.Add(temp1, curName)
                        Continue For
                    End If

                    ' Besides the pole and wall deductions, "侧面" switches GetInterArea to the side
                    ' faces and adds both side faces of the board, wallWidth × thickYd each, as
                    ' sideArea in mm².
                    Dim ruleList As ArrayList = GetUserDefineRule(sf, curName)
                    Dim poleCol As Collection = Nothing
                    Dim wallCol As Collection = Nothing
                    Dim faces As List(Of Autodesk.Revit.DB.Face) = ydFaces
                    Dim sideArea As Double = 0.0
                    If ruleList IsNot Nothing AndAlso ruleList.Count > 0 Then
                        If ruleList.Contains("柱") Then
                            poleCol = colPole
                        End If
                        If ruleList.Contains("边框下滑") Then
                            wallCol = colTWall
                        End If
                        If ruleList.Contains("侧面") Then
                            faces = ydSideFaces
                            sideArea = wallWidth * thickYd * 2.0
                        End If
                    End If
                    Dim poleArea As Double = 0.0
                    Dim wallArea As Double = 0.0
                    ' poleArea and wallArea come back through the last two arguments. The line
                    ' after subtracts them without unit scaling, after the mm² part has been
                    ' converted to m².
                    GetInterArea(ydSolid, faces, poleCol, wallCol, poleArea, wallArea, curName)
                    ydAreaFormula = "：" & CTDbl(d1 / 1000.0 + (lenYd + widthYd) / 1000.0) & "x2x" & CTDbl(thickYd / 1000.0) & "+" & CTDbl(sideArea / 1000.0 / 1000.0) & "－" & CTDbl(d1 / 1000.0) & "x" & CTDbl(d2 / 1000.0) & "－扣柱面积" & CTDbl(poleArea) & "－扣墙面积" & CTDbl(wallArea)
                    ' (d1 + lenYd + widthYd) × 2 × thickYd, plus sideArea, minus the d1 × d2
                    ' opening, converted to m², minus the deductions. With 1200 × 2 × 50 + 0 -
                    ' 1000 × 60 = 60000, the result is 0.06 before deductions.
                    ydAreaResult = ((d1 + (lenYd + widthYd)) * 2.0 * thickYd + sideArea - d1 * d2) / 1000.0 / 1000.0 - (poleArea + wallArea)
                    temp.formula = ydAreaFormula
                    temp.result = ydAreaResult
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "铰链上滑面积"
                    temp.formula &= "（" & CTDbl(gw1 / 1000.0) & "+" & CTDbl(ww1 / 1000.0) & "x" & countKs.ToString & "+" & CTDbl((gw1 - dbt * countKs) / 1000.0) & "+" & CTDbl((ww1 - dbt) / 1000.0) & "x" & countKs.ToString & "）x" & CTDbl(dbx / 1000.0)
                    ' Same expression as the 铰链 term in "油漆面积", stored on its own. Its formula
                    ' text has no leading "：".
                    temp.result += (gw1 + ww1 * countKs + gw1 - dbt * countKs + (ww1 - dbt) * countKs) * dbx / 1000.0 / 1000.0
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "实际面积"
                    If flag3 Then
                        temp.formula = "：" & CTDbl(gw1 / 1000.0) & "x" & CTDbl(ww1 / 1000.0)
                        temp.result = gw1 * ww1 / 1000.0 / 1000.0
                    End If
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "底层面面积"
                    temp.formula = "：" & CTDbl(gw1 / 1000.0) & "x" & CTDbl(ww1 / 1000.0) & "－（" & CTDbl(dbs / 1000.0) & "x" & CTDbl(dbt / 1000.0) & "）"
                    ' The dbs × dbt strip is subtracted from the gw1 × ww1 rectangle. With
                    ' gw1=1000, ww1=600, dbs=2100 and dbt=50, the result is (600000 - 105000) /
                    ' 1e6 = 0.495.
                    temp.result = (gw1 * ww1 - dbs * dbt) / 1000.0 / 1000.0
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "缩胶面积"
                    If flag3 Then
                        ' Only with flag3 set; otherwise temp keeps its initial values. The result
                        ' goes negative whenever gw1 × ww1 exceeds gw2 × xjh.
                        temp.formula = "：" & CTDbl(gw2 / 1000.0) & "x" & CTDbl(xjh / 1000.0) & "－" & CTDbl(gw1 / 1000.0) & "x" & CTDbl(ww1 / 1000.0)
                        temp.result = (gw2 * xjh - gw1 * ww1) / 1000.0 / 1000.0
                    End If
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "油漆缩槽面积"
                    temp.formula = "：" & CTDbl(d1 / 1000.0) & "x" & CTDbl(sjh / 1000.0) & "－" & CTDbl(gw1 / 1000.0) & "x" & CTDbl(ww1 / 1000.0)
                    temp.result = (d1 * sjh - gw1 * ww1) / 1000.0 / 1000.0
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "底层面底面积"
                    If flag2 Then
                        ' Like "底轨上滑面积", but ww1 is taken off each side's width before multiplying
                        ' by ds. The trailing "+" is trimmed below when flag1 is False.
                        temp.formula = "底轨上滑左：（（" & CTDbl(min / 1000.0) & "x2+" & CTDbl(cjs / 1000.0) & "－" & CTDbl(ww1 / 1000.0) & "）x" & CTDbl(ds / 1000.0) & "）+"
                        temp.result = (min * 2.0 + cjs - ww1) * ds / 1000.0 / 1000.0
                    End If
                    If flag1 Then
                        temp.formula &= "底轨上滑右：（（" & CTDbl(min / 1000.0) & "x2+" & CTDbl(cjw / 1000.0) & "－" & CTDbl(ww1 / 1000.0) & "）x" & CTDbl(ds / 1000.0) & "）"
                        temp.result += (min * 2.0 + cjw - ww1) * ds / 1000.0 / 1000.0
                    End If
                    If temp.formula IsNot Nothing AndAlso temp.formula.EndsWith("+") Then
                        temp.formula = temp.formula.Substring(0, temp.formula.Length - 1)
                    End If
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "槽匣面积（内外）"
                    temp.formula = "：" & CTDbl(ww1 / 1000.0) & "x" & countBk.ToString & "x" & CTDbl(ds / 1000.0)
                    ' countBk counts the sides removed from countKs. With ww1=600, countBk=1 and
                    ' ds=150, the result is 90000 / 1e6 = 0.09. With neither flag set, countBk is
                    ' 0 and so is the result.
                    temp.result = ww1 * countBk * ds / 1000.0 / 1000.0
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "缩胶面积层"
                    temp.formula = "（" & CTDbl(gw1 / 1000.0) & "x" & CTDbl(ds / 1000.0) & "－" & CTDbl(djs / 1000.0) & "X" & CTDbl(bz / 1000.0) & "+（" & CTDbl(djs / 1000.0) & "+" & CTDbl(bz / 1000.0) & "）x2x" & CTDbl(wallWidth / 1000.0) & "）"
                    ' gw1 × ds, minus the djs × bz opening, plus its reveal strip (djs + bz) × 2 ×
                    ' wall width. With gw1=1000, ds=150, djs=600, bz=400 and wallWidth=200, the
                    ' result is (150000 - 240000 + 400000) / 1e6 = 0.31.
                    temp.result = (gw1 * ds - djs * bz + (djs + bz) * 2.0 * wallWidth) / 1000.0 / 1000.0
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "油漆面参数"
                    temp.formula &= "（" & CTDbl(gw2 / 1000.0) & "+2x" & CTDbl(xjh / 1000.0) & "x" & CTDbl(ww2 / 1000.0) & "+" & CTDbl(d1 / 1000.0) & "+2x" & CTDbl(sjh / 1000.0) & "x" & CTDbl(d2 / 1000.0) & "）"
                    ' The sum of the two perimeter-strip terms used for 边框左 and 边框下滑, without
                    ' their end faces.
                    temp.result += ((gw2 + 2.0 * xjh) * ww2 + (d1 + 2.0 * sjh) * d2) / 1000.0 / 1000.0
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
                Case "周长"
                    temp.formula = "：" & CTDbl(gw1 / 1000.0) & "+" & CTDbl(ww1 / 1000.0) & "x" & countKs.ToString
                    ' A length, so it is divided by 1000 only once. With gw1=1000, ww1=600 and
                    ' countKs=2, the result is 2.2.
                    temp.result = (gw1 + ww1 * countKs) / 1000.0
                    GetDedectionsCheckContent(curEle, listDedeuctionName, ElevationLib.MemoryProperDataClass.CurType, curName, temp)
                    results.Add(temp, curName)
                    resultQd.Add(temp, curName)
            End Select
        Next
        ' Post-processing runs only in the rule-split mode: results under Mode.ZDYDE and resultQd
        ' under Mode.ZDYQD, then both together, then resultQd alone. Otherwise the two collections
        ' are built and left without further use here.
        If PubModule.isQDDERule Then
            GetItemResult(results, Mode.ZDYDE)
            GetItemResult(resultQd, Mode.ZDYQD)
            GetQDResult(results, resultQd)
            GetEnterpriseResult(resultQd)
        End If
    End Sub

End Class
