' Computes quantity results for the current element. CalcMTJJY gathers the element's outline area,
' keel spacing, union solid, level band and crossing structural outlines. It then runs CalcBjyVol
' or CalcBjyArea, under one or two rule lists, for each applied item that matches one of three
' labels, and hands the two result collections to the result-building calls. GetJSJParam splits
' crossing structural elements into covering outlines and hole outlines, using the
' UpHeight/DownHeight band. GetBoardSubVol sums the solid's intersection volume with each group of
' crossing elements. GetBoardOverVolByEntity adds floor overlaps and subtracts wall-side floor
' overlaps to give an appear area and a volume.
Imports Autodesk.Revit.DB
Imports CadLib.CDAT
Imports CadLib.CAD2DObject
Imports CadLib.ArcClass
Imports CadLib.BoundaryClass
Imports CadLib.LineClass
Imports CadLib.BasicFunClass
Imports CadLib.PolyLineClass
Imports CptLib.DataExchange

Imports ElevationLib
Imports ComponentLib.BLK3DClass
Imports RevitLib.RevitDBOClass
Imports CptLib.CptBasicDataClass
Imports System.Math
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports CptLib

Partial Public Class MTJJYClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Lower bound of the height band that GetJSJParam pairs with Me.UpHeight. A crossing
    ''' structural element is split into outlines only when IsCross reports an overlap with this
    ''' band.
    ''' </summary>
    Dim DownHeight As Integer
    ''' <summary>
    ''' Girder collection handed to GetBoardGirderEndCrossGirder so that only the girders crossing
    ''' the current element are picked out.
    ''' </summary>
    Dim colGirder As Collection

    ''' <summary>
    ''' 计算木条吊顶
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcMTJJY()
        ' doc, uiApp and elem are local aliases of the shared module document, the application and
        ' the current element, and are used only by GetBoardXS.
        Dim doc As Autodesk.Revit.DB.Document = PubModule.m_doc
        Dim uiApp As Autodesk.Revit.ApplicationServices.Application = PubModule.m_app
        Dim elem As Autodesk.Revit.DB.Element = curEle

        Dim isWoodKeel As Boolean = False
        '计算木龙骨的净间距
        Dim keelspacing As Double = GetBoardXS(doc, uiApp, elem, isWoodKeel)
        '判断是否要进行叠加计算
        Dim isMulty As Boolean = IsMultiplyDraw(curEle, PubModule.m_doc, PubModule.m_app, CurGraphy)

        '''''''''''''''''''''''''''''''---------提取构件的表面积参数--------''''''''''''''''''''''''''''''''''''''''''''
        Dim boardArea As Double = 0
        ' CalcLen runs on CurGraphy before CalcArea reads the same outline. CalcArea writes
        ' CalcItem and boardArea, which every CalcBjyVol call below then receives unchanged.
        CurGraphy.CalcLen()
        Dim CalcItem As String = ""
        CalcArea(CurGraphy, CalcItem, boardArea)
        '''''''''''''''''''''''''''''''---------------------------------------------------''''''''''''''''''''''''''''''''''''''''''''
        '提取相交的钢龙骨
        Dim colIntersectGirder = GetBoardGirderEndCrossGirder(curEle, colGirder)
        Dim zcUpLevelHeight As Double = 0
        Dim zcDownLevelHeight As Double = 0
        Dim zcUpDownLevelHeight As Double = 0
        Dim zcStandValue As Double = 0
        Dim zcUpFaces As New List(Of Face)
        Dim zcDownFaces As New List(Of Face)
        Dim zcUpDownFaces As New List(Of Face)

        ' IsStanderBoard returns the standard-board flag and fills the level heights, their faces
        ' and zcStandValue. The flag also decides how GetBoardSolid builds boardSolid and
        ' upVolSolid.
        Dim isStandBoard As Boolean = IsStanderBoard(curEle, zcUpLevelHeight, zcUpFaces, zcDownLevelHeight, zcDownFaces, zcUpDownLevelHeight, zcUpDownFaces, zcStandValue)
        Dim boardUnionSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        ' Revit reports SurfaceArea in square feet, and multiplying by 0.3048 twice gives square
        ' metres, e.g. 10.7639 ft² becomes about 1.0 m². This value and boardUnionSolid feed
        ' CalcBjyArea.
        Dim solidArea As Double = boardUnionSolid.SurfaceArea * 0.3048 * 0.3048
        Dim upVolSolid As Solid = Nothing
        Dim boardSolid As Solid = GetBoardSolid(curEle, isStandBoard, upVolSolid)
        ' There are two sets of running totals. The allContour pair goes with the first rule list
        ' and the YWRule pair with the second, so the two calculations of one item never share
        ' totals, while both CalcBjyVol items reuse the same pair.
        Dim allContourArea As Double = 0   '定义出所有已经被减去掉的面积
        Dim kdhlCalcArea As Double = 0
        Dim bjyzhmInterArea As Double = 0
        Dim allContourVolume As Double = 0   '定义出所有已经被减去掉的体积
        Dim allContourAreaYWRule As Double = 0
        Dim kdhlCalcArea1 As Double = 0
        Dim interKeelYWRule As Double = 0
        Dim allContourVolumeYWRule As Double = 0
        Dim errInfo As String = String.Empty
        '提取相交的结构件参数
        Dim colJSJHoleParam As Collection = Nothing
        ' With colJSJ empty or missing, GetJSJParam returns Nothing and colJSJHoleParam stays
        ' Nothing. Both are passed to CalcBjyVol as they are.
        Dim colJSJOverObj As Collection = GetJSJParam(curEle, colJSJ, colJSJHoleParam)
        '提取构件所在的标高信息
        Dim tqdUpHeight As Integer = -1
        Dim tqdDownHeight As Integer = -1
        Dim tqdLevelName As String = String.Empty
        Dim tqdLevelNames As String = ""
        ' The -1 heights and the empty names are the starting values handed to GetTQD. They feed
        ' AddTQDCharacteristic and the IsMs check.
        GetTQD(curEle, "", tqdUpHeight, tqdDownHeight, tqdLevelName, tqdLevelNames)
        Dim isMsLevel As Boolean = IsMs(tqdLevelName)

        '计算角度
        Dim ultraCondition As Double = CDbl(CTDbl(Acos(1 / keelspacing) * 180 / PI))

        ' The loop below handles only names that are also keys in colApplied and that equal one of
        ' three labels. Any other name produces no result.
        Dim colClassname As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colResult As New Collection '定义一个集合来存储每个项的计算结果及计算式
        Dim colRemark As New Collection '存储每个计算项的累加备注信息
        Dim boardLevelName As String = MemoryProperDataClass.CurType  '记载构件所在界面中的标高名称，以此来读取计算规则
        Dim boardStr As String = ""
        Dim colApplied As Collection = GetAppliedCountItem() '获取已套用的做法

        '将构件的清单信息记录下来，为计算式服务
        Dim boardCharacteristic As String = ""
        ' The characteristic text is built in a fixed order: element data, level band, ply, angle
        ' and zcHeight entries, then annotations. Every CalcResult in the loop receives this same
        ' string.
        AddCharacteristic(curEle, boardCharacteristic)
        AddTQDCharacteristic(tqdUpHeight, tqdDownHeight, isMsLevel, tqdLevelNames, boardCharacteristic)
        Dim ply1 As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), CPTCalc.ConstRes.ConstAnalysisRes.elemParamLabel(184), PubModule.m_doc)
        ' Ply is divided by 1000 before it is written, e.g. a Ply of 120 appears as 0.12; zcHeight
        ' two lines below is scaled the same way.
        AddCharacteristic(CPTCalc.ConstRes.ConstAnalysisRes.elemParamLabel(188), CTDbl(Me.Ply / 1000), boardCharacteristic)
        ' ultraCondition is the angle in degrees whose cosine is 1/keelspacing, e.g. a keelspacing
        ' of 2 gives Acos(0.5) = 60. When keelspacing is below 1, or 0 (where 1/0 is infinity),
        ' Acos gets an argument outside [-1, 1] and returns NaN, which then reaches this text.
        AddCharacteristic(CPTCalc.ConstRes.ConstAnalysisRes.elemParamLabel(238), CStr(ultraCondition), boardCharacteristic)
        AddCharacteristic(CPTCalc.ConstRes.ConstAnalysisRes.elemParamLabel(246), CTDbl(Me.zcHeight / 1000), boardCharacteristic)
        AddAnnotation(curEle, boardCharacteristic)
        '''''''''''''''''''''''''''''''---------遍历出每个计算项目所对应的公式及结果--------'''''''''''''''''''''''''''''''''''''''''
        For Each sitem As String In colClassname
            ' Contains tests Collection keys, so an item counts as applied only if it was added
            ' under its own name.
            If colApplied.Contains(sitem) = False Then Continue For
            Dim colRuleResult As New Collection
            ' Each item gets two results: tempCalcResult goes into colResult and tempCalcResult1
            ' into colRemark. Both start with the same characteristic and remark.
            Dim tempCalcResult As New CalcResult
            tempCalcResult.characteristic = boardCharacteristic
            tempCalcResult.remark = GetRemark(curEle, curValue.cptClass, sitem)
            Dim tempCalcResult1 As New CalcResult
            tempCalcResult1.characteristic = boardCharacteristic
            tempCalcResult1.remark = GetRemark(curEle, curValue.cptClass, sitem)
            If sitem = CPTCalc.ConstRes.ConstAnalysisRes.elemParamLabel(248) Then  '实际面积
                ' When isQDDERule is False this item is skipped. The same test guards the other
                ' two items and the final result calls, so with the flag False nothing is added or
                ' produced.
                If isQDDERule = False Then Continue For
                Dim ruleList As ArrayList = Nothing
                Dim ruleList1 As ArrayList = Nothing
                ' If GetUserDefineRule returns True, one calculation with ruleList serves both
                ' collections by copying its formula and result. Otherwise ruleList and ruleList1
                ' are calculated separately, the second against the YWRule totals.
                If GetUserDefineRule(boardLevelName, sitem, ruleList, ruleList1) = True Then
                    CalcBjyVol(boardSolid, upVolSolid, boardArea, CalcItem, zcStandValue, isStandBoard, keelspacing, isMulty,
                               ruleList, colIntersectGirder, colJSJOverObj, colJSJHoleParam, allContourVolume, allContourArea, tempCalcResult, sitem)
                    tempCalcResult1.formula = tempCalcResult.formula
                    tempCalcResult1.result = tempCalcResult.result
                    ' Collection.Add raises an error when the key already exists, so each item
                    ' name can be stored only once per collection.
                    colResult.Add(tempCalcResult, sitem)
                    colRemark.Add(tempCalcResult1, sitem)
                Else
                    CalcBjyVol(boardSolid, upVolSolid, boardArea, CalcItem, zcStandValue, isStandBoard, keelspacing, isMulty,
                               ruleList, colIntersectGirder, colJSJOverObj, colJSJHoleParam, allContourVolume, allContourArea, tempCalcResult, sitem)
                    CalcBjyVol(boardSolid, upVolSolid, boardArea, CalcItem, zcStandValue, isStandBoard, keelspacing, isMulty,
                               ruleList1, colIntersectGirder, colJSJOverObj, colJSJHoleParam, allContourVolumeYWRule, allContourAreaYWRule, tempCalcResult1, sitem)
                    colResult.Add(tempCalcResult, sitem)
                    colRemark.Add(tempCalcResult1, sitem)

                End If

            ElseIf sitem = CPTCalc.ConstRes.ConstAnalysisRes.elemParamLabel(258) Then  '实体扣减面积
                ' The handling is the same as for the item above. Because the same allContour pair
                ' is passed again, any change CalcBjyVol makes to it carries over from the
                ' previous item into this one.
                If isQDDERule = False Then Continue For
                Dim ruleList As ArrayList = Nothing
                Dim ruleList1 As ArrayList = Nothing
                If GetUserDefineRule(boardLevelName, sitem, ruleList, ruleList1) = True Then
                    CalcBjyVol(boardSolid, upVolSolid, boardArea, CalcItem, zcStandValue, isStandBoard, keelspacing, isMulty,
                               ruleList, colIntersectGirder, colJSJOverObj, colJSJHoleParam, allContourVolume, allContourArea, tempCalcResult, sitem)
                    tempCalcResult1.formula = tempCalcResult.formula
                    tempCalcResult1.result = tempCalcResult.result
                    colResult.Add(tempCalcResult, sitem)
                    colRemark.Add(tempCalcResult1, sitem)
                Else
                    CalcBjyVol(boardSolid, upVolSolid, boardArea, CalcItem, zcStandValue, isStandBoard, keelspacing, isMulty,
                               ruleList, colIntersectGirder, colJSJOverObj, colJSJHoleParam, allContourVolume, allContourArea, tempCalcResult, sitem)
                    CalcBjyVol(boardSolid, upVolSolid, boardArea, CalcItem, zcStandValue, isStandBoard, keelspacing, isMulty,
                               ruleList1, colIntersectGirder, colJSJOverObj, colJSJHoleParam, allContourVolumeYWRule, allContourAreaYWRule, tempCalcResult1, sitem)
                    colResult.Add(tempCalcResult, sitem)
                    colRemark.Add(tempCalcResult1, sitem)

                End If
            ElseIf sitem = CPTCalc.ConstRes.ConstAnalysisRes.elemParamLabel(266) Then '综合码实际面积
                If isQDDERule = True Then
                    Dim ruleList As ArrayList = Nothing
                    Dim ruleList1 As ArrayList = Nothing
                    ' For this item, sharing a single ruleList result also requires
                    ' bjyzhmInterArea to equal interKeelYWRule and kdhlCalcArea to equal
                    ' kdhlCalcArea1.
                    If GetUserDefineRule(boardLevelName, sitem, ruleList, ruleList1) = True _
                   AndAlso bjyzhmInterArea = interKeelYWRule AndAlso kdhlCalcArea = kdhlCalcArea1 Then
                        CalcBjyArea(boardUnionSolid, solidArea, ruleList, tempCalcResult, sitem)
                        colResult.Add(tempCalcResult, sitem)
                        ' The same CalcResult object is added to both collections, so a later
                        ' change made through one collection shows in the other.
                        colRemark.Add(tempCalcResult, sitem)
                    Else
                        CalcBjyArea(boardUnionSolid, solidArea, ruleList, tempCalcResult, sitem)
                        CalcBjyArea(boardUnionSolid, solidArea, ruleList1, tempCalcResult1, sitem)
                        colResult.Add(tempCalcResult, sitem)
                        ' Here colResult keeps the ruleList result while colRemark receives the
                        ' ruleList1 result.
                        colRemark.Add(tempCalcResult1, sitem)

                    End If
                End If

            End If

        Next

        ' colResult is processed in Mode.ZDYDE and colRemark in Mode.ZDYQD before GetQDResult
        ' receives both. GetEnterpriseResult is given only colRemark.
        If isQDDERule Then
            GetItemResult(colResult, Mode.ZDYDE)
            GetItemResult(colRemark, Mode.ZDYQD)
            GetQDResult(colResult, colRemark)
            GetEnterpriseResult(colRemark)
        End If
    End Sub

    ''' <summary>
    ''' 获取与构件相交的结构件的轮廓参数，最大轮廓作为覆盖对象返回，其余轮廓作为洞口参数返回
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="colCrossJSJ"></param>
    ''' <param name="colJSJHoleParam"></param>
    ''' <remarks></remarks>
    Private Function GetJSJParam(ByVal elem As Element, ByVal colCrossJSJ As Collection, ByRef colJSJHoleParam As Collection) As Collection
        ' With no crossing elements the function returns Nothing and never creates
        ' colJSJHoleParam, so the caller's value is left unchanged.
        If colCrossJSJ Is Nothing OrElse colCrossJSJ.Count = 0 Then Return Nothing
        Dim colJSJOverObj As New Collection
        colJSJHoleParam = New Collection

        For Each JSJElem As Autodesk.Revit.DB.Element In colCrossJSJ
            ' The fine-detail solids of each element are unioned. An element whose solid array is
            ' Nothing is skipped.
            Dim JSJSolid As Autodesk.Revit.DB.Solid() = CalcGeometry3D.GetSolids(JSJElem, False, ViewDetailLevel.Fine)

            If JSJSolid Is Nothing = False Then
                Dim unionSolid As Autodesk.Revit.DB.Solid = Intersect.GetUnionSolid(JSJSolid)
                Dim bd As Autodesk.Revit.DB.BoundingBoxXYZ = unionSolid.GetBoundingBox
                ' Bounding-box Z plus the transform origin gives the height in feet, and 304.8
                ' converts it to millimetres, e.g. Max.Z 10 with origin 0 gives 3048. The Integer
                ' copies below round these values for IsCross.
                Dim jsjMaxHeight As Double = (bd.Max.Z + bd.Transform.Origin.Z) * 304.8
                Dim jsjMinHeight As Double = (bd.Min.Z + bd.Transform.Origin.Z) * 304.8
                Dim layUpHeight As Integer = Me.UpHeight
                Dim layDownHeight As Integer = Me.DownHeight
                Dim crossJsjUpHeight As Integer = jsjMaxHeight
                Dim crossJsjDownHeight As Integer = jsjMinHeight
                Dim isCrossFlag As Integer = 0

                If IsCross(layUpHeight, layDownHeight, crossJsjUpHeight, crossJsjDownHeight, isCrossFlag) = True Then
                    Dim berd As EdgeArrayArray = Nothing
                    ' The first face with at least two edge loops is taken. If no face qualifies,
                    ' berd keeps the loops of the last face visited, and that face is used.
                    For Each jsjFace As Face In unionSolid.Faces
                        berd = jsjFace.EdgeLoops
                        If berd Is Nothing = False AndAlso berd.Size >= 2 Then Exit For
                    Next
                    If berd Is Nothing = False Then
                        Dim maxCalcArea As Double = 0
                        ' The first pass only measures. Each loop's Line and Arc edges become a 2D
                        ' outline, and the largest CalcArea is kept. Edges of any other curve type
                        ' are left out of the outline.
                        For Each lop As EdgeArray In berd
                            Dim curveList As New Collection
                            Dim curCurve As Curve = Nothing
                            For Each edg As Edge In lop
                                curCurve = edg.AsCurve
                                If TypeOf curCurve Is Autodesk.Revit.DB.Line Then
                                    curveList.Add(CType(curCurve, Autodesk.Revit.DB.Line))
                                ElseIf TypeOf curCurve Is Autodesk.Revit.DB.Arc Then
                                    curveList.Add(CType(curCurve, Autodesk.Revit.DB.Arc))
                                End If
                            Next
                            Dim tempGraphy As CadLib.GraphicsBlock = Nothing
                            Graphics2DLib.Graphics2D.GetGraphyByObjCol(curveList, tempGraphy)
                            If tempGraphy Is Nothing = False AndAlso tempGraphy.CalcArea > maxCalcArea Then
                                maxCalcArea = tempGraphy.CalcArea
                            End If
                        Next

                        For Each lop As EdgeArray In berd
                            ' The second pass rebuilds each outline after
                            ' TransformEdgeArrayToCurveArray has been applied to the loop, then
                            ' classifies it against the maximum found in the first pass.
                            CalcTransform.TransformEdgeArrayToCurveArray(lop)
                            Dim curveList As New Collection
                            Dim curCurve As Curve = Nothing

                            For Each edg As Edge In lop
                                curCurve = edg.AsCurve
                                If TypeOf curCurve Is Autodesk.Revit.DB.Line Then
                                    curveList.Add(CType(curCurve, Autodesk.Revit.DB.Line))
                                ElseIf TypeOf curCurve Is Autodesk.Revit.DB.Arc Then
                                    curveList.Add(CType(curCurve, Autodesk.Revit.DB.Arc))
                                End If
                            Next
                            Dim graphy As CadLib.GraphicsBlock = Nothing
                            Graphics2DLib.Graphics2D.GetGraphyByObjCol(curveList, graphy)
                            If graphy Is Nothing = False Then
                                ' Loops within 5 area units of the largest become covering objects
                                ' and the rest become holes. E.g. loops of 100 and 20 give one
                                ' cover and one hole, while loops of 100 and 97 would both be
                                ' covers.
                                If System.Math.Abs(maxCalcArea - graphy.CalcArea) < 5 Then

                                    Dim overObj As New CptLib.OverObjClass
                                    overObj.obj = graphy
                                    overObj.upHeight = jsjMaxHeight
                                    overObj.downHeight = jsjMinHeight
                                    ' Covers and holes both carry the element id and the unrounded
                                    ' millimetre heights, not the rounded Integer copies.
                                    overObj.id = JSJElem.Id.IntegerValue
                                    colJSJOverObj.Add(overObj)
                                Else
                                    Dim OverObj1 As New CptLib.OverObjClass
                                    OverObj1.obj = graphy
                                    OverObj1.upHeight = jsjMaxHeight
                                    OverObj1.downHeight = jsjMinHeight
                                    OverObj1.id = JSJElem.Id.IntegerValue
                                    colJSJHoleParam.Add(OverObj1)
                                End If
                            End If
                        Next
                    End If
                End If

            End If
        Next
        Return colJSJOverObj
    End Function


    ''' <summary>
    ''' 计算构件实体与各类相交构件的相交体积
    ''' </summary>
    ''' <param name="boardSolid"></param>
    ''' <param name="boardInterElem"></param>
    ''' <remarks></remarks>
    Private Function GetBoardSubVol(ByVal boardSolid As Autodesk.Revit.DB.Solid, ByVal boardInterElem As MTJJYClass.MTJJYInterElem, ByRef col3DCheckId As Collection, ByVal CalcItem As String) As MTJJYClass.MTJJYVolInfo

        ' An empty MTJJYVolInfo is returned when either input is missing, so the caller receives
        ' an object in both paths.
        Dim mtjjyVolInfo As New MTJJYClass.MTJJYVolInfo
        If boardSolid Is Nothing OrElse boardInterElem Is Nothing Then Return mtjjyVolInfo

        Dim curSolid As Autodesk.Revit.DB.Solid = boardSolid
        '-----开始计算结果------------
        Dim colIntersectId As New Collection
        '-----计算其余构件与构件的相交体积--------------------------------
        mtjjyVolInfo.interMTJVol = GetIntersectVolume(boardInterElem.colInterMTJ, curSolid, colIntersectId, col3DCheckId, False)
        mtjjyVolInfo.interDLJCVol = GetIntersectVolume(boardInterElem.colInterDLJC, curSolid, colIntersectId, col3DCheckId, False)
        mtjjyVolInfo.interZDVol = GetIntersectVolume(boardInterElem.colInterZD, curSolid, colIntersectId, col3DCheckId, False)
        mtjjyVolInfo.interJCLVol = GetIntersectVolume(boardInterElem.colInterJCL, curSolid, colIntersectId, col3DCheckId, False)
        mtjjyVolInfo.interKPoleVol = GetIntersectVolume(boardInterElem.colInterKPole, curSolid, colIntersectId, col3DCheckId, False)
        mtjjyVolInfo.interQPoleVol = GetIntersectVolume(boardInterElem.colInterQPole, curSolid, colIntersectId, col3DCheckId, False)
        mtjjyVolInfo.interTWallVol = GetIntersectVolume(boardInterElem.colInterTWall, curSolid, colIntersectId, col3DCheckId, False)
        mtjjyVolInfo.interGirderVol = GetIntersectVolume(boardInterElem.colInterGirder, curSolid, colIntersectId, col3DCheckId, False)
        mtjjyVolInfo.interLGirderVol = GetIntersectVolume(boardInterElem.colInterLGirder, curSolid, colIntersectId, col3DCheckId, False)
        mtjjyVolInfo.interJSJVol = GetIntersectVolume(boardInterElem.colInterJsj, curSolid, colIntersectId, col3DCheckId, False)
        mtjjyVolInfo.interBoardVol = GetIntersectVolume(boardInterElem.colInterBoard, curSolid, colIntersectId, col3DCheckId, False)
        ' The hole solid uses the overload that does not receive col3DCheckId.
        mtjjyVolInfo.interHoleVol = GetIntersectVolume(boardInterElem.holeSolid, curSolid, colIntersectId, False)

        '-----记载计算结果是由哪些构件产生
        AddErrorInfo(Me.curEle, colIntersectId, CalcItem)
        Return mtjjyVolInfo
    End Function

    ''' <summary>
    ''' Returns an appear area and, through boardVol, a volume for the board. Crossing floor
    ''' outlines add area times thickness, and floor outlines reached through crossing walls
    ''' subtract it. col3DCheckId gathers the ids of the crossing outlines counted in the floor
    ''' pass.
    ''' </summary>
    Private Function GetBoardOverVolByEntity(ByVal board As Element, ByVal boardAreaGraphy As CadLib.GraphicsBlock, ByVal colCrossFloor As Collection,
                                            ByVal twallParam As Collection, ByVal isUltra As Boolean, ByVal ultraCondition As Double,
                                            ByRef boardVol As Double, ByRef col3DCheckId As Collection) As Double
        ' This early return leaves boardVol as the caller passed it. It is zeroed only after this
        ' check.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then Return 0
        Dim appearArea As Double = 0
        boardVol = 0     '先设置为0
        Dim boardUpheight As Double = 0
        Dim boardDownheight As Double = 0
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, board, boardUpheight, boardDownheight)
        ' With isUltra set, a board whose top is at or below zcDownHeight plus ultraCondition
        ' contributes nothing, e.g. with 3000 and 60, any top up to 3060 returns 0 with boardVol
        ' already 0.
        If isUltra = True AndAlso boardUpheight <= zcDownHeight + ultraCondition Then Return 0

        ' These class-code groups are keyed by their own code and given to
        ' GetOverObjWithoutRepeatNew. The furniture group is used only in the floor pass.
        Dim otherClass As New Collection
        otherClass.Add("GKSFDT", "GKSFDT")  '管孔疏封堵填
        otherClass.Add("GKFSDJ", "GKFSDJ")   '管孔防坠堵件

        Dim windowClass As New Collection
        windowClass.Add("WLMTZ", "WLMTZ")
        windowClass.Add("LHMTZ", "LHMTZ")

        Dim furnitureClass As New Collection
        furnitureClass.Add("JJ-KT", "JJ-KT") '家具-空调
        furnitureClass.Add("SBLJQDJ", "SBLJQDJ") '设备-冷机制冷机
        furnitureClass.Add("YSSXD", "YSSXD") '运输设备-升降电梯
        furnitureClass.Add("QTSSXD", "QTSSXD") '设备-其他设施-洗刷池

        Dim tempFloorCrossWallAreaGraphy As LevelAreaGraphy

        Dim wallCheckInfo As Collection = Nothing
        ' GetLevelAreaGraphy builds the floor-side outlines. wallCheckInfo, which starts as
        ' Nothing, is also passed to it and is what drives the second block.
        Dim colFloorCheckWallInfo As Collection = GetLevelAreaGraphy(board, 1, boardAreaGraphy, twallParam, colCrossFloor, wallCheckInfo)

        If colFloorCheckWallInfo Is Nothing = False AndAlso colFloorCheckWallInfo.Count > 0 Then
            Dim crossFloorOverObj As New CptLib.OverObjClass
            crossFloorOverObj.obj = boardAreaGraphy
            crossFloorOverObj.upHeight = boardUpheight
            crossFloorOverObj.downHeight = boardDownheight
            crossFloorOverObj.id = board.Id.IntegerValue

            Dim colFloorCrossWallOverObj As New Collection
            For Each tempFloorCrossWallAreaGraphy In colFloorCheckWallInfo
                Dim tempCrossFloorOverObj As New CptLib.OverObjClass
                tempCrossFloorOverObj.obj = tempFloorCrossWallAreaGraphy.areaGraphy
                tempCrossFloorOverObj.upHeight = tempFloorCrossWallAreaGraphy.upheight
                tempCrossFloorOverObj.downHeight = tempFloorCrossWallAreaGraphy.downheight
                ' An outline without an element gets id 0, and the loops after
                ' GetOverObjWithoutRepeatNew skip it.
                If tempFloorCrossWallAreaGraphy.elem Is Nothing Then
                    tempCrossFloorOverObj.id = 0
                Else
                    tempCrossFloorOverObj.id = tempFloorCrossWallAreaGraphy.elem.Id.IntegerValue
                End If

                colFloorCrossWallOverObj.Add(tempCrossFloorOverObj)
            Next
            Dim colTempCrossFloorOverObj As Collection = Nothing
            GetOverObjWithoutRepeatNew(crossFloorOverObj, otherClass, windowClass, furnitureClass, Nothing, Nothing, colFloorCrossWallOverObj, colTempCrossFloorOverObj)


            If colTempCrossFloorOverObj Is Nothing = False AndAlso colTempCrossFloorOverObj.Count > 0 Then
                For i As Integer = 1 To colTempCrossFloorOverObj.Count
                    Dim floorOverObj As CptLib.OverObjClass = CType(colTempCrossFloorOverObj.Item(i), CptLib.OverObjClass)
                    If IsDBNull(floorOverObj.id) = True Then Continue For
                    If floorOverObj.id = 0 Then Continue For
                    Dim t1 As Integer = 0
                    ' An overlap counts either when the height ranges cross or when the board
                    ' bottom sits on the object's top within 1e-5.
                    If IsCross(boardUpheight, boardDownheight, floorOverObj.upHeight, floorOverObj.downHeight, t1) = True _
                      OrElse System.Math.Abs(boardDownheight - floorOverObj.upHeight) < 0.00001 Then

                        ' Only objects whose class name (label 95) equals label 135 add volume and
                        ' area. The id of every overlapping object still goes into col3DCheckId.
                        If MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(floorOverObj.id)), PubModule.m_doc, CPTCalc.ConstRes.ConstAnalysisRes.elemParamLabel(95)) = CPTCalc.ConstRes.ConstAnalysisRes.elemParamLabel(135) Then
                            ' t1 holds whatever it has after the IsCross call, and is replaced by
                            ' the type's ply when the object spans more than 1000 in height. E.g.
                            ' area 2 with ply 120 adds 240 to boardVol.
                            If Math.Abs(floorOverObj.upHeight - floorOverObj.downHeight) > 1000 Then
                                t1 = MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(floorOverObj.id)))
                            End If
                            boardVol = boardVol + floorOverObj.obj.CalcArea * t1
                            ' Area is added only for objects whose bottom is at or below the board
                            ' bottom.
                            If floorOverObj.downHeight <= boardDownheight Then
                                appearArea = appearArea + CType(floorOverObj.obj, CadLib.GraphicsBlock).CalcArea
                            End If
                        End If
                        ' Keys are the id text, so an id is stored once even when several outlines
                        ' share it.
                        If col3DCheckId.Contains(floorOverObj.id.ToString) = False Then
                            col3DCheckId.Add(floorOverObj.id, floorOverObj.id.ToString)
                        End If
                    End If
                Next
            End If
        End If
        If wallCheckInfo Is Nothing = False AndAlso wallCheckInfo.Count > 0 Then
            Dim crossWallFloorOverObj As New CptLib.OverObjClass
            crossWallFloorOverObj.obj = boardAreaGraphy
            crossWallFloorOverObj.upHeight = boardUpheight
            crossWallFloorOverObj.downHeight = boardDownheight
            crossWallFloorOverObj.id = board.Id.IntegerValue
            Dim colcrossWallFloorOverObj As New Collection
            For Each tempWallCrossFloorAreaGraphy As LevelAreaGraphy In wallCheckInfo
                Dim tempCrossFloorOverObj As New CptLib.OverObjClass
                tempCrossFloorOverObj.obj = tempWallCrossFloorAreaGraphy.areaGraphy
                tempCrossFloorOverObj.upHeight = tempWallCrossFloorAreaGraphy.upheight
                tempCrossFloorOverObj.downHeight = tempWallCrossFloorAreaGraphy.downheight
                tempCrossFloorOverObj.id = tempWallCrossFloorAreaGraphy.elem.Id.IntegerValue
                colcrossWallFloorOverObj.Add(tempCrossFloorOverObj)
            Next
            Dim colTempCrossWallFloorOverObj As Collection = Nothing
            ' The wall pass uses the overload without the furniture group and compares against the
            ' same board outline and heights.
            GetOverObjWithoutRepeatNew(crossWallFloorOverObj, otherClass, windowClass, colcrossWallFloorOverObj, colTempCrossWallFloorOverObj)

            If colTempCrossWallFloorOverObj Is Nothing = False AndAlso colTempCrossWallFloorOverObj.Count > 0 Then
                For i As Integer = 1 To colTempCrossWallFloorOverObj.Count
                    Dim wallOverObj As CptLib.OverObjClass = CType(colTempCrossWallFloorOverObj.Item(i), CptLib.OverObjClass)
                    If IsDBNull(wallOverObj.id) = True Then Continue For
                    If wallOverObj.id = 0 Then Continue For
                    '判断构件是否为楼板
                    If MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(wallOverObj.id)), PubModule.m_doc, CPTCalc.ConstRes.ConstAnalysisRes.elemParamLabel(95)) <> CPTCalc.ConstRes.ConstAnalysisRes.elemParamLabel(135) Then Continue For
                    Dim t1 As Integer = 0
                    ' Unlike the floor pass there is no touching test, so only a true height
                    ' overlap counts. The same thickness rule then applies, e.g. 240 from the
                    ' floor pass minus area 0.5 × 120 leaves 180. These ids are not added to
                    ' col3DCheckId.
                    If IsCross(boardUpheight, boardDownheight, wallOverObj.upHeight, wallOverObj.downHeight, t1) = True Then

                        If Math.Abs(wallOverObj.upHeight - wallOverObj.downHeight) > 1000 Then
                            t1 = MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(wallOverObj.id)))
                        End If
                        boardVol = boardVol - wallOverObj.obj.CalcArea * t1
                        If wallOverObj.downHeight <= boardDownheight Then
                            appearArea = appearArea - CType(wallOverObj.obj, CadLib.GraphicsBlock).CalcArea
                        End If
                    End If
                Next
            End If
        End If
        ' appearArea can come out negative when the wall-side subtractions exceed the floor-side
        ' additions.
        Return appearArea
    End Function

End Class
