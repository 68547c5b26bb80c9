' Computes the stair and step quantities for the current element, one per calculation item listed
' for its type, and stores them in two keyed collections, colResult and colDes. It first derives
' the element's dimensions in millimetres: plan extents, step count, riser height, tread depth and
' run length geoLen. These come from stair run parameters, from type parameters and 2D face
' geometry, or from the area object's outline. It then gathers side area, wall and column overlap,
' material-region data and one characteristic string shared by all results. A Select Case over
' each item key fills formula text and a numeric result on two CalcResult objects, mostly
' converting mm to m per dimension and clamping non-positive results to zero. When isQDDERule is
' set, both collections are then passed through the result routines at the end in a fixed order.
Imports System.Drawing
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CadLib
Imports CadLib.CadEntites
Imports CadLib.CanvasObjects
Imports CadLib.FileHandle
Imports ComponentProper
Imports CptLib
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib.LayerObjectClass
Imports ReportCommonLib
Imports RevitCXConversionLib
Imports RevitLib
Imports TJReportData
Imports Point = Autodesk.Revit.DB.Point


Partial Public Class StepClass
    Inherits BaseGraphy


#Region "计算刷漆"

#Region "计算楼梯刷漆"

    '功能: 计算楼梯的刷漆相关工程量
    ''' <summary>
    ''' 计算楼梯的刷漆相关工程量
    ''' </summary>
    ''' <remarks>
    ''' 创建: 2018-12-01
    ''' 修改: 2018-12-01
    ''' </remarks>
    Private Sub CalcStep()

        '基础: 获取 算量方向上的(平面领域)的 面对象
        Dim objArea As GraphicsBlock = GetStepAreaObj()
        ' Used later as the floor-overlap deduction by the CPT_YLQHZ branch, which resets it
        ' before use, and the CPT_CJENAREA branch, which overwrites it from GetIntersectPoleArea.
        Dim areaFloor As Double = 0 '顶部面积 
        ' Snapshot of the rule flag taken at entry; the checks further down read
        ' PubModule.IsUserDefineRule directly instead of this local.
        Dim isUserDefine As Boolean = PubModule.IsUserDefineRule

        ' Starts at zero; for a curve-driven family instance it takes the graphic's length, and
        ' the stair and point-based branches below overwrite it. Most volume and area formulas
        ' multiply by it as the run length in mm.
        Dim geoLen As Double = 0  '几何的长度, 主要是处理不能投影到平面内的情况, 直接计算管道的全长

        ' Only family instances placed along a curve get a length here; point-based instances,
        ' stairs and other elements keep zero until a later branch assigns one.
        If TypeOf (curEle) Is FamilyInstance AndAlso TypeOf (curEle.Location) Is LocationCurve Then
            geoLen = CurGraphy.CalcLen
        End If

        ' Filled by CalcArea from the area object. After the swaps below, nx holds the
        ' run-direction or larger extent and nY the other. nH is later divided by 10⁶ as an area
        ' in mm² in the projected and expanded-area formulas.
        Dim nx As Double = 0
        Dim nY As Double = 0
        Dim nH As Double = 0
        ' True only when CalcArea succeeds; later branches use it to pick the box formula built
        ' from step dimensions over the one built from nH or GetRisersArea.
        Dim isRec = False

        '3d计算会失败的东西求模拟值
        If CalcArea(objArea, nx, nY, nH) Then

            ' CalcArea succeeded, so the object is treated as a rectangle and its two extents are
            ' oriented so that nx lies along the element.
            isRec = True
            If TypeOf curEle Is FamilyInstance Then
                If TypeOf curEle.Location Is LocationCurve Then
                    Dim loc As LocationCurve = curEle.Location

                    ' The curve's length is in Revit's internal feet; multiplying by 304.8 gives
                    ' millimetres to compare with nY.
                    Dim crv = DirectCast(loc.Curve, Curve)

                    ' If nY matches the curve length within 1 mm, the extents are swapped so the
                    ' run length moves to nx. Example: a 10 ft curve is 3048 mm; with nx = 1200
                    ' and nY = 3048.2 the difference is 0.2, so nx becomes 3048.2 and nY becomes
                    ' 1200.
                    If Math.Abs(nY - crv.Length * 304.8) < 1 Then
                        Dim t As Double = nx
                        nx = nY
                        nY = t
                    End If

                ElseIf TypeOf curEle.Location Is LocationPoint Then

                    ' Point-based instance: the larger extent becomes nx and also the run length.
                    ' Example: nx = 900 and nY = 2400 swap to nx = 2400 and nY = 900, and geoLen
                    ' becomes 2400.
                    If nx < nY Then

                        Dim t As Double = nx
                        nx = nY
                        nY = t

                    End If

                    geoLen = nx

                End If
            End If
        Else
            ' Not a rectangle: the area's boundary lines are split by direction. A line parallel
            ' to the current graphic sets nx and any other line sets nY; when several lines fall
            ' in one group, the last one visited wins. An empty or Nothing result leaves both at
            ' zero.
            Dim col = TransAreaobjToLineObj(objArea) '取面的平行线
            If Not col Is Nothing AndAlso col.Count > 0 Then
                For Each li As GraphicsBlock In col
                    If IsParallelObj(CurGraphy, li) Then
                        '平行线的长度作为宽度
                        nx = li.CalcLen
                    Else
                        '另一对线的长度作为高度
                        nY = li.CalcLen
                    End If
                Next
            End If
        End If


#Region "对于楼梯构件,需要计算每个梯段的梯面,踢面和帮面面积"

        ' These four stay zero for a SlabEdge, which skips the block below; the branches that
        ' handle slab edges separately rely on that.
        Dim riserCount = 0 '梯段数
        Dim riserHeight As Double = 0 ' 踏步 高度
        Dim stepsDepth As Double = 0 '踏步 深度
        Dim sideBoardHeight As Double = 0 '梳板高度

        ' Stairs read everything from GetStairsRunParam by position: index 5 riser count, 4 riser
        ' height, 3 tread depth, 1 width, 7 length and 8 board height. The length also becomes
        ' geoLen, replacing any curve length taken earlier.
        If TypeOf (curEle) Is Stairs Then
            '获取所有的楼梯段
            Dim run = GetStairsRunParam(TryCast(curEle, Stairs), colWall)
            ' With no run data, the stair keeps the extents from CalcArea and zero step values, so
            ' the step-based formulas below give zero.
            If Not run Is Nothing AndAlso run.Count > 0 Then


                ' The riser count is reduced by one to give the number of treads, as the inline
                ' note says; zero stays zero. Example: 12 risers give 11 treads.
                riserCount = run(5) '梯面数
                ''梯面数等于台阶数
                If riserCount > 0 Then riserCount = riserCount - 1


                riserHeight = run(4) '踏步 高度
                stepsDepth = run(3) '踏步 深度
                nx = run(1) '宽度
                nY = run(7) '长度
                sideBoardHeight = run(8) '梳板高度
                geoLen = nY
            End If

        ElseIf Not TypeOf (curEle) Is SlabEdge Then
            ' Other elements that are not slab edges take a step count from CalcGeometry2D over
            ' their lowest and topmost faces. nOpenAreaD holds the vertical span between those
            ' faces.
            Dim resultObj1 = CalcGeometry2D.GetLowestTopestAreaGraphy(
                            m_doc,
                            m_app,
                            curEle)
            riserCount = resultObj1.count
            Dim nOpenAreaD = Math.Abs(resultObj1.topestZvalue -
                                      resultObj1.lowestZvalue)


            ' Same reduction by one as for stairs. The type parameters below are read only when
            ' the geometric count was positive.
            If riserCount > 0 Then
                riserCount -= 1

                Try
                    ' Reads the type parameter with that id string, converts feet to millimetres
                    ' and rounds to a whole millimetre through CInt. Any exception, such as a
                    ' missing parameter, leaves riserHeight at 0.
                    riserHeight = CInt(RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId()), "-1009901").AsDouble * 304.8)
                Catch ex As Exception
                End Try

                ' Walks the type's parameters and stops at the first whose name equals either
                ' depth constant, converting feet to mm. If no name matches, stepsDepth stays 0.
                Dim paramIter As ParameterSetIterator = m_doc.GetElement(curEle.GetTypeId()).Parameters.ForwardIterator()
                While paramIter.MoveNext()
                    Dim param As Parameter = TryCast(paramIter.Current, Parameter)
                    Dim sName As String = param.Definition.Name
                    Select Case sName
                        Case CONST_StepDepthName1, CONST_StepDepthName2
                            stepsDepth = param.AsDouble * 304.8
                            Exit While
                    End Select
                End While

                ' If the count is zero after the reduction, the type parameter with this id is
                ' used instead, parsed from its display string. Example: a value string of "8"
                ' gives 8.
                If riserCount = 0 Then
                    riserCount = CInt(CDbl(RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId()), "-1009900").AsValueString))
                End If
            End If
            ' A count of exactly one is handed to MemoryProperDataClass.GetGriderHeight along with
            ' the current riser height and tread depth. This check sits outside the positive-count
            ' block, so it also sees the fallback count read just above.
            If riserCount = 1 Then
                MemoryProperDataClass.GetGriderHeight(m_doc, curEle, riserHeight, stepsDepth, Nothing)
            End If

        End If

#End Region


        ' For stairs, one side's area in mm²: each step adds a triangle riserHeight·stepsDepth/2
        ' plus a sloped strip √(h²+d²) wide and board-height tall. Example: h = 150, d = 300, 10
        ' steps, board 200 gives 225 000 + 335.4·10·200 ≈ 895 820 mm², about 0.90 m². Other
        ' elements take a side area from their type through CalcGeometry3D; slab edges keep 0.
        Dim nLSidArea As Double = 0
        If TypeOf (curEle) Is Stairs Then
            nLSidArea = riserHeight * stepsDepth / 2 * riserCount + Math.Sqrt(riserHeight * riserHeight + stepsDepth * stepsDepth) * riserCount * sideBoardHeight
        ElseIf Not TypeOf (curEle) Is SlabEdge Then
            nLSidArea = CalcGeometry3D.GetLeftSideArea(m_doc, m_app, m_doc.GetElement(curEle.GetTypeId()), True)
        End If

        Dim colBase As Collection = Nothing

        Dim colPoleSidArea As Collection = Nothing '梳板上下的面积
        ' Filled by GetPoleWallOverArea under the built-in rule; the CPT_CLKZMJ branch resets both
        ' to zero before running its own deduction.
        Dim area As Double = 0
        Dim exceptArea As Double = 0


#Region "计算柱墙面积"

        ' Wall and column overlap is gathered only when the built-in rule is active. Stairs pass
        ' their side area and width; other elements pass the face collection from CalcGeometry2D
        ' and receive colPoleSidArea through the second overload.
        If Not PubModule.IsUserDefineRule Then
            If TypeOf curEle Is Stairs Then
                GetPoleWallOverArea(colWall, colPole, curEle, nLSidArea, nx, exceptArea, area)
            Else
                colBase = CalcGeometry2D.GetAllNotContainLowestGraphyParam(m_doc,
                                                          m_app,
                                                          curEle)
                GetPoleWallOverArea(colWall, colPole, curEle, colBase, colPoleSidArea,
                                area, exceptArea)
            End If
        End If

#End Region

        Dim colSlope As New Collection '斜坡
        Dim colHole As New Collection '洞口


        '获取材质特殊区域
        Dim tqdCount = -1
        ' The -1 and empty defaults remain unless GetTQD sets them; the same four values feed both
        ' the characteristic text and the remarks added in the CPT_WQSD and CPT_STRQ branches.
        Dim tqdIndex = -1
        Dim tqdName As String = String.Empty
        Dim aName As String = ""
        GetTQD(curEle, "", tqdCount, tqdIndex, tqdName, aName)

        ' bMs is passed together with the region count, index and name to AddTQDCharacteristic and
        ' AddTQDRemark.
        Dim bMs As Boolean = IsMs(tqdName)

        ' The loop visits these item keys in order and uses each one as the key in both result
        ' collections. Because Collection.Add rejects a duplicate key, a repeated key would throw.
        Dim colCptClass = GetClassnameCount(CurType) '判断当前类型需要计算的种类

        ' Each recognised item adds one entry to each collection. An entry is either a single
        ' CalcResult or a nested Collection of CalcResults keyed by a label; the Case Else branch
        ' adds nothing.
        Dim colResult As New Collection '结果集合
        Dim colDes As New Collection


        ' Copy of the current type used as the lookup key for GetUserDefineRule in every branch
        ' that reads a rule.
        Dim curNum = CurType
        Dim objff = String.Empty

        ' Built once before the loop and shared by every result. The element's characteristic, its
        ' region data, the type's LeanganPlasterCost value and its annotation are appended in that
        ' order.
        Dim nMHCharacteristic As String = ""
        AddCharacteristic(curEle, nMHCharacteristic)
        AddTQDCharacteristic(tqdCount, tqdIndex, bMs, aName, nMHCharacteristic)
        Dim nPer As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()),
                                                            LeanganPlasterCost, m_doc)

        AddCharacteristic(LeanganPlasterCost, nPer, nMHCharacteristic)
        AddAnnotation(curEle, nMHCharacteristic)


        For Each itemAdl As String In colCptClass

            ' Two fresh results are made per item with the same characteristic and remark.
            ' Branches fill one or both, and those with inner loops refill them for each pair and
            ' store a Copy each time.
            Dim res1 As New CalcResult With {
                .characteristic = nMHCharacteristic,
                .remark = GetRemark(curEle, curValue.cptClass, itemAdl)
            }

            Dim res2 As New CalcResult With {
                .characteristic = nMHCharacteristic,
                .remark = GetRemark(curEle, curValue.cptClass, itemAdl)
            }


            '明细表达式收集器
            Dim colDedectionsSymble As New Collection

            '达式与明细表达式
            Select Case itemAdl
                ' Polyline graphics append Str1 and arc graphics append Str2 to both remarks; any
                ' other graphic type gets no suffix.
                Case CPT_SPBZ
                    If TypeOf CurGraphy Is PolyLineBlock Then
                        res1.remark += Str1
                        res2.remark += Str1
                    ElseIf TypeOf CurGraphy Is ArcBlock Then
                        res1.remark += Str2
                        res2.remark += Str2
                    End If

                    ' Without an area object nothing is computed: the two blank results are
                    ' stored, res2 in colResult and res1 in colDes.
                    If objArea Is Nothing Then

                        colResult.Add(res2, itemAdl)
                        colDes.Add(res1, itemAdl)
                    Else
                        '投影到水平面的总长
                        If isQDDERule Then
                            ' GetUserDefineRule fills two formula lists. When it returns True,
                            ' only the first list is evaluated and the same res1 goes into both
                            ' collections. When it returns False, each list drives its own result.
                            ' The same split recurs in the other branches.
                            Dim taoStr As ArrayList = Nothing
                            Dim eStr As ArrayList = Nothing


                            '缺省规则
                            If GetUserDefineRule(curNum, itemAdl, taoStr, eStr) Then
                                CalcStepProjected(objArea, nH, nx, nY, isRec, taoStr, res1, itemAdl)

                                colResult.Add(res1, itemAdl)
                                colDes.Add(res1, itemAdl)
                            Else
                                CalcStepProjected(objArea, nH, nx, nY, isRec, taoStr, res1, itemAdl)
                                CalcStepProjected(objArea, nH, nx, nY, isRec, eStr, res2, itemAdl)

                                colResult.Add(res1, itemAdl)
                                colDes.Add(res2, itemAdl)
                            End If
                        Else
                            ' Built-in rule: no quantity is computed here. res1 passes through
                            ' GetDedectionsCheckContent with the still-empty collector and is
                            ' stored in both collections.
                            GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                            colResult.Add(res1, itemAdl)
                            colDes.Add(res1, itemAdl)

                        End If

                    End If

                ' The rule path fills res1 and res2 through CalcStepProjected, with res2 as a Copy
                ' when the rule returns True. The built-in path leaves both blank. Either way,
                ' GetXsPly then fills the two nested collections from them.
                Case CPT_BFJDSJ
                    Dim colValueOpen As New Collection  '辅助开口
                    Dim colDefaultOpen As New Collection '无洞口时的默认值

                    If isQDDERule Then

                        Dim QDStr As ArrayList = Nothing
                        Dim qdeStr As ArrayList = Nothing
                        '缺省规则
                        If GetUserDefineRule(curNum, itemAdl, QDStr, qdeStr) Then
                            CalcStepProjected(objArea, nH, nx, nY, isRec, QDStr, res1, itemAdl)
                            res2 = res1.Copy
                        Else
                            CalcStepProjected(objArea, nH, nx, nY, isRec, QDStr, res1, itemAdl)
                            CalcStepProjected(objArea, nH, nx, nY, isRec, qdeStr, res2, itemAdl)
                        End If

                    End If

                    '获取构件标准值
                    '先获取扣除部分
                    GetXsPly(itemAdl, res1, res2, colValueOpen, colDefaultOpen, nMHCharacteristic)

                    ' The nested collections go in as single entries, so each item key maps to a
                    ' group of per-label results.
                    colResult.Add(colDefaultOpen, itemAdl)
                    colDes.Add(colValueOpen, itemAdl)

                Case CPT_WQSD
                    ' The region remark is appended before any calculation so that every result
                    ' built in this branch, including cached copies, carries it.
                    AddTQDRemark(tqdCount, tqdIndex, bMs, aName, res1, res2)

                    Dim colValueOpen As New Collection '辅助开口
                    Dim colDefaultOpen As New Collection '无洞口时的默认值

                    If isQDDERule Then

                        Dim QDStr As Collection = Nothing
                        Dim qdeStr As Collection = Nothing

                        ' GetItemAddValue fills both lists as flat pairs: odd positions hold a
                        ' height in mm as text and the following position the label key. Every
                        ' loop below steps by 2 on that layout.
                        GetItemAddValue(CurType, itemAdl, CPT_SBQDAREA, QDStr, qdeStr)

                        Dim qdAddStr As ArrayList = Nothing
                        Dim qdEAddStr As ArrayList = Nothing

                        '处理选定的加项
                        If GetUserDefineRule(curNum, itemAdl, qdAddStr, qdEAddStr) Then
                            ' A cache keyed by height text: a height already computed is copied
                            ' rather than recomputed. Because both list loops in this path share
                            ' it, a height that appears in both lists is computed once with
                            ' qdAddStr's rule and stored under both labels.
                            Dim qdAddRes As Collection = New Collection

                            If QDStr.Count > 0 Then
                                For i = 1 To QDStr.Count Step 2

                                    If qdAddRes.Contains(QDStr(i)) Then
                                        res2 = qdAddRes(QDStr(i)).Copy()

                                        colDefaultOpen.Add(res2.Copy(), QDStr(i + 1))
                                    Else
                                        Dim height = CDbl(QDStr(i))

                                        ' CalcStepVol1 receives the step dimensions, run length
                                        ' and count derived before the loop, together with this
                                        ' pair's height and the first rule list.
                                        CalcStepVol1(height, stepsDepth, riserHeight, geoLen, riserCount, qdAddStr, res2, itemAdl)
                                        colDefaultOpen.Add(res2.Copy(), QDStr(i + 1))
                                        qdAddRes.Add(res2.Copy(), QDStr(i))

                                    End If
                                Next
                            End If

                            If qdeStr.Count > 0 Then
                                For i = 1 To qdeStr.Count Step 2
                                    If qdAddRes.Contains(qdeStr(i)) Then
                                        res1 = qdAddRes(qdeStr(i)).Copy()

                                        colValueOpen.Add(res1.Copy(), qdeStr(i + 1))

                                    Else
                                        Dim height = CDbl(qdeStr(i))

                                        CalcStepVol1(height, stepsDepth, riserHeight, geoLen, riserCount, qdEAddStr, res1, itemAdl)
                                        colValueOpen.Add(res1.Copy(), qdeStr(i + 1))
                                        qdAddRes.Add(res1.Copy(), qdeStr(i))

                                    End If
                                Next
                            End If

                            colResult.Add(colDefaultOpen, itemAdl)
                            colDes.Add(colValueOpen, itemAdl)

                        Else
                            ' Rule returned False: the same pairing loop as above, again using
                            ' qdAddStr for the first list.
                            Dim qdAddRes As Collection = New Collection

                            If QDStr.Count > 0 Then

                                For i = 1 To QDStr.Count Step 2
                                    If qdAddRes.Contains(QDStr(i)) Then
                                        res2 = qdAddRes(QDStr(i)).Copy()
                                        colDefaultOpen.Add(res2.Copy(), QDStr(i + 1))
                                    Else
                                        Dim height = CDbl(QDStr(i))

                                        CalcStepVol1(height, stepsDepth, riserHeight, geoLen, riserCount, qdAddStr, res2, itemAdl)
                                        colDefaultOpen.Add(res2.Copy(), QDStr(i + 1))
                                        qdAddRes.Add(res2.Copy(), QDStr(i))

                                    End If
                                Next
                            End If

                            ' The second list is cached separately from qdAddRes, so a height
                            ' present in both lists is recomputed with qdEAddStr's rule instead of
                            ' reusing the first list's result.
                            Dim colValueRes As New Collection '临时容器
                            If qdeStr.Count > 0 Then

                                For i = 1 To qdeStr.Count Step 2
                                    If colValueRes.Contains(qdeStr(i)) Then
                                        res1 = colValueRes(qdeStr(i)).Copy()
                                        colValueOpen.Add(res1.Copy(), qdeStr(i + 1))
                                    Else
                                        Dim height = CDbl(qdeStr(i))

                                        CalcStepVol1(height, stepsDepth, riserHeight, geoLen, riserCount, qdEAddStr, res1, itemAdl)
                                        colValueOpen.Add(res1.Copy(), qdeStr(i + 1))
                                        colValueRes.Add(res1.Copy(), qdeStr(i))
                                    End If
                                Next


                            End If

                            colResult.Add(colDefaultOpen, itemAdl)
                            colDes.Add(colValueOpen, itemAdl)
                        End If

                    Else

                        ' Built-in path: default heights come from GetQDAddValue for CPT_SBQDAREA,
                        ' falling back to CPT_AREABFJDSJ when that returns nothing or an empty
                        ' list. Alternate heights come from GetItemAddValue.
                        Dim dDefaultAddArea As Double = 0 '默认加项面积

                        Dim qdDefaultAddStr = GetQDAddValue(CurType, itemAdl, CPT_SBQDAREA)
                        If qdDefaultAddStr Is Nothing OrElse qdDefaultAddStr.Count = 0 Then
                            qdDefaultAddStr = GetQDAddValue(CurType, itemAdl, CPT_AREABFJDSJ)
                        End If

                        Dim dDifAddArea As Double = 0

                        Dim qdDifAddStr = GetItemAddValue(CurType, itemAdl, CPT_SBQDAREA)

                        Dim defaultExcludeRule = GetUserDefineRule(curNum, itemAdl)

                        Dim colPole1 As Collection = Nothing
                        Dim colPole2 As Collection = Nothing
                        Dim colPole1Area As Collection = Nothing
                        Dim colPole2Area As Collection = Nothing
                        Dim apoleRes As Collection = Nothing
                        Dim twallAres As Collection = Nothing
                        Dim qwallAres As Collection = Nothing
                        Dim twqRes As Collection = Nothing
                        Dim rampRes As Collection = Nothing

                        ' Each exclusion key present selects one neighbour set. The two column
                        ' keys K and Q are merged first, and that result is merged with the D set
                        ' into apoleRes. The wall keys are merged into twqRes, and the ramp key
                        ' selects colRampway. With no rule, every set stays Nothing.
                        If Not defaultExcludeRule Is Nothing AndAlso defaultExcludeRule.Count > 0 Then
                            If defaultExcludeRule.Contains(CONST_PoleK) Then colPole1 = colKPole
                            If defaultExcludeRule.Contains(CONST_PoleQ) Then colPole2 = colQPole
                            If defaultExcludeRule.Contains(CONST_PoleD) Then colPole2Area = colGPole


                            AddTwoCollection(colPole1,
                                     colPole2, colPole1Area)
                            AddTwoCollection(colPole1Area,
                                             colPole2Area, apoleRes)

                            If defaultExcludeRule.Contains(CONST_WallT) Then twallAres = colTWall
                            If defaultExcludeRule.Contains(CONST_WallQ) Then qwallAres = colQWall
                            AddTwoCollection(twallAres, qwallAres,
                                             twqRes)

                            If defaultExcludeRule.Contains(CONST_Ramp) Then rampRes = colRampway
                        End If

                        ' Slab edges use Revit's computed volume: cubic feet times 0.3048³ gives
                        ' m³. Example: 10 ft³ × 0.0283168 ≈ 0.283 m³. Both results get the same
                        ' value, and nothing is deducted.
                        If TypeOf (curEle) Is SlabEdge Then
                            Dim nValue1 = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble() *
                                    0.3048 * 0.3048 * 0.3048
                            res1.formula = CTDbl(nValue1)
                            res1.result = nValue1

                            res2.formula = CTDbl(nValue1)
                            res2.result = nValue1

                            GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                            colResult.Add(res2, itemAdl)
                            colDes.Add(res1, itemAdl)


                        Else

                            ' One volume is computed per default pair. GetStepSolid is called with
                            ' this pair's height, and the resulting solid goes to
                            ' GetStepIntersectVolume. That call fills dAddPole and dAddPoleExCel,
                            ' which are divided by 10⁹ as mm³ before being subtracted.
                            If qdDefaultAddStr.Count > 0 Then

                                For i = 1 To qdDefaultAddStr.Count Step 2

                                    '第1步: 获取 全部加的(槽钢, 高度, 墙裙高度)
                                    dDefaultAddArea = CDbl(qdDefaultAddStr(i))

                                    ' Cleared at the start of each pair so a value from the
                                    ' previous pair cannot survive into this one.
                                    res1.formula = ""
                                    res1.result = 0

                                    '第2步: 获取相交的构件, 避免重复的算相交
                                    Dim dAddPole As Double = 0
                                    Dim dAddPoleExCel As Double = 0

                                    Dim addRampwayAreaSolid = GetStepSolid(curEle, dDefaultAddArea)
                                    '第3步: 获取相交的构件 并排除重复的算相交 
                                    GetStepIntersectVolume(curEle, addRampwayAreaSolid,
                                                     apoleRes, rampRes, dAddPole, dAddPoleExCel, itemAdl, colDedectionsSymble)

                                    ' The formula text shows the inputs in metres and the overlap
                                    ' volumes divided by 10⁹. The numeric result below is computed
                                    ' separately from this text, so a change to one must be
                                    ' mirrored in the other.
                                    res1.formula = CTDbl(stepsDepth / 1000) & "+" & CTDbl(riserHeight / 1000) &
                                                   sidt & CTDbl(geoLen / 1000) &
                                                   sidt & CStr(riserCount) &
                                                   sidt & CTDbl(stepsDepth / 1000) &
                                                   "+" & CTDbl(stepsDepth / 1000) &
                                                   nullteststr_h & CTDbl(riserHeight / 1000) &
                                                   "+" & CTDbl(riserHeight / 1000) &
                                                   ")" & "*" & nullteststr_h & CStr(riserCount) &
                                                   sidt & CTDbl(geoLen / 1000) &
                                                   sidt & CTDbl(dDefaultAddArea / 1000) &
                                                   sidt & CTDbl(dAddPole / 1000 / 1000 / 1000) &
                                                   sidt & CTDbl(dAddPoleExCel / 1000 / 1000 / 1000)
                                    ' Volume in m³: the triangular step sections (d·h/2 per step)
                                    ' times run length and count, plus the sloped strip
                                    ' √(d²+h²)·count·length times the added height, minus the
                                    ' overlaps. Example: d = 300, h = 150, length 1200, 10 steps,
                                    ' height 100 gives 0.27 + 0.4025 ≈ 0.6725 m³ before
                                    ' deductions.
                                    res1.result = stepsDepth * riserHeight / 2 / 1000 / 1000 * geoLen / 1000 * riserCount +
                                            Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 +
                                                      riserHeight / 1000 * riserHeight / 1000) *
                                            riserCount * geoLen / 1000 * dDefaultAddArea / 1000 -
                                            (dAddPole + dAddPoleExCel) / 1000 / 1000 / 1000
                                    ' A zero or negative volume, for example when deductions
                                    ' exceed the gross amount, is stored as an empty formula with
                                    ' result 0.
                                    If res1.result <= 0 Then
                                        res1.formula = ""
                                        res1.result = 0
                                    End If

                                    GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                                    ' res1 is refilled on the next pair, so the entry stored under
                                    ' this pair's label is the one returned by Copy.
                                    colValueOpen.Add(res1.Copy(), qdDefaultAddStr(i + 1))


                                Next
                            End If


                            ' Alternate heights use the same formula but go into res2 and
                            ' colDefaultOpen, which becomes the colResult entry. The default
                            ' heights above went into colValueOpen, the colDes entry.
                            If qdDifAddStr.Count > 0 Then
                                For i = 1 To qdDifAddStr.Count Step 2

                                    dDifAddArea = CDbl(qdDifAddStr(i))

                                    res2.formula = ""
                                    res2.result = 0

                                    '第2步: 获取相交的构件, 避免重复的算相交
                                    Dim dAddPole As Double = 0
                                    Dim dAddPoleExCel As Double = 0

                                    ' A separate solid is built for each alternate height, so its
                                    ' overlaps are measured against that height's geometry rather
                                    ' than the default one.
                                    Dim dDifAddSolid = GetStepSolid(curEle, dDifAddArea)
                                    '第3步: 获取相交的构件 并排除重复的算相交 
                                    GetStepIntersectVolume(curEle, dDifAddSolid, apoleRes,
                                                           rampRes, dAddPole, dAddPoleExCel, itemAdl, colDedectionsSymble)

                                    res2.formula = CTDbl(stepsDepth / 1000) & "+" & CTDbl(riserHeight / 1000) &
                                                   sidt & CTDbl(geoLen / 1000) &
                                                   sidt & CStr(riserCount) &
                                                   sidt & CTDbl(stepsDepth / 1000) &
                                                   "+" & CTDbl(stepsDepth / 1000) &
                                                   nullteststr_h & CTDbl(riserHeight / 1000) &
                                                   "+" & CTDbl(riserHeight / 1000) &
                                                   ")" & "*" & nullteststr_h & CStr(riserCount) &
                                                   sidt & CTDbl(geoLen / 1000) &
                                                   sidt & CTDbl(dDifAddArea / 1000) &
                                                   sidt & CTDbl(dAddPole / 1000 / 1000 / 1000) &
                                                   sidt & CTDbl(dAddPoleExCel / 1000 / 1000 / 1000)
                                    ' Same volume expression as the default loop, with dDifAddArea
                                    ' as the added height. Example: with the values used above and
                                    ' a height of 200, the sloped term doubles to ≈ 0.805, giving
                                    ' ≈ 1.075 m³ before deductions.
                                    res2.result = stepsDepth * riserHeight / 2 / 1000 / 1000 * geoLen / 1000 * riserCount +
                                            Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 +
                                                      riserHeight / 1000 * riserHeight / 1000) *
                                            riserCount * geoLen / 1000 * dDifAddArea / 1000 -
                                            (dAddPole + dAddPoleExCel) / 1000 / 1000 / 1000
                                    If res2.result <= 0 Then
                                        res2.formula = ""
                                        res2.result = 0
                                    End If

                                    GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res2)
                                    colDefaultOpen.Add(res2.Copy(), qdDifAddStr(i + 1))

                                Next

                            End If


                            colResult.Add(colDefaultOpen, itemAdl)
                            colDes.Add(colValueOpen, itemAdl)

                        End If

                    End If

                Case CPT_STRQ

                    AddTQDRemark(tqdCount, tqdIndex, bMs, aName, res1, res2)

                    ' Rule path: CalcStepVol2 works from the side area and geoLen, following the
                    ' True/False list split; Continue For skips the built-in code below.
                    If isQDDERule Then

                        Dim QDStr As ArrayList = Nothing
                        Dim qdeStr As ArrayList = Nothing

                        '缺省规则
                        If GetUserDefineRule(curNum, itemAdl, QDStr, qdeStr) Then
                            CalcStepVol2(nLSidArea, geoLen, QDStr, res1, itemAdl)
                            colResult.Add(res1, itemAdl)
                            colDes.Add(res1, itemAdl)
                        Else
                            CalcStepVol2(nLSidArea, geoLen, QDStr, res1, itemAdl)
                            CalcStepVol2(nLSidArea, geoLen, qdeStr, res2, itemAdl)

                            colResult.Add(res1, itemAdl)
                            colDes.Add(res2, itemAdl)

                        End If
                        Continue For
                    End If

                    ' Built-in path: neighbour sets are chosen by the exclusion keys exactly as in
                    ' CPT_WQSD.
                    Dim defaultExcludeRule = GetUserDefineRule(curNum, itemAdl)

                    Dim colPole1 As Collection = Nothing
                    Dim colPole2 As Collection = Nothing
                    Dim colPole1Area As Collection = Nothing
                    Dim colPole2Area As Collection = Nothing
                    Dim apoleRes As Collection = Nothing
                    Dim twallAres As Collection = Nothing
                    Dim qwallAres As Collection = Nothing
                    Dim twqRes As Collection = Nothing
                    Dim rampRes As Collection = Nothing

                    If Not defaultExcludeRule Is Nothing AndAlso defaultExcludeRule.Count > 0 Then
                        If defaultExcludeRule.Contains(CONST_PoleK) Then colPole1 = colKPole
                        If defaultExcludeRule.Contains(CONST_PoleQ) Then colPole2 = colQPole
                        If defaultExcludeRule.Contains(CONST_PoleD) Then colPole2Area = colGPole


                        AddTwoCollection(colPole1,
                                         colPole2, colPole1Area)
                        AddTwoCollection(colPole1Area,
                                         colPole2Area, apoleRes)

                        If defaultExcludeRule.Contains(CONST_WallT) Then twallAres = colTWall
                        If defaultExcludeRule.Contains(CONST_WallQ) Then qwallAres = colQWall
                        AddTwoCollection(twallAres, qwallAres,
                                         twqRes)

                        If defaultExcludeRule.Contains(CONST_Ramp) Then rampRes = colRampway
                    End If

                    Dim dAddPole As Double = 0 '计算 全部立柱的差值面积
                    Dim dAddPoleExCel As Double = 0

                    ' Overlap solid: the fine-detail solids are unioned. If there are none, or the
                    ' union yields Nothing, a single medium-detail solid is taken instead.
                    Dim apoleSolid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
                    Dim upSolid As Solid = Nothing

                    If Not apoleSolid Is Nothing AndAlso apoleSolid.Length > 0 Then upSolid = Intersect.GetUnionSolid(apoleSolid)

                    If upSolid Is Nothing Then

                        upSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
                    End If

                    '第2步: 获取相交的构件 
                    GetStepIntersectVolume(curEle, upSolid, apoleRes, rampRes,
                                           dAddPole, dAddPoleExCel, itemAdl, colDedectionsSymble)

                    ' Slab edges subtract the overlap volumes, treated as mm³ and divided by 10⁹,
                    ' from the computed volume converted to m³.
                    If TypeOf (curEle) Is SlabEdge Then
                        Dim nValue1 = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble() *
                                0.3048 * 0.3048 * 0.3048
                        res1.formula = CTDbl(nValue1) &
                                   sidt & CTDbl(dAddPole / 1000 / 1000 / 1000) &
                                   sidt & CTDbl(dAddPoleExCel / 1000 / 1000 / 1000)
                        res1.result = nValue1 - (dAddPole + dAddPoleExCel) / 1000 / 1000 / 1000
                        GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                        colResult.Add(res1, itemAdl)
                        colDes.Add(res1, itemAdl)
                    Else

                        res1.formula = CommandNotCheckedMember &
                                       CTDbl(nLSidArea / 1000 / 1000) & sidt &
                                       CTDbl(geoLen / 1000) & sidt &
                                       CTDbl(dAddPole / 1000 / 1000 / 1000) &
                                       sidt &
                                       CTDbl(dAddPoleExCel / 1000 / 1000 / 1000)

                        ' Side area in mm² times geoLen in mm gives mm³, minus the overlaps,
                        ' divided once by 10⁹. Example: 895 820 mm² × 1200 mm ≈ 1.075·10⁹ mm³,
                        ' which is 1.075 m³ before deductions.
                        res1.result = (nLSidArea * geoLen - dAddPole - dAddPoleExCel) / 1000 / 1000 / 1000
                        GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                        colResult.Add(res1, itemAdl)
                        colDes.Add(res1, itemAdl)
                    End If

                ' Computed exactly like CPT_STRQ but without the region remark: the rule path uses
                ' CalcStepVol2, and the built-in path uses side area times length less the solid
                ' overlaps.
                Case CPT_TJC

                    If isQDDERule Then

                        Dim QDStr As ArrayList = Nothing
                        Dim qdeStr As ArrayList = Nothing

                        '缺省规则
                        If GetUserDefineRule(curNum, itemAdl, QDStr, qdeStr) Then
                            CalcStepVol2(nLSidArea, geoLen, QDStr, res1, itemAdl)
                            colResult.Add(res1, itemAdl)
                            colDes.Add(res1, itemAdl)
                        Else
                            CalcStepVol2(nLSidArea, geoLen, QDStr, res1, itemAdl)
                            CalcStepVol2(nLSidArea, geoLen, qdeStr, res2, itemAdl)

                            colResult.Add(res1, itemAdl)
                            colDes.Add(res2, itemAdl)

                        End If
                        Continue For
                    End If

                    Dim defaultExcludeRule = GetUserDefineRule(curNum, itemAdl)

                    Dim colPole1 As Collection = Nothing
                    Dim colPole2 As Collection = Nothing
                    Dim colPole1Area As Collection = Nothing
                    Dim colPole2Area As Collection = Nothing
                    Dim apoleRes As Collection = Nothing
                    Dim twallAres As Collection = Nothing
                    Dim qwallAres As Collection = Nothing
                    Dim twqRes As Collection = Nothing
                    Dim rampRes As Collection = Nothing

                    If Not defaultExcludeRule Is Nothing AndAlso defaultExcludeRule.Count > 0 Then
                        If defaultExcludeRule.Contains(CONST_PoleK) Then colPole1 = colKPole
                        If defaultExcludeRule.Contains(CONST_PoleQ) Then colPole2 = colQPole
                        If defaultExcludeRule.Contains(CONST_PoleD) Then colPole2Area = colGPole


                        AddTwoCollection(colPole1,
                                         colPole2, colPole1Area)
                        AddTwoCollection(colPole1Area,
                                         colPole2Area, apoleRes)

                        If defaultExcludeRule.Contains(CONST_WallT) Then twallAres = colTWall
                        If defaultExcludeRule.Contains(CONST_WallQ) Then qwallAres = colQWall
                        AddTwoCollection(twallAres, qwallAres,
                                         twqRes)

                        If defaultExcludeRule.Contains(CONST_Ramp) Then rampRes = colRampway
                    End If


                    Dim dAddPole As Double = 0 '计算 全部立柱的差值面积
                    Dim dAddPoleExCel As Double = 0

                    ' Same solid fallback as in CPT_STRQ: a fine-detail union first, then a
                    ' medium-detail solid when the union is Nothing.
                    Dim apoleSolid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
                    Dim upSolid As Solid = Nothing

                    If Not apoleSolid Is Nothing AndAlso apoleSolid.Length > 0 Then upSolid = Intersect.GetUnionSolid(apoleSolid)

                    If upSolid Is Nothing Then

                        upSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
                    End If

                    '第2步: 获取相交的构件 
                    GetStepIntersectVolume(curEle, upSolid, apoleRes, rampRes,
                                           dAddPole, dAddPoleExCel, itemAdl, colDedectionsSymble)

                    If TypeOf (curEle) Is SlabEdge Then
                        Dim nValue1 = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble() *
                                0.3048 * 0.3048 * 0.3048
                        res1.formula = CTDbl(nValue1) &
                                       sidt & CTDbl(dAddPole / 1000 / 1000 / 1000) &
                                       sidt & CTDbl(dAddPoleExCel / 1000 / 1000 / 1000)
                        res1.result = nValue1 - (dAddPole + dAddPoleExCel) / 1000 / 1000 / 1000
                        GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                        colResult.Add(res1, itemAdl)
                        colDes.Add(res1, itemAdl)
                    Else

                        res1.formula = CommandNotCheckedMember &
                                       CTDbl(nLSidArea / 1000 / 1000) & sidt &
                                       CTDbl(geoLen / 1000) &
                                       sidt & CTDbl(dAddPole / 1000 / 1000 / 1000) &
                                       sidt &
                                       CTDbl(dAddPoleExCel / 1000 / 1000 / 1000)
                        ' Side area times run length in mm³, less both overlap volumes, scaled to
                        ' m³ in one division.
                        res1.result = (nLSidArea * geoLen - dAddPole - dAddPoleExCel) / 1000 / 1000 / 1000
                        GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                        colResult.Add(res1, itemAdl)
                        colDes.Add(res1, itemAdl)
                    End If

                Case CPT_YLQHZ
                    If isQDDERule Then

                        Dim QDStr As ArrayList = Nothing
                        Dim qdeStr As ArrayList = Nothing

                        '缺省规则
                        If GetUserDefineRule(curNum, itemAdl, QDStr, qdeStr) Then
                            ' Rule path: CalcStepExpandedArea receives nH, nx, the step
                            ' dimensions, geoLen, the count and isRec, so it can make the same
                            ' rectangle/non-rectangle choice as the built-in code.
                            CalcStepExpandedArea(nH, nx, stepsDepth, riserHeight, geoLen, riserCount,
                                                 isRec, QDStr, res1, itemAdl)
                            colResult.Add(res1, itemAdl)
                            colDes.Add(res1, itemAdl)
                        Else
                            CalcStepExpandedArea(nH, nx, stepsDepth, riserHeight, geoLen, riserCount,
                                                 isRec, QDStr, res1, itemAdl)

                            CalcStepExpandedArea(nH, nx, stepsDepth, riserHeight, geoLen, riserCount,
                                                 isRec, qdeStr, res2, itemAdl)

                            colResult.Add(res1, itemAdl)
                            colDes.Add(res2, itemAdl)
                        End If
                        Continue For
                    End If

                    ' Only column and ramp sets are gathered for this item; the wall exclusion
                    ' keys are not read here.
                    Dim defaultExcludeRule = GetUserDefineRule(curNum, itemAdl)

                    Dim colPole1 As Collection = Nothing
                    Dim colPole2 As Collection = Nothing
                    Dim colPole1Area As Collection = Nothing
                    Dim colPole2Area As Collection = Nothing
                    Dim apoleRes As Collection = Nothing
                    Dim rampRes As Collection = Nothing

                    If Not defaultExcludeRule Is Nothing AndAlso defaultExcludeRule.Count > 0 Then
                        If defaultExcludeRule.Contains(CONST_PoleK) Then colPole1 = colKPole
                        If defaultExcludeRule.Contains(CONST_PoleQ) Then colPole2 = colQPole
                        If defaultExcludeRule.Contains(CONST_PoleD) Then colPole2Area = colGPole


                        AddTwoCollection(colPole1,
                                         colPole2, colPole1Area)
                        AddTwoCollection(colPole1Area,
                                         colPole2Area, apoleRes)

                        If defaultExcludeRule.Contains(CONST_Ramp) Then rampRes = colRampway
                    End If

                    Dim colHoleArea As New Collection

                    ' GetOpenArea fills colHoleArea. GetStepIntersectArea then fills areaFloor and
                    ' dHoleArea from it, and both are subtracted as m² without further scaling.
                    GetOpenArea(curEle, colHoleArea)

                    Dim dHoleArea As Double = 0
                    areaFloor = 0

                    '获取剔除的面积
                    GetStepIntersectArea(curEle, colHoleArea, apoleRes,
                                     rampRes, areaFloor, dHoleArea, itemAdl, colDedectionsSymble)

                    ' Slab edges store the two blank results and skip the rest of this item.
                    If TypeOf (curEle) Is SlabEdge Then
                        colResult.Add(res2, itemAdl)
                        colDes.Add(res1, itemAdl)

                        Continue For
                    Else

                        If isRec Then
                            res1.formula = "(" & CTDbl(stepsDepth / 1000) &
                                           "+" & CTDbl(riserHeight / 1000) &
                                           ")" & "*" & nullteststr_h & CTDbl(riserCount) &
                                           sidt & CTDbl(geoLen / 1000) &
                                           sidt & CTDbl(areaFloor) &
                                           sidt & CTDbl(dHoleArea)

                            ' Rectangle case: each step contributes tread plus riser across
                            ' the step length geoLen. Example: (300 + 150)·10·1200 / 10⁶ = 5.4 m², then
                            ' the m² deductions are subtracted.
                            res1.result = (stepsDepth + riserHeight) * riserCount * geoLen / 1000 / 1000 - (areaFloor + dHoleArea)
                        Else
                            ' Not a rectangle: nH in mm² becomes the base area in m². Stairs add
                            ' riser faces as height·count·length; other elements add the riser
                            ' area from GetRisersArea. Example: h = 150, 10 steps, length 1200
                            ' adds 150·10·1200/10⁶ = 1.8 m².
                            res1.formula = BaseCalcClass.fsh &
                                           CTDbl(nH / 1000 / 1000)
                            res1.result = nH / 1000 / 1000
                            '台阶所需的特殊处理
                            If TypeOf curEle Is Stairs Then
                                res1.formula += "+" & CTDbl(riserHeight / 1000) &
                                                sidt & CTDbl(riserCount) &
                                                sidt & CTDbl(geoLen / 1000)
                                res1.result += riserHeight * riserCount * geoLen / 1000 / 1000
                            Else
                                Dim tempObj As Element = curEle
                                Dim colRiser As Collection = Nothing
                                Dim riserHAreaObj = GetRisersArea(tempObj, colRiser)

                                res1.formula += BaseCalcClass.fh &
                                                CTDbl(riserHAreaObj / 1000 / 1000)
                                res1.result += riserHAreaObj / 1000 / 1000

                            End If

                            ' The prefix goes in front of the text built so far, and both
                            ' deduction terms are appended at the end, matching the subtraction on
                            ' the result.
                            res1.formula = CommandNotCheckedMember & res1.formula &
                                           sidt & CTDbl(areaFloor) &
                                           sidt & CTDbl(dHoleArea)

                            res1.result -= (areaFloor + dHoleArea)
                        End If

                        ' Here the check receives colHoleArea instead of the element, unlike most
                        ' other branches.
                        GetDedectionsCheckContent(colHoleArea, colDedectionsSymble, CurType, itemAdl, res1)
                        colResult.Add(res1, itemAdl)
                        colDes.Add(res1, itemAdl)

                    End If

                Case CPT_CJENAREA

                    If isQDDERule Then

                        Dim QDStr As ArrayList = Nothing
                        Dim qdeStr As ArrayList = Nothing

                        '缺省规则
                        If GetUserDefineRule(curNum, itemAdl, QDStr, qdeStr) Then
                            ' Rule path: CalcStepArea works from the side area, riser height, run
                            ' length, count and isRec.
                            CalcStepArea(nLSidArea, riserHeight, geoLen, riserCount, isRec, QDStr, res1, itemAdl)
                            colResult.Add(res1, itemAdl)
                            colDes.Add(res1, itemAdl)
                        Else
                            CalcStepArea(nLSidArea, riserHeight, geoLen, riserCount, isRec, QDStr, res1, itemAdl)
                            CalcStepArea(nLSidArea, riserHeight, geoLen, riserCount, isRec, qdeStr, res2, itemAdl)

                            colResult.Add(res1, itemAdl)
                            colDes.Add(res2, itemAdl)

                        End If
                        Continue For
                    End If

                    Dim defaultExcludeRule = GetUserDefineRule(curNum, itemAdl)

                    Dim colPole1 As Collection = Nothing
                    Dim colPole2 As Collection = Nothing
                    Dim colPole1Area As Collection = Nothing
                    Dim colPole2Area As Collection = Nothing
                    Dim apoleRes As Collection = Nothing
                    Dim twallAres As Collection = Nothing
                    Dim qwallAres As Collection = Nothing
                    Dim twqRes As Collection = Nothing
                    ' rampRes has no initializer in this branch, but it is only read inside the
                    ' block that may assign it or by nothing else below.
                    Dim rampRes As Collection

                    If Not defaultExcludeRule Is Nothing AndAlso defaultExcludeRule.Count > 0 Then
                        If defaultExcludeRule.Contains(CONST_PoleK) Then colPole1 = colKPole
                        If defaultExcludeRule.Contains(CONST_PoleQ) Then colPole2 = colQPole
                        If defaultExcludeRule.Contains(CONST_PoleD) Then colPole2Area = colGPole


                        AddTwoCollection(colPole1,
                                         colPole2, colPole1Area)
                        AddTwoCollection(colPole1Area,
                                         colPole2Area, apoleRes)

                        If defaultExcludeRule.Contains(CONST_WallT) Then twallAres = colTWall
                        If defaultExcludeRule.Contains(CONST_WallQ) Then qwallAres = colQWall
                        AddTwoCollection(twallAres, qwallAres,
                                         twqRes)

                        If defaultExcludeRule.Contains(CONST_Ramp) Then rampRes = colRampway
                    End If

                    '第2步: 获取相交的构件 
                    Dim colAha As New Collection

                    ' GetTemplateArea returns the template area in mm² and fills colAha.
                    ' GetIntersectPoleArea then gives the overlap with the selected columns, also
                    ' in mm², which overwrites areaFloor.
                    Dim templateArea = GetTemplateArea(curEle, colAha)

                    areaFloor = GetIntersectPoleArea(curEle, colAha, apoleRes)

                    ' Slab edges use the template area less the column overlap. Example: 2 000 000
                    ' − 500 000 mm² gives 1.5 m².
                    If TypeOf (curEle) Is SlabEdge Then
                        res1.formula = CTDbl(templateArea / 1000 / 1000) & sidtds & CTDbl(areaFloor / 1000 / 1000)
                        res1.result = (templateArea - areaFloor) / 1000 / 1000
                        GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                        colResult.Add(res1, itemAdl)
                        colDes.Add(res1, itemAdl)
                        Continue For
                    End If

                    ' Rectangles and stairs: two side faces plus riser faces h·count·length, minus
                    ' column overlap, in m². Example: 895 820·2 + 150·10·1200 = 3 591 640 mm²,
                    ' about 3.59 m² with no overlap.
                    If isRec OrElse TypeOf curEle Is Stairs Then
                        res1.formula = CommandNotCheckedMember & CTDbl(nLSidArea / 1000 / 1000) & sidtds &
                                  CTDbl(riserHeight / 1000) &
                                  sidt & CTDbl(riserCount) &
                                  sidt & CTDbl(geoLen / 1000) &
                                  sidtds & CTDbl(areaFloor / 1000 / 1000)
                        res1.result = (nLSidArea * 2 + riserHeight * riserCount * geoLen - areaFloor) / 1000 / 1000
                    Else

                        ' Other shapes take the riser area from GetRisersArea instead of
                        ' height·count·length; the side faces and overlap are handled as in the
                        ' rectangle case.
                        Dim tempObj As Element = curEle
                        Dim colRiser As Collection = Nothing
                        Dim riserHAreaObj = GetRisersArea(tempObj, colRiser)

                        res1.formula = CommandNotCheckedMember & CTDbl(nLSidArea / 1000 / 1000) &
                                       BaseCalcClass.fsh &
                                       CTDbl(riserHAreaObj / 1000 / 1000) &
                                       sidtds & CTDbl(areaFloor / 1000 / 1000)

                        res1.result += (nLSidArea * 2 + riserHAreaObj - areaFloor) / 1000 / 1000
                    End If

                    GetDedectionsCheckContent(colAha, colDedectionsSymble, CurType, itemAdl, res1)
                    colResult.Add(res1, itemAdl)
                    colDes.Add(res1, itemAdl)

                Case CPT_SLQBF
                    ' Slab edges store the blank results and skip this item.
                    If TypeOf (curEle) Is SlabEdge Then
                        colResult.Add(res2, itemAdl)
                        colDes.Add(res1, itemAdl)

                        Continue For
                    End If

                    Dim colValueOpen As New Collection '辅助开口
                    Dim colDefaultOpen As New Collection '无洞口时的默认值

                    If isQDDERule Then

                        Dim qdaddStr As Collection = Nothing
                        Dim qdeaddStr As Collection = Nothing


                        ' Heights for this item come from the CPT_HZGD pairs. Both list loops in
                        ' the rule path share qdAddRes, so a height listed in both is computed
                        ' once and stored under both labels.
                        GetItemAddValue(CurType, itemAdl, CPT_HZGD, qdaddStr, qdeaddStr)


                        '处理用户选定的的加项
                        Dim qdAddRes As Collection = New Collection


                        ''计算顶部面积
                        If qdaddStr.Count > 0 Then
                            For i = 1 To qdaddStr.Count Step 2

                                If qdAddRes.Contains(qdaddStr(i)) Then
                                    res2 = qdAddRes(qdaddStr(i)).Copy()
                                    colDefaultOpen.Add(res2.Copy(), qdaddStr(i + 1))
                                Else
                                    Dim height = CDbl(qdaddStr(i))

                                    res2.formula = "(" & CTDbl(stepsDepth / 1000) &
                                                   "+" & CTDbl(stepsDepth / 1000) &
                                                   nullteststr_h & CTDbl(riserHeight / 1000) &
                                                   "+" & CTDbl(riserHeight / 1000) &
                                                   ")" & "*" & nullteststr_h & CStr(riserCount) &
                                                   sidt & CTDbl(geoLen / 1000) &
                                                   nullteststr_ck & CTDbl(height / 1000)

                                    ' √(d²+h²) is one step's sloped length; times count, run
                                    ' length and added height gives three length factors, so the
                                    ' result is in m³. Example: d = 300, h = 150, 10 steps, length
                                    ' 1200, height 100 gives 0.3354·10·1.2·0.1 ≈ 0.402.
                                    res2.result = Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 + riserHeight / 1000 * riserHeight / 1000) *
                                                 riserCount * geoLen / 1000 *
                                                 height / 1000
                                    ' Non-positive products, such as a zero height, are stored
                                    ' blank with result 0.
                                    If res2.result <= 0 Then
                                        res2.formula = ""
                                        res2.result = 0
                                    End If

                                    GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res2)
                                    colDefaultOpen.Add(res2.Copy(), qdaddStr(i + 1))
                                    qdAddRes.Add(res2.Copy(), qdaddStr(i))
                                End If
                            Next
                        End If


                        If qdeaddStr.Count > 0 Then
                            For i = 1 To qdeaddStr.Count Step 2

                                If qdAddRes.Contains(qdeaddStr(i)) Then
                                    res1 = qdAddRes(qdeaddStr(i)).Copy()
                                    colValueOpen.Add(res1.Copy(), qdeaddStr(i + 1))
                                Else
                                    Dim height = CDbl(qdeaddStr(i))

                                    res1.formula = "(" & CTDbl(stepsDepth / 1000) &
                                                   "+" & CTDbl(stepsDepth / 1000) &
                                                   nullteststr_h & CTDbl(riserHeight / 1000) &
                                                   "+" & CTDbl(riserHeight / 1000) &
                                                   ")" & "*" & nullteststr_h & CStr(riserCount) &
                                                   sidt & CTDbl(geoLen / 1000) &
                                                   nullteststr_ck & CTDbl(height / 1000)

                                    res1.result = Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 + riserHeight / 1000 * riserHeight / 1000) *
                                                  riserCount * geoLen / 1000 *
                                                  height / 1000

                                    If res1.result <= 0 Then
                                        res1.formula = ""
                                        res1.result = 0
                                    End If
                                    GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                                    colValueOpen.Add(res1.Copy(), qdeaddStr(i + 1))
                                    qdAddRes.Add(res1.Copy(), qdeaddStr(i))
                                End If
                            Next
                        End If
                        colResult.Add(colDefaultOpen, itemAdl)
                        colDes.Add(colValueOpen, itemAdl)

                    Else
                        '计算默认加高的面积
                        Dim defaultAddHeight As Double = 0
                        ' Built-in path: default heights from GetQDAddValue fill res1 and
                        ' colValueOpen, and alternate heights from GetItemAddValue fill res2 and
                        ' colDefaultOpen. This item computes no overlap deduction.
                        Dim defaultAddHeightStr = GetQDAddValue(CurType, itemAdl, CPT_HZGD)

                        Dim dDefaultAddArea As Double = 0

                        Dim difAddheightStr = GetItemAddValue(CurType, itemAdl, CPT_HZGD)


                        If defaultAddHeightStr.Count > 0 Then
                            For i = 1 To defaultAddHeightStr.Count Step 2
                                defaultAddHeight = CDbl(defaultAddHeightStr(i))

                                res1.formula = ""
                                res1.result = 0

                                res1.formula = "(" & CTDbl(stepsDepth / 1000) &
                                               "+" & CTDbl(stepsDepth / 1000) &
                                               nullteststr_h & CTDbl(riserHeight / 1000) &
                                               "+" & CTDbl(riserHeight / 1000) &
                                               ")" & "*" & nullteststr_h & CStr(riserCount) &
                                               sidt & CTDbl(geoLen / 1000) &
                                               nullteststr_ck & CTDbl(defaultAddHeight / 1000)

                                ' Same sloped-strip product as the rule path, using the default
                                ' height.
                                res1.result = Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 +
                                    riserHeight / 1000 * riserHeight / 1000) * riserCount * geoLen / 1000 *
                                    defaultAddHeight / 1000

                                If res1.result <= 0 Then
                                    res1.formula = ""
                                    res1.result = 0
                                End If
                                GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                                colValueOpen.Add(res1.Copy(), defaultAddHeightStr(i + 1))

                            Next
                        End If


                        If difAddheightStr.Count > 0 Then
                            For i = 1 To difAddheightStr.Count Step 2

                                dDefaultAddArea = CDbl(difAddheightStr(i))

                                res2.formula = ""
                                res2.result = 0

                                res2.formula = "(" & CTDbl(stepsDepth / 1000) &
                                               "+" & CTDbl(stepsDepth / 1000) &
                                               nullteststr_h & CTDbl(riserHeight / 1000) &
                                               "+" & CTDbl(riserHeight / 1000) &
                                               ")" & "*" & nullteststr_h & CStr(riserCount) &
                                               sidt & CTDbl(geoLen / 1000) &
                                               nullteststr_ck & CTDbl(dDefaultAddArea / 1000)

                                ' Same product with the alternate height. Example: height 200 with
                                ' the step values above gives ≈ 0.805.
                                res2.result = Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 +
                                        riserHeight / 1000 * riserHeight / 1000) * riserCount *
                                    geoLen / 1000 * dDefaultAddArea / 1000

                                If res2.result <= 0 Then
                                    res2.formula = ""
                                    res2.result = 0
                                End If

                                GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res2)
                                colDefaultOpen.Add(res2.Copy(), difAddheightStr(i + 1))

                            Next
                        End If

                        colResult.Add(colDefaultOpen, itemAdl)
                        colDes.Add(colValueOpen, itemAdl)


                    End If

                Case CPT_DBSH

                    Dim colValueOpen As New Collection '辅助开口
                    Dim colDefaultOpen As New Collection '无洞口时的默认值

                    ' Slab edges pass res1 through the deduction check and store it in both
                    ' collections without computing anything.
                    If TypeOf (curEle) Is SlabEdge Then
                        GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                        colResult.Add(res1, itemAdl)
                        colDes.Add(res1, itemAdl)
                        Continue For
                    End If

                    If isQDDERule Then
                        Dim qdAddStr As Collection = Nothing
                        Dim qdeAddStr As Collection = Nothing


                        ' The CPT_HZGD pairs are read again here, but this item's formula differs
                        ' from CPT_SLQBF.
                        GetItemAddValue(CurType, itemAdl, CPT_HZGD, qdAddStr, qdeAddStr)

                        Dim qdAddRes As New Collection

                        If qdAddStr.Count > 0 Then
                            For i = 1 To qdAddStr.Count Step 2

                                If qdAddRes.Contains(qdAddStr(i)) Then
                                    res2 = qdAddRes(qdAddStr(i)).Copy()
                                    colDefaultOpen.Add(res2.Copy(), qdAddStr(i + 1))
                                Else
                                    Dim nPerArea = CDbl(qdAddStr(i))

                                    '计算立面
                                    If nPerArea <> 0 Then
                                        res2.formula = "(" & CTDbl(stepsDepth / 1000) &
                                                   "+" & CTDbl(stepsDepth / 1000) &
                                                   nullteststr_h & CTDbl(riserHeight / 1000) &
                                                   "+" & CTDbl(riserHeight / 1000) &
                                                   ")" & "*" & nullteststr_h & CStr(riserCount) &
                                                   "*" & CTDbl(geoLen / 1000) &
                                                   nullteststr_ck & CTDbl(nPerArea / 1000) & sidt
                                        ' Sloped length of all steps plus the run length, times
                                        ' height, times 2 for both sides. Example: 3.354 + 1.2 =
                                        ' 4.554 m × 0.1 m × 2 ≈ 0.911 m².
                                        res2.result = (Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 + riserHeight / 1000 * riserHeight / 1000) *
                                                       riserCount + geoLen / 1000) * nPerArea / 1000 * 2
                                        If res2.result <= 0 Then
                                            res2.formula = ""
                                            res2.result = 0
                                        End If
                                        GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res2)
                                        colDefaultOpen.Add(res2.Copy(), qdAddStr(i + 1))
                                        qdAddRes.Add(res2.Copy(), qdAddStr(i))
                                    End If

                                End If
                            Next
                        End If

                        If qdeAddStr.Count > 0 Then
                            For i = 1 To qdeAddStr.Count Step 2

                                If qdAddRes.Contains(qdeAddStr(i)) Then
                                    res1 = qdAddRes(qdeAddStr(i)).Copy()
                                    colValueOpen.Add(res1.Copy(), qdeAddStr(i + 1))
                                Else
                                    Dim nPerArea = CDbl(qdeAddStr(i))

                                    '计算立面
                                    If nPerArea <> 0 Then
                                        res1.formula = "(" & CTDbl(stepsDepth / 1000) &
                                                   "+" & CTDbl(stepsDepth / 1000) &
                                                   nullteststr_h & CTDbl(riserHeight / 1000) &
                                                   "+" & CTDbl(riserHeight / 1000) &
                                                   ")" & "*" & nullteststr_h & CStr(riserCount) &
                                                   "*" & CTDbl(geoLen / 1000) &
                                                   nullteststr_ck & CTDbl(nPerArea / 1000) & sidt
                                        res1.result = (Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 + riserHeight / 1000 * riserHeight / 1000) *
                                                       riserCount + geoLen / 1000) * nPerArea / 1000 * 2
                                        If res1.result <= 0 Then
                                            res1.formula = ""
                                            res1.result = 0
                                        End If
                                        GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                                        colValueOpen.Add(res1.Copy(), qdeAddStr(i + 1))
                                        qdAddRes.Add(res1.Copy(), qdeAddStr(i))
                                    End If

                                End If
                            Next
                        End If

                        colResult.Add(colDefaultOpen, itemAdl)
                        colDes.Add(colValueOpen, itemAdl)


                    Else
                        Dim defaultAddHeight As Double = 0

                        ' Built-in path: the same perimeter-times-height formula with default and
                        ' alternate heights. Zero heights are skipped, so a label may be missing
                        ' from either nested collection.
                        Dim qdAddStr = GetQDAddValue(CurType, itemAdl, CPT_HZGD)

                        Dim dDefaultAddArea As Double = 0

                        Dim qdeAddStr = GetItemAddValue(CurType, itemAdl, CPT_HZGD)

                        If qdAddStr.Count > 0 Then
                            For i = 1 To qdAddStr.Count Step 2

                                defaultAddHeight = CDbl(qdAddStr(i))

                                res1.formula = ""
                                res1.result = 0
                                '计算立面
                                If defaultAddHeight <> 0 Then
                                    res1.formula = "(" & CTDbl(stepsDepth / 1000) &
                                               "+" & CTDbl(stepsDepth / 1000) &
                                               nullteststr_h & CTDbl(riserHeight / 1000) &
                                               "+" & CTDbl(riserHeight / 1000) &
                                               ")" & "*" & nullteststr_h & CStr(riserCount) &
                                               "*" & CTDbl(geoLen / 1000) &
                                               nullteststr_ck & CTDbl(defaultAddHeight / 1000) & sidt
                                    ' Example: d = 300, h = 150, 10 steps, length 1200, height 100
                                    ' gives (3.354 + 1.2)·0.1·2 ≈ 0.911.
                                    res1.result = (Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 + riserHeight / 1000 * riserHeight / 1000) *
                                                   riserCount + geoLen / 1000) * defaultAddHeight / 1000 * 2
                                    If res1.result <= 0 Then
                                        res1.formula = ""
                                        res1.result = 0
                                    End If
                                    GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                                    colValueOpen.Add(res1.Copy(), qdAddStr(i + 1))

                                End If

                            Next
                        End If

                        If qdeAddStr.Count > 0 Then
                            For i = 1 To qdeAddStr.Count Step 2

                                dDefaultAddArea = CDbl(qdeAddStr(i))

                                res2.formula = ""
                                res2.result = 0

                                '计算立面
                                If dDefaultAddArea <> 0 Then
                                    res2.formula = "(" & CTDbl(stepsDepth / 1000) &
                                               "+" & CTDbl(stepsDepth / 1000) &
                                               nullteststr_h & CTDbl(riserHeight / 1000) &
                                               "+" & CTDbl(riserHeight / 1000) &
                                               ")" & "*" & nullteststr_h & CStr(riserCount) &
                                               "*" & CTDbl(geoLen / 1000) &
                                               nullteststr_ck & CTDbl(dDefaultAddArea / 1000) & sidt
                                    res2.result = (Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 + riserHeight / 1000 * riserHeight / 1000) *
                                                   riserCount + geoLen / 1000) * dDefaultAddArea / 1000 * 2
                                    If res2.result <= 0 Then
                                        res2.formula = ""
                                        res2.result = 0
                                    End If
                                    GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res2)
                                    colDefaultOpen.Add(res2.Copy(), qdeAddStr(i + 1))
                                End If

                            Next
                        End If

                        colResult.Add(colDefaultOpen, itemAdl)
                        colDes.Add(colValueOpen, itemAdl)

                    End If

                Case CPT_DBMJ
                    Dim colValueOpen As New Collection '辅助开口
                    Dim colDefaultOpen As New Collection '无洞口时的默认值

                    ' Slab edges store the two blank results and skip this item.
                    If TypeOf (curEle) Is SlabEdge Then
                        colResult.Add(res2, itemAdl)
                        colDes.Add(res1, itemAdl)
                        Continue For
                    End If

                    If isQDDERule Then

                        Dim qdaddStr As Collection = Nothing
                        Dim qdeaddStr As Collection = Nothing


                        ' Heights for this item come from the CPT_SBMJ pairs. The cache qdAddRes
                        ' is shared by both rule-path loops, as in CPT_SLQBF.
                        GetItemAddValue(CurType, itemAdl, CPT_SBMJ, qdaddStr, qdeaddStr)

                        '处理用户选定的的加项
                        Dim qdAddRes As Collection = New Collection


                        ''计算顶部面积
                        If qdaddStr.Count > 0 Then
                            For i = 1 To qdaddStr.Count Step 2

                                If qdAddRes.Contains(qdaddStr(i)) Then
                                    res2 = qdAddRes(qdaddStr(i)).Copy()
                                    colDefaultOpen.Add(res2.Copy(), qdaddStr(i + 1))
                                Else
                                    Dim height = CDbl(qdaddStr(i))
                                    res2.formula = "(" & CTDbl(stepsDepth / 1000) &
                                                   "+" & CTDbl(stepsDepth / 1000) &
                                               sidt & CTDbl(riserHeight / 1000) &
                                                   "+" & CTDbl(riserHeight / 1000) &
                                               ")" & "*" & sidt & CStr(riserCount) &
                                                   "*" & CTDbl(geoLen / 1000) &
                                                      sidtds & CTDbl(height / 1000)

                                    ' The same sloped-strip product as CPT_SLQBF, but the formula
                                    ' text uses the sidt and sidtds separators.
                                    res2.result =
                                            Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 + riserHeight / 1000 * riserHeight / 1000) *
                                                 riserCount * geoLen / 1000 *
                                                height / 1000
                                    If res2.result <= 0 Then
                                        res2.formula = ""
                                        res2.result = 0
                                    End If

                                    GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res2)
                                    colDefaultOpen.Add(res2.Copy(), qdaddStr(i + 1))
                                    qdAddRes.Add(res2.Copy(), qdaddStr(i))
                                End If
                            Next
                        End If

                        If qdeaddStr.Count > 0 Then

                            For i = 1 To qdeaddStr.Count Step 2

                                If qdAddRes.Contains(qdeaddStr(i)) Then
                                    res1 = qdAddRes(qdeaddStr(i)).Copy()
                                    colValueOpen.Add(res1.Copy(), qdeaddStr(i + 1))
                                Else
                                    Dim height = CDbl(qdeaddStr(i))
                                    res1.formula = "(" & CTDbl(stepsDepth / 1000) &
                                                   "+" & CTDbl(stepsDepth / 1000) &
                                            sidt & CTDbl(riserHeight / 1000) &
                                                   "+" & CTDbl(riserHeight / 1000) &
                                               ")" & "*" & sidt & CStr(riserCount) &
                                                   "*" & CTDbl(geoLen / 1000) &
                                                      sidtds & CTDbl(height / 1000)

                                    res1.result =
                                        Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 + riserHeight / 1000 * riserHeight / 1000) *
                                              riserCount * geoLen / 1000 *
                                                height / 1000
                                    If res1.result <= 0 Then
                                        res1.formula = ""
                                        res1.result = 0
                                    End If
                                    GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                                    colValueOpen.Add(res1.Copy(), qdeaddStr(i + 1))
                                    qdAddRes.Add(res1.Copy(), qdeaddStr(i))

                                End If
                            Next
                        End If

                        colResult.Add(colDefaultOpen, itemAdl)
                        colDes.Add(colValueOpen, itemAdl)
                    Else
                        Dim defaultAddHeight As Double = 0

                        ' Built-in path: no overlap is subtracted, as the inline note says.
                        ' Default heights go to colValueOpen and alternate heights to
                        ' colDefaultOpen.
                        Dim defaultAddHeightStr = GetQDAddValue(CurType, itemAdl, CPT_SBMJ)

                        Dim dDefaultAddArea As Double = 0

                        Dim difAddheightStr = GetItemAddValue(CurType, itemAdl, CPT_SBMJ)
                        If defaultAddHeightStr.Count > 0 Then
                            For i = 1 To defaultAddHeightStr.Count Step 2

                                defaultAddHeight = CDbl(defaultAddHeightStr(i))

                                res1.formula = ""
                                res1.result = 0

                                '第2步: 获取相交的构件 无间隙的, 不扣相交!!
                                res1.formula = "(" & CTDbl(stepsDepth / 1000) &
                                               "+" & CTDbl(stepsDepth / 1000) &
                                            sidt & CTDbl(riserHeight / 1000) &
                                                   "+" & CTDbl(riserHeight / 1000) &
                                               ")" & "*" & sidt & CStr(riserCount) &
                                                   "*" & CTDbl(geoLen / 1000) &
                                                   sidtds & CTDbl(defaultAddHeight / 1000)

                                ' Example: with d = 300, h = 150, 10 steps, length 1200 and height
                                ' 100, the product is ≈ 0.402.
                                res1.result = Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 + riserHeight / 1000 * riserHeight / 1000) *
                                    riserCount * geoLen / 1000 *
                                    defaultAddHeight / 1000

                                If res1.result <= 0 Then
                                    res1.formula = ""
                                    res1.result = 0
                                End If
                                GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                                colValueOpen.Add(res1.Copy(), defaultAddHeightStr(i + 1))
                            Next
                        End If


                        If difAddheightStr.Count > 0 Then
                            For i = 1 To difAddheightStr.Count Step 2
                                dDefaultAddArea = CDbl(difAddheightStr(i))

                                res2.formula = ""
                                res2.result = 0

                                '第2步: 获取相交的构件 无间隙的, 不扣相交!!
                                res2.formula = "(" & CTDbl(stepsDepth / 1000) &
                                               "+" & CTDbl(stepsDepth / 1000) &
                                            sidt & CTDbl(riserHeight / 1000) &
                                                   "+" & CTDbl(riserHeight / 1000) &
                                               ")" & "*" & sidt & CStr(riserCount) &
                                                   "*" & CTDbl(geoLen / 1000) &
                                               sidtds & CTDbl(dDefaultAddArea / 1000)

                                res2.result = Math.Sqrt(stepsDepth / 1000 * stepsDepth / 1000 + riserHeight / 1000 * riserHeight / 1000) *
                                    riserCount * geoLen / 1000 *
                                    dDefaultAddArea / 1000

                                If res2.result <= 0 Then
                                    res2.formula = ""
                                    res2.result = 0
                                End If
                                GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res2)
                                colDefaultOpen.Add(res2.Copy(), difAddheightStr(i + 1))

                            Next
                        End If

                        colResult.Add(colDefaultOpen, itemAdl)
                        colDes.Add(colValueOpen, itemAdl)
                    End If


                Case CPT_CLKZMJ
                    ' Rule path: CalcStepSideArea takes only the side area and the chosen rule
                    ' list.
                    If isQDDERule Then
                        Dim qdaddStr As ArrayList = Nothing
                        Dim qdeaddStr As ArrayList = Nothing

                        '缺省规则
                        If GetUserDefineRule(curNum, itemAdl, qdaddStr, qdeaddStr) Then
                            CalcStepSideArea(nLSidArea, qdaddStr, res1, itemAdl)
                            colResult.Add(res1, itemAdl)
                            colDes.Add(res1, itemAdl)
                        Else
                            CalcStepSideArea(nLSidArea, qdaddStr, res1, itemAdl)
                            CalcStepSideArea(nLSidArea, qdeaddStr, res2, itemAdl)

                            colResult.Add(res1, itemAdl)
                            colDes.Add(res2, itemAdl)
                        End If
                    Else
                        Dim defaultExcludeRule = GetUserDefineRule(curNum, itemAdl)

                        Dim colPole1 As Collection = Nothing
                        Dim colPole2 As Collection = Nothing
                        Dim colPole1Area As Collection = Nothing
                        Dim colPole2Area As Collection = Nothing
                        Dim apoleRes As Collection = Nothing
                        Dim twallAres As Collection = Nothing
                        Dim qwallAres As Collection = Nothing
                        Dim twqRes As Collection = Nothing
                        Dim rampRes As Collection = Nothing

                        If Not defaultExcludeRule Is Nothing AndAlso defaultExcludeRule.Count > 0 Then
                            If defaultExcludeRule.Contains(CONST_PoleK) Then colPole1 = colKPole
                            If defaultExcludeRule.Contains(CONST_PoleQ) Then colPole2 = colQPole
                            If defaultExcludeRule.Contains(CONST_PoleD) Then colPole2Area = colGPole


                            AddTwoCollection(colPole1,
                                             colPole2, colPole1Area)
                            AddTwoCollection(colPole1Area,
                                             colPole2Area, apoleRes)

                            If defaultExcludeRule.Contains(CONST_WallT) Then twallAres = colTWall
                            If defaultExcludeRule.Contains(CONST_WallQ) Then qwallAres = colQWall
                            AddTwoCollection(twallAres, qwallAres,
                                             twqRes)

                            If defaultExcludeRule.Contains(CONST_Ramp) Then rampRes = colRampway
                        End If

                        ' Both are cleared so the overlap gathered before the loop is not reused.
                        ' exceptArea stays 0 in the subtraction below, and area is refilled by
                        ' GetStepIntersectArea.
                        exceptArea = 0
                        area = 0

                        Dim ExceptPole As Double = 0
                        ' Slab edges pass res1 through the deduction check and store it without
                        ' computing a side area.
                        If TypeOf (curEle) Is SlabEdge Then

                            GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                            colResult.Add(res1, itemAdl)
                            colDes.Add(res1, itemAdl)
                            Continue For
                        End If

                        Dim colOverArea As Collection = Nothing


                        ' GetSideArea fills colOverArea. GetStepIntersectArea then fills area and
                        ' ExceptPole, which are subtracted as m².
                        GetSideArea(curEle, colOverArea)


                        ' 获取相交的构件, 避免重复的算相交
                        GetStepIntersectArea(curEle, colOverArea, apoleRes,
                                         rampRes, area, ExceptPole, itemAdl, colDedectionsSymble)

                        res1.formula = CommandNotCheckedMember & CTDbl(nLSidArea / 1000 / 1000) &
                                       sidt & CTDbl(area) & sidt & CTDbl(exceptArea) & sidt & CTDbl(ExceptPole)
                        ' Two side faces converted to m², less the deductions. Example: 895 820
                        ' mm² × 2 / 10⁶ ≈ 1.79 m² before area and ExceptPole are taken off.
                        res1.result += nLSidArea * 2 / 1000 / 1000 - (area + ExceptPole + exceptArea)

                        GetDedectionsCheckContent(colOverArea, colDedectionsSymble, CurType, itemAdl, res1)
                        colResult.Add(res1, itemAdl)
                        colDes.Add(res1, itemAdl)
                    End If

                Case CPT_DBJMJ
                    ' Computed only when PubModule.IsUserDefineRule is set; otherwise res1 stays
                    ' blank but is still checked and stored below.
                    If PubModule.IsUserDefineRule Then
                        If TypeOf (curEle) Is SlabEdge Then
                            GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                            colResult.Add(res1, itemAdl)
                            colDes.Add(res1, itemAdl)

                            Continue For
                        ElseIf TypeOf curEle Is Stairs Then
                            res1.formula = CommandNotCheckedStep & sidt & CTDbl(nY / 1000) & sidt &
                                           CStr(riserCount)
                            ' nx in metres times the step count. Example: nx = 1200 and 10 steps
                            ' give 12.
                            res1.result = nx / 1000 * riserCount
                        Else
                            res1.formula = CommandNotCheckedStep &
                                           sidt & CTDbl(geoLen / 1000) & sidt & CStr(riserCount)
                            res1.result = nx / 1000 * riserCount
                        End If


                    End If
                    GetDedectionsCheckContent(curEle, colDedectionsSymble, CurType, itemAdl, res1)
                    colResult.Add(res1, itemAdl)
                    colDes.Add(res1, itemAdl)

                ' Unknown keys only clear res1; nothing is added to either collection for them.
                Case Else
                    res1.formula = ""
                    res1.result = 0
            End Select

        Next


        ' When isQDDERule is set, the collections are resolved in this order: colResult in ZDYDE
        ' mode, colDes in ZDYQD mode, then both together through GetQDResult, and finally colDes
        ' through GetEnterpriseResult.
        If isQDDERule Then

            ' 给结果赋值
            GetItemResult(colResult, Mode.ZDYDE)
            '取内容
            GetItemResult(colDes, Mode.ZDYQD)

            ''补处理企额 结果集
            GetQDResult(colResult, colDes)

            ''补处理企业的结果集
            GetEnterpriseResult(colDes)

        End If

    End Sub


#End Region


#End Region

End Class
