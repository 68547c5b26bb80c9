' Works out insulation quantities for the element in curEle, in square metres, together with a
' readable formula string. Calc runs the shared setup, reads the insulation thickness into
' BaoWenPly, and then hands off by curValue.cptClass to the routine for column, wall, girder, pole
' or WQFS insulation. The private routines below receive lengths and heights in millimetres and
' divide the result by 1000 * 1000. Each one uses arrRule to decide which deductions apply and
' collects the ids of the elements it deducts. It then passes those ids to
' GetDedectionsCheckContent together with calcResult. When isRect is False, a routine uses the
' precomputed polygon area instead of length times height.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports Func
Imports LockClass
Imports GraphicsMathLib
Imports RevitLib
Imports ElevationLib
Imports Autodesk.Revit.UI
Imports CommonLib
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports System.Xaml
Imports ProjectXmlAndImge.DecorateXml
Imports SqlDB.SQLHelper
Imports System.Windows
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Attributes



''' <summary>
''' 包窗侧面积
''' </summary>
''' <remarks></remarks>
Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    '''  包窗侧面购算量
    ''' </summary>
    ''' <remarks>
    '''  扣除1 门窗(包含门窗套 考虑有没有算) 都不需要扣(墙已经扣了）&地面保温板&托柱&其他墙&梁&天棚
    '''  
    ''' </remarks>
    Private Sub CalcGirderBaoWenVol(decSolid As Solid, face As Face, polygonLBWArea As Double, glist As List(Of Element), len As Double, _
                      width As Double,
                      girderBWHeight As Double, _
                      isRect As Boolean, arrRule As ArrayList, QM3DCheckIdClass As QM3DCheckIdClass,
                      ByRef calcResult As CalcResult, ByRef result As Double, ByRef formula As String, ByVal countItem As String)
        ' decItemOpen carries the intersecting collections that the rules select into
        ' GetWQMSubArea on the non-rectangular path. The colInter* locals hold the same
        ' collections for the rectangular path.
        Dim decItemOpen As New decInterElem
        ' Collects the ids of deducted elements for GetDedectionsCheckContent at the end. Both
        ' paths add to it through the area helpers.
        Dim colOpenId As New Collection '所有的开口
        Dim colInterPole As Collection = Nothing
        Dim colInterTWall As Collection = Nothing
        Dim colInterGIrder As Collection = Nothing
        Dim colInterBoard As Collection = Nothing
        Dim bColumn As Boolean = False
        ' Each rule name found in arrRule enables one kind of deduction. A collection left as
        ' Nothing means that kind is not deducted. With an empty or missing arrRule, the
        ' rectangular result is simply height times length.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(sysDecorationCalcBase(112)) = True Then
                decItemOpen.ColInterPole = colPole
                colInterPole = colPole
            End If
            If arrRule.Contains(sysDecorationCalcBase(111)) = True OrElse arrRule.Contains(sysDedDesc(30)) Then
                decItemOpen.ColInterGirder = colGirder
                colInterGIrder = colGirder
            End If
            If arrRule.Contains(sysDecorationCalcBase(115)) = True Then
                decItemOpen.ColInterBoard = colFloor
                colInterBoard = colFloor
            End If
            If arrRule.Contains(sysDecorationCalcBase(113)) = True OrElse arrRule.Contains(sysDedDesc(16)) Then
                decItemOpen.ColInterTWall = colTwall
                colInterTWall = colTwall
            End If

            ' bColumn enables the later deduction of the girder's overlap with the surrounding
            ' walls (girderQWall). Without it, girderQWall stays 0.
            If arrRule.Contains(sysDedDesc(37)) = True Then
                bColumn = True
            End If
        End If

        Dim interPoleLenArea As Double = 0.0
        Dim intertWallArea As Double = 0.0
        Dim interGrider As Double = 0.0
        Dim interBoardArea As Double = 0.0
        Dim girderQWall As Double = 0.0

        ' Non-rectangular faces are measured on the solid's face by GetWQMSubArea, which returns
        ' one area per kind of intersecting element.
        If isRect = False Then '不是矩形 计算出平均长度
            colOpenId = New Collection
            Dim decItemSub As decSubAreaInfo = GetWQMSubArea(curEle, decSolid, face, decItemOpen, colOpenId, countItem)
            calcResult.formula = sysDecorationCalcBase(119) & CTDbl(polygonLBWArea) & sysULSet(33) & CTDbl(decItemSub.InterPoleArea) _
                                 & sysULSet(34) & CTDbl(decItemSub.InterTWallArea) & sysULSet(35) & _
                                 CTDbl(decItemSub.InterQWallArea) & sysULSet(1) & _
                                 CTDbl(decItemSub.InterBoardArea) & sysULSet(2) & _
                                CTDbl(decItemSub.InterMcdArea) & sysULSet(37) & CTDbl(decItemSub.InterGirderArea) & sysULSet(36) & CTDbl(decItemSub.InterQQArea) & sysULSet(3) & _
                                CTDbl(decItemSub.InterTJXArea) & sysULSet(4) & CTDbl(decItemSub.InterStairArea) & sysULSet(5) & CTDbl(decItemSub.InterStepArea) & sysULSet(6) & _
                                    CTDbl(decItemSub.InterRampwayArea) & _
                                    sysULSet(7) & CTDbl(decItemSub.InterTYTGArea) & sysULSet(8) & _
                                    CTDbl(decItemSub.InterYXArea) & sysULSet(9) & CTDbl(decItemSub.InterYPArea) & sysULSet(10) & CTDbl(decItemSub.InterCTArea) & sysULSet(17) & CTDbl(decItemSub.InterGLArea) & sysULSet(11) & CTDbl(decItemSub.InterKTBArea)
            ' The net area is the polygon area minus every sub-area GetWQMSubArea reports. This
            ' branch writes into calcResult, while the rectangular branch writes into the ByRef
            ' result and formula.
            calcResult.result = polygonLBWArea - decItemSub.InterPoleArea - decItemSub.InterTWallArea - decItemSub.InterQWallArea _
                               - decItemSub.InterBoardArea - decItemSub.InterMcdArea - decItemSub.InterGirderArea _
                               - decItemSub.InterQQArea - decItemSub.InterTJXArea - decItemSub.InterStairArea _
                               - decItemSub.InterStepArea - decItemSub.InterRampwayArea - decItemSub.InterTYTGArea _
                               - decItemSub.InterYXArea - decItemSub.InterYPArea - decItemSub.InterCTArea - decItemSub.InterGLArea - decItemSub.InterKTBArea
        Else
            ' Only the first girder in glist is measured. With no girders, the branch below
            ' measures the current element's own graphic instead.
            If glist IsNot Nothing AndAlso glist.Count > 0 Then
                Dim griderEle As Element = glist(0)
                Dim griderOriginHeight As Integer = 0
                Dim griderHeight As Integer = 0 '主梁截面高度 包括楼板厚度 和包窗高度

                ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, griderEle, griderOriginHeight, griderHeight, PubModule.m_app)

                '主梁高度
                Dim decMoveLineBlock As GraphicsBlock = GetDecorateMoveToWallLocationLine(griderEle, curEle)
                '找到定位线
                Dim decLobj As GraphicsBlock = GetAreaObj(decMoveLineBlock, CInt(griderHeight / 2))
                Dim decObj As GraphicsBlock = Nothing
                ' decDisM starts at Integer.MaxValue, so the first parallel edge always wins the
                ' first comparison. If no edge is parallel, decObj stays Nothing when it is passed
                ' to the area helpers.
                Dim decDisM As Double = Integer.MaxValue
                If TypeOf decLobj Is PolyLineBlock Then
                    Dim spolyObj As PolyLineBlock = CType(decLobj, PolyLineBlock)
                    ' Walks the polyline edges pairwise. The final iteration joins ps(Length-2)
                    ' back to ps(0) to close the outline.
                    For i As Integer = 0 To spolyObj.ps.Length - 2
                        Dim tmpClineObj As GraphicsBlock = Nothing
                        If i < spolyObj.ps.Length - 2 Then
                            tmpClineObj = LayerObjectClass.ConstructGraphy(spolyObj.ps(i), spolyObj.ps(i + 1))
                        Else
                            tmpClineObj = LayerObjectClass.ConstructGraphy(spolyObj.ps(i), spolyObj.ps(0))
                        End If
                        ' Only edges parallel to the moved location line are candidates. The one
                        ' at the smallest absolute distance from CurGraphy becomes decObj.
                        If LayerObjectClass.IsParallelObj(tmpClineObj, decMoveLineBlock) Then
                            Dim tmpDis As Double = Math.Abs(GetTwoObjDist(tmpClineObj, CurGraphy))
                            If tmpDis < decDisM Then
                                decObj = tmpClineObj
                                decDisM = tmpDis
                            End If
                        End If
                    Next
                ElseIf TypeOf decLobj Is UnionBlock Then
                    ' For a union block, the same nearest-parallel rule is applied to each member
                    ' block.
                    Dim decUnion As UnionBlock = CType(decLobj, UnionBlock)
                    Dim tmpLst As New Collection
                    For Each decItee As GraphicsBlock In decUnion.data
                        If LayerObjectClass.IsParallelObj(decItee, decMoveLineBlock) Then
                            Dim tmpDis As Double = Math.Abs(GetTwoObjDist(decItee, CurGraphy))
                            If tmpDis < decDisM Then
                                decObj = decItee
                                decDisM = tmpDis
                            End If
                        End If
                    Next
                End If

                '计算柱，墙面积
                CalcSidePoleWallGirderArea(griderEle, decObj, colInterPole, colInterTWall, colInterGIrder, colInterBoard, interPoleLenArea, intertWallArea, interGrider, interBoardArea, colOpenId)
                ' Wall overlap is deducted only when the column rule is present. It is computed
                ' after the side intersections above have been accumulated into the same running
                ' totals.
                If bColumn = True Then
                    '和周围墙的交集
                    Dim basewalllst As Collection = Nothing
                    ' GetGirderOutWallArea fills basewalllst with the wall blocks it found and
                    ' returns the overlap area.
                    girderQWall = GetGirderOutWallArea(griderEle, decObj, colWall, basewalllst)
                    ' When no surrounding wall is found, the whole area object's area is taken as
                    ' the wall deduction and its intersections are measured on it. Otherwise each
                    ' wall block is measured in turn, adding to the same totals.
                    If basewalllst Is Nothing OrElse basewalllst.Count = 0 Then
                        girderQWall = decLobj.CalcArea
                        CalcPoleWallGirderArea(griderEle, decLobj, False, colInterPole, colInterTWall, colInterGIrder, colInterBoard, interPoleLenArea, intertWallArea, interGrider, interBoardArea, colOpenId)
                    Else
                        For Each decI As GraphicsBlock In basewalllst
                            CalcPoleWallGirderArea(griderEle, decI, False, colInterPole, colInterTWall, colInterGIrder, colInterBoard, interPoleLenArea, intertWallArea, interGrider, interBoardArea, colOpenId)
                        Next
                    End If
                End If
            Else
                ' Without a girder, intersections are measured against the current element's own
                ' graphic.
                CalcSidePoleWallGirderArea(curEle, CurGraphy, colInterPole, colInterTWall, colInterGIrder, colInterBoard, interPoleLenArea, intertWallArea, interGrider, interBoardArea, colOpenId)
            End If

            ' Each value is divided by 1000 for metres or by 1000 * 1000 for square metres, so the
            ' formula reads in the same units as result.
            formula = sysDecorationCalcBase(144) & CTDbl(girderBWHeight / 1000) & sysDecorationCalcLenSymbol & _
                  CTDbl(len / 1000) & sysULSet(13) & CTDbl(girderQWall / 1000 / 1000) & sysULSet(33) & CTDbl(interPoleLenArea / 1000 / 1000) & _
                  sysULSet(34) & CTDbl(intertWallArea / 1000 / 1000) & sysULSet(37) & CTDbl(interGrider / 1000 / 1000) & _
                  sysULSet(1) & CTDbl(interBoardArea / 1000 / 1000)
            ' Gross height times length, minus all deductions, converted from mm² to m². Example:
            ' height 500 and length 3000 with 300000 deducted give (1500000 - 300000) / 1000000 =
            ' 1.2.
            result = (girderBWHeight * len - girderQWall - interPoleLenArea - intertWallArea - interGrider - interBoardArea) / 1000 / 1000
        End If
        ' Runs on both paths, using whatever ids colOpenId gathered.
        GetDedectionsCheckContent(curEle, colOpenId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    '''  柱子包闻算量 包括转角
    ''' </summary>
    ''' <remarks>
    ''' 1.门窗需要扣
    '''  
    ''' </remarks>
    Private Sub CalcPoleBaoWenArea(len As Double, decorateHeight As Double, polygonZBWArea As Double, isRect As Boolean, arrRule As ArrayList, boardPly As Double, girderArea As Double, QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' The board thickness and girder area stay 0 unless their rule is present, so the formula
        ' and result below leave them out.
        Dim decBoardPly As Double = 0.0
        Dim girderVol As Double = 0.0
        Dim colNames As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(sysDecorationCalcBase(115)) = True OrElse arrRule.Contains(strFloor) Then
                decBoardPly = boardPly
                '获取id
                For Each item As Integer In QM3DCheckIdClass.colBoard
                    ' Collection.Contains checks keys, and each id is keyed by its text. An id
                    ' listed under both boards and girders is therefore recorded once.
                    If colNames.Contains(item) = False Then
                        colNames.Add(item, item.ToString)
                    End If
                Next
            End If
            If arrRule.Contains(sysDecorationCalcBase(111)) = True Then
                girderVol = girderArea
                For Each item As Integer In QM3DCheckIdClass.colgirder
                    If colNames.Contains(item) = False Then
                        colNames.Add(item, item.ToString)
                    End If
                Next
            End If
        End If
        ' For non-rectangular shapes the polygon area is used as given, with no board or girder
        ' deduction.
        If isRect = False Then '不是矩形 计算出平均长度
            calcResult.formula = sysDecorationCalcBase(119) & CTDbl(polygonZBWArea)
            calcResult.result = polygonZBWArea
        Else
            calcResult.formula = sysDecorationCalcBase(145) & CTDbl(len / 1000) & sysDecorationCalcLenSymbol & _
                 CTDbl(decorateHeight / 1000) & sysDecorationCalcSubTroy & _
                 CTDbl(decBoardPly / 1000) & sysULSet(13) & CTDbl(girderVol / 1000 / 1000)

            ' Example: len 2000, height 3000, board 100 and no girder give 2000 * 2900 / 1000000 =
            ' 5.8.
            calcResult.result = len * (decorateHeight - decBoardPly) / 1000 / 1000 - girderVol / 1000 / 1000
        End If
        ' Passes the board and girder ids collected above, which is empty when neither rule
        ' applies.
        GetDedectionsCheckContent(curEle, colNames, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    '''  柱子包闻算量 包括转角
    ''' </summary>
    ''' <remarks>
    ''' 1.门窗需要扣
    '''  
    ''' </remarks>
    Private Sub CalcPoleBaoWenVol(len As Double, decorateHeight As Double, polygonZBWArea As Double, isRect As Boolean, arrRule As ArrayList, boardPly As Double, _
                               girderArea As Double, QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CalcResult, ByRef result As Double, ByRef formula As String, ByVal countItem As String)
        ' Uses the same rules and arithmetic as CalcPoleBaoWenArea, but returns its values through
        ' the ByRef result and formula. Only the deduction check content goes into calcResult.
        Dim decBoardPly As Double = 0.0
        Dim girderVol As Double = 0.0
        Dim colNames As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(sysDecorationCalcBase(115)) = True OrElse arrRule.Contains(strFloor) Then
                decBoardPly = boardPly
                '获取id
                For Each item As Integer In QM3DCheckIdClass.colBoard
                    If colNames.Contains(item) = False Then
                        colNames.Add(item, item.ToString)
                    End If
                Next
            End If
            If arrRule.Contains(sysDecorationCalcBase(111)) = True Then
                girderVol = girderArea
                For Each item As Integer In QM3DCheckIdClass.colgirder
                    If colNames.Contains(item) = False Then
                        colNames.Add(item, item.ToString)
                    End If
                Next
            End If
        End If
        If isRect = False Then '不是矩形 计算出平均长度
            formula = sysDecorationCalcBase(119) & CTDbl(polygonZBWArea)
            result = polygonZBWArea
        Else
            formula = sysDecorationCalcBase(145) & CTDbl(len / 1000) & sysDecorationCalcLenSymbol & _
                 CTDbl(decorateHeight / 1000) & sysDecorationCalcSubTroy & _
                 CTDbl(decBoardPly / 1000) & sysULSet(13) & CTDbl(girderVol / 1000 / 1000)

            ' Example: len 1500, height 2800, board 120 and a girder area of 90000 give 1500 *
            ' 2680 / 1000000 - 0.09 = 3.93.
            result = len * (decorateHeight - decBoardPly) / 1000 / 1000 - girderVol / 1000 / 1000
        End If
        GetDedectionsCheckContent(curEle, colNames, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    Private Sub CalcWQFS(len As Double, WallHeight As Double, polygonWQFSArea As Double, _
                         isRect As Boolean, arrRule As ArrayList, PolePartLen As Double, _
                         DoorArea As Double, DoorWindowAreaFormula As String, doorParam As Collection,
                         windowsPapram As Collection, bayWindowArea As Double, bayWindowFormula As String, QM3DCheckIdClass As QM3DCheckIdClass, _
                         ByRef calcResult As CalcResult, ByVal countItem As String)
        ' The deductions stay at zero or empty unless their rule is present in arrRule.
        Dim decPolePartLen As Double = 0.0
        Dim decDoorArea As Double = 0.0
        Dim decDoorWinFormula As String = String.Empty
        Dim bayformula As String = String.Empty
        Dim bDoorWindow As Boolean = False
        Dim bayWindow As Boolean = False

        Dim colNames As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' The pole-side length is added to len, extending the wall length rather than reducing
            ' it.
            If arrRule.Contains(sysDecorationCalcBase(128)) = True Then
                decPolePartLen = PolePartLen

                For Each item As Integer In QM3DCheckIdClass.colPoleSide
                    If colNames.Contains(item) = False Then
                        colNames.Add(item, item.ToString)
                    End If
                Next
            End If

            ' The door/window rule brings in DoorArea and both formula fragments, and records the
            ' door and window ids.
            If arrRule.Contains(sysDecorationCalcDoorWindow) = True Then
                decDoorArea = DoorArea

                decDoorWinFormula = DoorWindowAreaFormula
                bayformula = bayWindowFormula
                bDoorWindow = True
                For Each Item As Integer In QM3DCheckIdClass.colMCD
                    If colNames.Contains(Item) = False Then
                        colNames.Add(Item, Item.ToString)
                    End If
                Next
            End If

            ' The bay-window rule only sets a flag. Holes are added back further down only when
            ' both this flag and bDoorWindow are set.
            If arrRule.Contains(sysDedDesc(17)) = True Then
                bayWindow = True
                For Each Item As Integer In QM3DCheckIdClass.colMCD
                    If colNames.Contains(Item) = False Then
                        colNames.Add(Item, Item.ToString)
                    End If
                Next
            End If
        End If

        ' calcResult is reset here. For a rectangular shape without both rules, it therefore ends
        ' with an empty formula and zero.
        calcResult.formula = ""
        calcResult.result = 0

        Dim strAreaFormula As String = sysDecorationCalcBase(110) & CTDbl(len / 1000) & sysULSet(32) &
                                CTDbl(decPolePartLen / 1000) & sysDecorationCalcSubTroy &
                                CTDbl(WallHeight / 1000) & decDoorWinFormula & bayformula
        ' bayWindowArea is subtracted here whatever the rules say. Example: len 3000, no pole
        ' part, height 2800, door area 1890000 and bay 0 give (8400000 - 1890000) / 1000000 =
        ' 6.51.
        Dim decValue As Double = ((len + decPolePartLen) * WallHeight - decDoorArea - bayWindowArea) / 1000 / 1000
        If bDoorWindow = True Then
            If bayWindow = True Then
                '计算洞口
                Dim decdoorList As Collection = Nothing
                Dim decWindowList As Collection = Nothing
                Dim strHoblesDoorWindowFormula As String = String.Empty
                Dim decHolesVol As Double = 0.0
                decdoorList = New Collection
                decWindowList = New Collection
                Dim tmpHeight As Double = 0.0 '洞口高度

                '汇总所有的洞口信息
                If doorParam IsNot Nothing AndAlso doorParam.Count > 0 Then
                    ' doorParam is read in groups of 4 and each entry is copied with its derived
                    ' height. For 2100, 900 and 100 the height is (2100 - 100) / 2 = 1000.
                    For i As Integer = 1 To doorParam.Count Step 4
                        tmpHeight = (doorParam(i) - doorParam(i + 2)) / 2 '长-下调值/2
                        decdoorList.Add(doorParam(i))
                        decdoorList.Add(doorParam(i + 1))
                        decdoorList.Add(doorParam(i + 2))
                        decdoorList.Add(tmpHeight)
                    Next
                End If
                If windowsPapram IsNot Nothing AndAlso windowsPapram.Count > 0 Then
                    ' windowsPapram is stepped in groups of 5, but only the first 4 values of each
                    ' group are read. The fourth value is stored last, after the derived height.
                    For i2 As Integer = 1 To windowsPapram.Count Step 5
                        tmpHeight = (windowsPapram(i2) - windowsPapram(i2 + 2)) / 2 '长-下调值/2
                        decWindowList.Add(windowsPapram(i2))
                        decWindowList.Add(windowsPapram(i2 + 1))
                        decWindowList.Add(windowsPapram(i2 + 2))
                        decWindowList.Add(tmpHeight)
                        decWindowList.Add(windowsPapram(i2 + 3))
                    Next
                End If

                Dim doorFormula As String
                doorFormula = ReturnDoorFormula(decdoorList)
                Dim windowFormula As String
                windowFormula = ReturnWindowFormula(decWindowList)
                If decdoorList IsNot Nothing Then
                    For i3 As Integer = 1 To decdoorList.Count Step 4
                        ' Hole area is the derived height times the second value. With the door
                        ' above this is 1.0 * 0.9 = 0.9 m². Each value passes through CInt before
                        ' dividing.
                        decHolesVol += CInt(decdoorList(i3 + 3)) / 1000 * CInt(decdoorList(i3 + 1)) / 1000
                    Next
                    If doorFormula.Length > 0 Then
                        ' Substring drops the formula's last character, which is the trailing
                        ' separator from ReturnDoorFormula.
                        strHoblesDoorWindowFormula += sysConcreteCalcBase(59) & doorFormula.Substring(0, doorFormula.Length - 1) & sysDecorationCalcSubRoundBracket
                    End If
                End If

                If decWindowList IsNot Nothing Then
                    For i4 As Integer = 1 To decWindowList.Count Step 5
                        ' Windows use the derived height times the difference between the second
                        ' value and the fifth stored value.
                        decHolesVol += CInt(decWindowList(i4 + 3)) / 1000 * (CInt(decWindowList(i4 + 1)) / 1000 - CInt(decWindowList(i4 + 4)) / 1000)
                    Next
                    If windowFormula.Length > 0 Then
                        strHoblesDoorWindowFormula += sysConcreteCalcBase(60) & windowFormula.Substring(0, windowFormula.Length - 1) & sysDecorationCalcSubRoundBracket
                    End If
                End If
                If strHoblesDoorWindowFormula IsNot Nothing AndAlso strHoblesDoorWindowFormula.Length > 0 Then
                    ' Removes a trailing sysConcreteCalcBase(6) so the joined formula does not end
                    ' with that symbol.
                    If strHoblesDoorWindowFormula.Substring(strHoblesDoorWindowFormula.Length - 1, 1) = sysConcreteCalcBase(6) Then
                        strHoblesDoorWindowFormula = strHoblesDoorWindowFormula.Substring(0, strHoblesDoorWindowFormula.Length - 1)
                    End If
                End If
                ' Non-rectangular shapes add no hole area, because the polygon area replaces the
                ' result below anyway.
                If isRect = False Then
                    strHoblesDoorWindowFormula = ""
                    decHolesVol = 0
                End If
                If strHoblesDoorWindowFormula.Length > 0 Then
                    calcResult.formula = strAreaFormula & sysConcreteCalcBase(6) & strHoblesDoorWindowFormula
                Else
                    calcResult.formula = strAreaFormula
                End If

                ' Hole area is added back to decValue, which already subtracted DoorArea and
                ' bayWindowArea.
                calcResult.result = decValue + decHolesVol
            End If
        End If

        ' For non-rectangular shapes, the polygon area replaces every value computed above.
        If isRect = False Then
            calcResult.formula = sysDecorationCalcBase(119) & CTDbl(polygonWQFSArea)
            calcResult.result = polygonWQFSArea
        End If
        GetDedectionsCheckContent(curEle, colNames, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Setup runs first, in a fixed order, before the Select Case: positions, intersect components,
    ''' intersecting insulation elements, then hole conditions and precision. The type-specific
    ''' routine chosen below runs afterwards.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)
        InitIntersectComponent()
        GetAllBaoWenInterElems(PubModule.m_doc, curEle)
        linearDecoHoleCondition = GetlinearDecoHoleCondition()
        GetConditionValue(HoleCon, DedMcmPRECISION, DedMcmPRECISIONQD)
        Select Case curValue.cptClass
            Case strBwZBW
                ' The first four kinds read the thickness from the element type's revitTypePly
                ' parameter.
                BaoWenPly = RevitDBOClass.GetPropertyValue(curEle.Document.GetElement(curEle.GetTypeId), revitTypePly, curEle.Document)
                CalcZBWC()
            Case strBwTBW
                BaoWenPly = RevitDBOClass.GetPropertyValue(curEle.Document.GetElement(curEle.GetTypeId), revitTypePly, curEle.Document)
                CalcTBWC()
            Case strBwGirder
                BaoWenPly = RevitDBOClass.GetPropertyValue(curEle.Document.GetElement(curEle.GetTypeId), revitTypePly, curEle.Document)
                CalcGirderBW1()
            Case strBwPole
                BaoWenPly = RevitDBOClass.GetPropertyValue(curEle.Document.GetElement(curEle.GetTypeId), revitTypePly, curEle.Document)
                CalcPoleBWC1()
            Case strBwWQFS
                If TypeOf curEle Is Wall Then
                    Dim decWall As Wall = CType(curEle, Wall)
                    ' For WQFS the thickness is half the wall width. Revit widths are in feet, and
                    ' 304.8 converts them to millimetres, so 0.656168 ft gives 200 mm and a
                    ' thickness of 100. For a non-wall element, BaoWenPly is not set here.
                    BaoWenPly = CInt(decWall.Width * 304.8 / 2)
                End If
                CalcWQFS()
        End Select
    End Sub
End Class
