' Calculates stair reinforcement for a selected Revit stairs element. Calc checks the element,
' reads calculation settings, and collects intersecting slabs/beams and walls/columns into
' IntersectEleDic. It then gathers per-run and per-landing geometry into HeightCol, StairRunCol
' and StairLandCol. Each straight run is sent to a layout routine chosen by its note and type
' code, then every landing is arranged, and the remaining steel results are added last. The
' helpers read fields that Calc fills, so init must run first (it sets the document and
' dataClass), and Calc must load those collections before any Arrange routine runs.
Imports Func.ThreeDCalcClass
Imports Func.TextOperation
Imports RebarEngine.PubModule
Imports RebarEngine.RebarProperUtility
Imports RebarEngine.XmlRebarData
Imports RebarFunc.FilterElementClass
Imports RebarFunc.RoomDataClass
Imports RebarFunc.StairDataClass
Imports RevitLib.ProjectDataClass
Imports RevitLib.ProjectInfoClass
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Set from CElem in Calc and used there to supply Kzdj and Tqd for the final result call.
    ''' </summary>
    Private cStair As RebarFunc.DB.CInstanceStair = Nothing

    ''' <summary>
    ''' Parsed with CInt from calculation settings at the start of Calc. ptbbhcValue is later passed
    ''' as PTBBHC into the formula in SetFbjWzcd.
    ''' </summary>
    Dim tdbhcValue As Integer = 0
    Dim ptbbhcValue As Integer = 0
    '计算精度
    Dim calcAccuracy As String = CalCommon.GlobalAccuracy
    ''' <summary>
    ''' Filled by LoadStairRunAndLand and keyed by element id string. Runs hold StairRunClass items
    ''' and landings hold StairLandClass items, looked up by those keys in Calc and
    ''' GetStairRunUpAndDownLand.
    ''' </summary>
    Dim StairRunCol As Collection = Nothing
    Dim StairLandCol As Collection = Nothing
    Dim DefaultStairRunParaCol As Collection = Nothing
    ''' <summary>
    ''' Keyed by element integer id and filled by LoadStairGirder from both the beam/slab list and
    ''' the wall/column list. IsCanGetGirderInfo accepts a girder only when its id is a key here.
    ''' </summary>
    Dim IntersectEleDic As New Dictionary(Of Integer, GirderInfoClass)
    Dim allGirderList As List(Of Element) = Nothing

    ''' <summary>
    ''' Comma-separated category names passed to GetIntersectElements: slab and beam here, wall and
    ''' column in WallType.
    ''' </summary>
    Dim GirderType As String = "楼板,梁"
    Dim WallType As String = "墙,柱"
    Dim allWallList As List(Of Element) = Nothing


    Dim dataClass As RebarFunc.StairDataClass = Nothing
    Dim rebarStyle As RebarStyle = RebarStyle.Standard
    ''' <summary>
    ''' Becomes True only when the distribution-bar spacing setting equals HS. SetFbjWzcd does
    ''' nothing while it is False.
    ''' </summary>
    Dim isFbjWz As Boolean = False

    ''' <summary>
    ''' Starts True and is cleared in Calc when the hook setting equals HF. It feeds CheckIsAddHook.
    ''' </summary>
    Dim isHook As Boolean = True

    Dim djjtmjbfl As String = ""

    Dim tqd As String = ""


    ''' <summary>
    ''' Current component label: "梯段" plus the run index for runs, "平台板" plus the landing number for
    ''' landings. It is overwritten before each arrangement.
    ''' </summary>
    Dim name As String = ""
    ''' <summary>
    ''' Class-level counter reused as the loop variable of both run loops in Calc.
    ''' </summary>
    Dim index As Integer = 0

    Dim tbHou As Double = 0, tmHou As Double = 0

    Dim ltqyName As String = ""

    Dim edgeLength As Double = 0.0
    Dim strudDeep As Double = 0.0

    ''' <summary>
    ''' Holds StairsMaxMinClass items that can be read by element id string and by position.
    ''' GetStairRunUpAndDownLand relies on position order, looking at the neighbours index-1 and
    ''' index+1.
    ''' </summary>
    Dim HeightCol As Collection = Nothing
    Dim angCol As New Collection
    ''' <summary>
    ''' Union of every solid in HeightCol, built once per Calc.
    ''' </summary>
    Dim stairSolid As Solid = Nothing
    ''' <summary>
    ''' Prefix for layout names under the "上至绑扎位置" note, chosen in Calc from the rule set text.
    ''' </summary>
    Dim mCalcName As String = ""

    Rem =======================================================================================
    ' 函数名称:    Init
    ' 函数功能:    初始化
    ' 参数说明:    cmd  doc  app
    ' 返回值:      
    ' 整理时间:    2020.06.12
    Rem =======================================================================================
    Public Sub init(ByVal cmd As ExternalCommandData, ByVal doc As Document, ByVal app As Application)
        ' Stores the document and application for later use by Calc and CheckStair.
        m_doc = doc
        m_app = app
        dataClass = New RebarFunc.StairDataClass
    End Sub

    Rem =======================================================================================
    ' 函数名称:    Calc
    ' 函数功能:    计算
    ' 参数说明:    
    ' 返回值:      
    ' 整理时间:    2020.06.12
    Rem =======================================================================================
    Public Overrides Sub Calc()

        ' The rule-set label decides the name prefix: "标准" when the text contains "22G101",
        ' otherwise "旧16G".
        Dim isJg = RebarEngine.SqlRebarData.GetGJGF()
        If isJg.Contains("22G101") Then


            mCalcName = "标准"
        Else


            mCalcName = "旧16G"
        End If

        Dim explain As String = ""
        ' CheckStair may fail with an empty explanation (railings), in which case Calc exits
        ' without showing a message.
        If Not CheckStair(curEle, explain) Then
            If explain.Length > 0 Then JudgeBox(explain, CBase)
            Exit Sub
        End If

        If dataClass Is Nothing Then dataClass = New RebarFunc.StairDataClass
        cStair = CElem
        tdbhcValue = CInt(GetCalcSetValueByName(TDBHC))
        ptbbhcValue = CInt(GetCalcSetValueByName(PTBBHC))
        Dim StairRunLineDic As New Collection  '楼梯线
        GetStairRunLine(m_doc, curEle, StairRunLineDic)
        ' Without run outline lines nothing can be arranged, so the user is told and Calc stops.
        If StairRunLineDic Is Nothing OrElse StairRunLineDic.Count = 0 Then
            JudgeBox("没找到梯板的线", CBase)
            Exit Sub
        End If
        ' Both searches use the same value 25 and write into one dictionary, tagged "梁" or "墙"
        ' respectively.
        allGirderList = GetIntersectElements(m_doc, curEle, GirderType, 25)
        LoadStairGirder(curEle, allGirderList, IntersectEleDic, "梁")
        allWallList = GetIntersectElements(m_doc, curEle, WallType, 25)
        LoadStairGirder(curEle, allWallList, IntersectEleDic, "墙")

        Dim _stairsRunHeightDic As ArrayList = Nothing
        ' Fills HeightCol and the ordered key list _stairsRunHeightDic that drives the first run
        ' loop.
        GetStairsGraphicsParameters(curEle, HeightCol, _stairsRunHeightDic)
        LoadStairRoateValue(curEle, angCol, StairRunLineDic, HeightCol)
        LoadStairRunAndLand(curEle, StairRunCol, StairLandCol)
        ' With no runs, Calc returns silently and nothing is arranged, including landings.
        If StairRunCol Is Nothing OrElse StairRunCol.Count = 0 Then Return




        Dim tmpSolids As Solid() = Nothing
        ' The array grows by one slot per HeightCol entry, so three entries give lengths 1, 2, 3,
        ' each new slot taking that entry's solid.
        For Each tmpStruct As StairsMaxMinClass In HeightCol
            If tmpSolids Is Nothing Then
                ReDim tmpSolids(0)
            Else
                ReDim Preserve tmpSolids(tmpSolids.Length)
            End If
            tmpSolids(tmpSolids.Length - 1) = tmpStruct.solid
        Next

        ' The first solid is passed as the seed together with the full array to produce one
        ' combined stair solid.
        stairSolid = RevitGeometryLib.GeometryCalculation.GetUnionSolid(tmpSolids(0), tmpSolids)
        DefaultStairRunParaCol = LoadStairStepXML()

        Dim pHook = GetCalcSetValueByName("弯钩添加")
        If pHook.Equals(HF) Then isHook = False
        Dim ifFbjWz = GetCalcSetValueByName("分布筋间距是否随主筋位置变化")
        If ifFbjWz.Equals(HS) Then isFbjWz = True
        djjtmjbfl = GetCalcSetValueByName("电焊箍筋加密处理方案")
        kzdj = cStair.Kzdj
        tqd = cStair.Tqd

        Dim AllRunEleList As New Collection
        ' _stairsRunHeightDic is a zero-based ArrayList, hence index - 1. Runs whose curve is not
        ' a Line are skipped, so AllRunEleList can be shorter than the run list while
        ' rtClass.index keeps the original position.
        For index = 1 To _stairsRunHeightDic.Count
            Dim key As String = CStr(_stairsRunHeightDic(index - 1))
            Dim rtClass As StairRunClass = CType(StairRunCol.Item(key), StairRunClass)
            Dim runEle As Element = rtClass.stairRun
            Dim runCurve As Curve = GetStairRunCurve(runEle)
            If Not TypeOf runCurve Is Line Then Continue For
            Dim runClass As StairsMaxMinClass = HeightCol(runEle.Id.ToString)
            Dim stairRunLine As CadLib.GraphicsBlock = StairRunLineDic(runEle.Id.ToString())

            Dim upGirder As Element = Nothing
            Dim downGirder As Element = Nothing

            ' The upper and lower girders found between the run's original min and max are kept
            ' only if they appear in IntersectEleDic.
            GetStairRunUpAndDownGirder(rtClass, runClass.OrginalMin, runClass.OrginalMax, upGirder, downGirder)
            If IsCanGetGirderInfo(upGirder) Then rtClass.UpGrider = upGirder
            If IsCanGetGirderInfo(downGirder) Then rtClass.DownGrider = downGirder
            Dim preLand As StairLandClass = Nothing
            Dim nextLand As StairLandClass = Nothing
            GetStairRunUpAndDownLand(StairLandCol, HeightCol, runClass, preLand, nextLand)
            Dim preLandHeight As Double = 0.0
            If preLand IsNot Nothing Then preLandHeight = preLand.Height
            ' The preceding landing's height is passed in, and 0 is used when the run has no
            ' landing before it.
            Dim stairCalcPara As StairCalcParaClass = CalcPreparation(runCurve, stairRunLine, preLandHeight, rtClass, runClass)
            rtClass.lowTopZ = runClass.LowGraphyZ
            rtClass.PreLandClass = preLand
            rtClass.nextLandClass = nextLand
            rtClass.index = index
            ' Three-item Collection read back below by position: 1 run data, 2 calc parameters, 3
            ' outline.
            Dim runEleList As New Collection
            runEleList.Add(rtClass)
            runEleList.Add(stairCalcPara)
            runEleList.Add(stairRunLine)
            AllRunEleList.Add(runEleList)
        Next


        For index = 1 To AllRunEleList.Count
            Dim runEleList As Collection = AllRunEleList.Item(index)
            Dim rtClass As StairRunClass = runEleList.Item(1)
            Dim stairCalcPara As StairCalcParaClass = runEleList.Item(2)
            Dim stairRunLine As CadLib.GraphicsBlock = runEleList.Item(3)
            ' Only runs whose outline is a polyline are arranged.
            If TypeOf stairRunLine IsNot CadLib.PolyLineBlock Then Continue For
            name = "梯段" & rtClass.index

            If stairCalcPara Is Nothing Then Continue For
            Dim outCalc As Boolean = True
            ' Two consecutive ET runs may be merged. Their horizontal directions are compared,
            ' along with the distance from the next run's start point to this run's line.
            If rtClass.value = "ET" AndAlso index < AllRunEleList.Count Then
                Dim nextRtClass As StairRunClass = CType(AllRunEleList.Item(index + 1), Collection).Item(1)
                If nextRtClass.value.Equals("ET") Then
                    Dim nextCalcPara As StairCalcParaClass = CType(AllRunEleList.Item(index + 1), Collection).Item(2)

                    '这里先核查一下，是不是元动态，如果是元动态，再组合
                    Dim preVert As XYZ = New XYZ(stairCalcPara.lineVert.X, stairCalcPara.lineVert.Y, 0)
                    Dim nextVert As XYZ = New XYZ(nextCalcPara.lineVert.X, nextCalcPara.lineVert.Y, 0)
                    Dim vertAngle As Double = preVert.AngleTo(nextVert)
                    Dim disToVert As Double = GraphicsMathLib.ComponentMath.GetPtToLine(stairCalcPara.spt, stairCalcPara.ept, nextCalcPara.spt)
                    ' When the directions differ by under 0.0001 radians and the offset is under
                    ' 1, both runs go to Arrange_Standard_ET, and index += 1 skips the partner.
                    ' For example, if entries 2 and 3 qualify, entry 2 is handled with 3 and the
                    ' loop continues at 4.
                    If vertAngle < 0.0001 AndAlso disToVert < 1 Then
                        Dim runModel As New RunEtTypeClass(index, rtClass, stairCalcPara, nextRtClass, nextCalcPara)
                        Arrange_Standard_ET(runModel)

                        index += 1
                        outCalc = False
                    End If
                End If
            End If
            If outCalc Then
                ArrangeRebar(rtClass, stairCalcPara)
            End If

        Next

        ' Landings are arranged after all runs, in StairLandCol order.
        For landIndex As Integer = 1 To StairLandCol.Count
            name = "平台板" & landIndex
            Dim landClass As StairLandClass = StairLandCol(landIndex)
            Arrange_StairLanding(landClass)
        Next landIndex

        ' Adds the remaining steel results for the whole stair using the kzdj, tqd and
        ' welding-stirrup settings read earlier.
        CalcOtherSteelResult(curEle, eleFloor, kzdj, tqd, djjtmjbfl, GetTypeNameDJ(Me.ClassName))
    End Sub

    Private Function CheckStair(ByVal ele As Element, ByRef explain As String) As Boolean
        ' Railings fail with explain still empty, so no message is shown.
        If TypeOf ele Is Architecture.Railing OrElse TypeOf ele Is Architecture.TopRail Then
            Return False
        End If

        explain = "当前选择不是楼梯的实例！"
        ' explain is reassigned before each check so that the failing check's message is the one
        ' Calc displays.
        If TypeOf ele Is FamilyInstance Then Return False

        explain = "选择的不是楼梯的实例！"
        If TypeOf ele IsNot Autodesk.Revit.DB.Architecture.Stairs Then Return False
        If ele.Category Is Nothing = False Then
            ' When a category is present, its id must equal a fixed value. A missing category
            ' skips this check.
            If Not ele.Category.Id.IntegerValue = -2000120 Then Return False
        End If


        explain = "项目中的楼梯版本过低，请采用最新版本的RevitAPI进行计算！"
        ' A missing riser-count parameter is reported as an outdated stair version.
        Dim param As Autodesk.Revit.DB.Parameter = ele.Parameter(BuiltInParameter.STAIRS_ATTR_NUMBER_OF_RISERS)
        If param Is Nothing Then Return False
        Dim rtLst As List(Of ElementId) = CType(ele, Architecture.Stairs).GetStairsRuns.ToList
        If rtLst.Count > 0 Then
            ' Only the first run's type is examined. If its run-type value text is "组件", the stair
            ' is rejected.
            Dim tst As String = m_doc.GetElement(m_doc.GetElement(rtLst(0)).GetTypeId()).Parameter(BuiltInParameter.STAIRS_RUN_TYPE).AsValueString
            If tst.Equals("组件") Then
                explain = "不支持的组建！"
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when hooks are enabled and lb, uppercased, equals HS.
    ''' </summary>
    Private Function CheckIsAddHook(ByVal isHook As Boolean, ByVal lb As String) As Boolean
        If isHook AndAlso lb.ToUpper.Equals(HS) Then Return True

        Return False
    End Function

    Private Function CalcDiffLen(ByVal tbHou As Double, ByVal para As StairCalcParaClass) As Double
        Return 0
    End Function

    ''' <summary>
    ''' Girder overloads: an element must be non-null and its integer id must be a key of
    ''' IntersectEleDic.
    ''' </summary>
    Private Function IsCanGetGirderInfo(ByVal girder As Element) As Boolean
        If girder Is Nothing Then Return False
        If IntersectEleDic IsNot Nothing AndAlso IntersectEleDic.ContainsKey(girder.Id.IntegerValue) Then
            Return True
        End If
        Return False
    End Function

    Private Function IsCanGetGirderInfo(ByVal eid As Integer) As Boolean
        If IntersectEleDic IsNot Nothing AndAlso IntersectEleDic.ContainsKey(eid) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Neighbours are taken by position in HeightCol and assigned only when they are landings. For
    ''' example, a run at position 3 checks positions 2 and 4. A ByRef result stays as passed when
    ''' no landing is found.
    ''' </summary>
    Private Sub GetStairRunUpAndDownLand(ByVal LandCol As Collection, ByVal HeightCol As Collection, ByVal nowClass As StairsMaxMinClass, ByRef preLand As StairLandClass, ByRef nextLand As StairLandClass)
        Dim index As Integer = nowClass.index
        ' Equivalent to index >= 2, so the first entry has no previous lookup. The next block
        ' likewise requires index + 1 <= HeightCol.Count.
        If index - 1 < 1 = False Then
            Dim preClass As StairsMaxMinClass = HeightCol(index - 1)
            Dim preEle As Element = preClass.ele
            If TypeOf preEle Is Architecture.StairsLanding Then
                preLand = LandCol(preClass.ele.Id.ToString)
            End If
        End If

        If index + 1 > HeightCol.Count = False Then
            Dim nextClass As StairsMaxMinClass = HeightCol(index + 1)
            Dim nextEle As Element = nextClass.ele
            If TypeOf nextEle Is Architecture.StairsLanding Then
                nextLand = LandCol(nextClass.ele.Id.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' LoadStairRunRebarInfo fills calcLJCol before dispatch. The note picks the rule family and
    ''' the type code picks the routine, and an unmatched note or code arranges nothing.
    ''' </summary>
    Private Sub ArrangeRebar(ByVal stairRun As StairRunClass, ByVal calcPara As StairCalcParaClass)
        Dim calcLJCol As Collection = Nothing

        LoadStairRunRebarInfo(stairRun, calcLJCol)

        Select Case stairRun.note
            Case "上至绑扎位置"
                Dim name As String = mCalcName & "-" & stairRun.value
                Select Case stairRun.value
                    Case "AT"
                        Arrange_16G_AT(stairRun, calcPara, calcLJCol, name)
                    Case "BT"
                        Arrange_16G_BT(stairRun, calcPara, calcLJCol, name)
                    Case "CT"
                        Arrange_16G_CT(stairRun, calcPara, calcLJCol, name)
                    Case "DT"
                        Arrange_16G_DT(stairRun, calcPara, calcLJCol, name)
                    Case "ET"
                        Arrange_Non_Standard_ET(stairRun, calcPara, calcLJCol, name)
                    Case "ATa", "ATb"
                        Arrange_16G_Ata(stairRun, calcPara, calcLJCol, name)
                    Case "ATc"
                        Arrange_16G_ATc(stairRun, calcPara, calcLJCol, name)
                    Case "CTa", "CTb"
                        Arrange_CTa(stairRun, calcPara, calcLJCol, name)
                    Case "GT"
                        ' A StrudDeep of 150 or more selects the "-1" variant; this applies to
                        ' both GT and FT.
                        If stairRun.StrudDeep >= 150 Then
                            Arrange_GT1(stairRun, calcPara, calcLJCol, mCalcName & "-GT-1")
                        Else
                            Arrange_GT(stairRun, calcPara, calcLJCol, mCalcName & "-GT")
                        End If

                    Case "FT"
                        If stairRun.StrudDeep >= 150 Then
                            Arrange_FT1(stairRun, calcPara, calcLJCol, mCalcName & "-FT-1")
                        Else
                            Arrange_FT(stairRun, calcPara, calcLJCol, mCalcName & "-FT")
                        End If

                End Select
            ' This note uses the fixed prefix "双跑双行" instead of mCalcName and handles only AT to
            ' ET.
            Case "上至上端梁上部筋下皮"
                Dim name As String = "双跑双行" & "-" & stairRun.value
                Select Case stairRun.value
                    Case "AT"
                        Arrange_SWSX_AT(stairRun, calcPara, calcLJCol, name)
                    Case "BT"
                        Arrange_SWSX_BT(stairRun, calcPara, calcLJCol, name)
                    Case "CT"
                        Arrange_SWSX_CT(stairRun, calcPara, calcLJCol, name)
                    Case "DT"
                        Arrange_SWSX_DT(stairRun, calcPara, calcLJCol, name)
                    Case "ET"
                        Arrange_Non_Standard_ET(stairRun, calcPara, calcLJCol, name)
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' True when no landing is given or when jmxz is either "圆柱" or "采用圆弧".
    ''' </summary>
    Private Function JudgeLangShape(ByVal stairLand As StairLandClass) As Boolean
        If stairLand Is Nothing Then Return True
        If stairLand.jmxz.Equals("圆柱") OrElse stairLand.jmxz.Equals("采用圆弧") Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Measures the horizontal gap from startXyz to tBegXyz by lifting tBegXyz to startXyz's
    ''' height. A rounded gap under 5 returns 0, so 4.4 gives 0 but 4.6 rounds to 5 and continues.
    ''' If the line hits the solid, the distance to the first intersection is used instead.
    ''' </summary>
    Private Function GetStairRunSPLen(ByVal startXyz As XYZ, ByVal tBegXyz As XYZ, ByVal solid As Solid) As Double
        Dim perpXyz As New XYZ(tBegXyz.X, tBegXyz.Y, startXyz.Z)
        Dim distance As Double = Math.Round(CalcDistance(startXyz, perpXyz))
        If distance < 5 Then Return 0
        Dim pts As List(Of XYZ) = RebarFunc.GraphicOperation.GetOrderIntersectXyz(Line.CreateBound(startXyz, perpXyz), solid)
        If pts.Count > 0 Then
            distance = Math.Round(CalcDistance(startXyz, pts(0)))
        End If
        Return distance
    End Function

    ''' <summary>
    ''' With a hook the length must be at least 4.5 times the diameter, otherwise 3 times; for zj =
    ''' 10 that is 45 versus 30.
    ''' </summary>
    Private Function CanSetBendOfRebar(ByVal isAddHook As Boolean, ByVal len As Double, ByVal zj As Double) As Boolean
        Dim flag As Boolean = False
        If isAddHook AndAlso len >= 4.5 * zj Then
            flag = True
        ElseIf isAddHook = False AndAlso len >= 3 * zj Then
            flag = True
        End If
        Return flag
    End Function

    ''' <summary>
    ''' Requires listXyz to hold at least two points. The spacing length comes from a settings
    ''' formula using slab thickness, PTBBHC and bar diameter. hookStr is cleared even when that
    ''' length turns out to be 0 and the list is left unchanged.
    ''' </summary>
    Private Sub SetFbjWzcd(ByVal zj As Double, ByVal strudDeepValue As Double, ByVal wzVert As XYZ, ByVal isTowardsUp As Boolean, ByRef listXyz As List(Of XYZ), ByRef jsj As String, ByRef gszj As String, ByRef hookStr As String)
        If Not isFbjWz Then Exit Sub
        hookStr = ""
        Dim JssLen As Double = 0, jssExplain As String = ""
        Dim Jss As String = GetCalcSetValueByName("条板宽度-主筋直径、混凝土厚等于整数")
        MyBase.CalcFormulaValue(Jss, New RebarEngine.JssMapData({"条板的厚", "PTBBHC", "JXJ"}, New Object() {strudDeepValue, ptbbhcValue, zj}, False), JssLen, jssExplain)
        If JssLen = 0 Then Exit Sub
        If Not isTowardsUp Then wzVert = -wzVert
        ' The length is converted from millimetres to Revit feet (divided by 304.8), and the
        ' direction is reversed when not pointing up.
        Dim startPt As XYZ = GetExpendPt(listXyz(0), wzVert, JssLen / 304.8)
        Dim endPt As XYZ = GetExpendPt(listXyz(1), wzVert, JssLen / 304.8)
        ' Both new points are computed before Insert, because inserting at 0 shifts the original
        ' second point away from position 1.
        listXyz.Insert(0, startPt)
        listXyz.Add(endPt)
        ' The formula explanation and the bar count are extended to match the two added segments.
        jsj &= "+" & jssExplain & "+ZJ"
        gszj &= "+1"
    End Sub


    Private Function GetTDUpQBJL() As String
        ' Chinese characters in the setting are replaced before use, and a blank value falls back
        ' to the built-in expression "H/3009".
        Dim BJL As String = ReplaceChToEn(GetCalcSetValueByName(TDUPQBJL))
        If String.IsNullOrWhiteSpace(BJL) Then
            BJL = "H/3009"
        End If
        Return BJL
    End Function

    Private _offsetHeight As Double = 0

End Class
