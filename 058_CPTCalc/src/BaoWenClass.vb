' Computes an area for a wall face and appends both a readable formula and a numeric value to the
' CalcResult passed by reference. Rule keys in arrRule, each built from MFno and a digit string,
' decide which neighbouring element collections take part in the deductions. Per-wall sub-element
' data come from Getgirder, and overlap lengths come from CalcPoleLen and CalcWallLen. An average
' deduction height comes from GetDecorateAverGirderBoardPly, and these calls share the
' decInterInfo, colMCDID and addIds state they fill in turn. For non-rectangular faces the result
' is replaced by a polygon area minus the per-category areas from GetWQMSubArea, and the collected
' element IDs are then recorded through GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports CadLib.FormulaClass
Imports CptLib
Imports CptLib.Formula.FormulaCalculate
Imports GeometryLib

Partial Public Class BaoWenClass

   Inherits BaoWenDecorateBase
   ''' <summary>
   ''' Shared code passed with a digit string to ChangeCltTypeString to form the rule keys looked up
   ''' in arrRule, so changing it changes which keys match.
   ''' </summary>
   Public Shared MFno As Integer = 604


   Private intoutUpHeight As Double = 0
   Private intOutDownheight As Double = 0


   Private linearDecoHoleCondition As Double

   Private colWallLB As Microsoft.VisualBasic.Collection = Nothing
   Private colBayWindow As Microsoft.VisualBasic.Collection = Nothing
   Private colLineBaowen As Microsoft.VisualBasic.Collection = Nothing
   Private colQQ As Microsoft.VisualBasic.Collection = Nothing
   Private colCT As Microsoft.VisualBasic.Collection = Nothing
   Private colRoom As Microsoft.VisualBasic.Collection = Nothing
   Private BaoWenPly As Double = 0
   ''' <summary>
   ''' Lengths and heights are handled as millimetres: the formula text divides lengths by 1000 and
   ''' areas by 1000 twice. doorArea is indexed by wall position, so it needs at least
   ''' wallList.Count entries when the door-window rule is on.
   ''' </summary>
   Private Sub CalcQWallBaoWenArea1(ByVal decSolid As Solid, ByVal face As Face, ByVal baowenGraphy As CadLib.GraphicsBlock,
                                    ByVal wallList As List(Of Wall), ByVal len() As Double, ByVal wallHeight() As Double, ByVal polygonZQBWArea As Double,
                                    ByVal baowenLen As Double, ByVal baowenHeight As Double, ByVal colWallParam As Microsoft.VisualBasic.Collection,
                                    ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal poleLen() As Double, ByVal tWallLen() As Double,
                                    ByVal doorArea() As Double, ByVal bayWindowArea As Double,
                                    ByVal qWallLen() As Double, ByVal doorWindowAreaFormula As String, ByVal bayWindowFormula As String,
                                    ByVal qm3DCheckIdInfo As QM3DCheckIdClass, ByRef calcResult As CalcResult, ByVal countItem As String)


      ' Only the collections whose rule is enabled are set here, and this same instance is later
      ' handed to the overlap calculations and to GetWQMSubArea.
      Dim decInterInfo As New decInterElem
      ' Keyed by the ID as a string, so Contains checks before Add keep each element ID once.
      Dim colMCDID As New Microsoft.VisualBasic.Collection
      Dim poleCalc As Boolean = False '是否计算立柱和墙肚子重叠
      Dim twallCalc As Boolean = False '是否计算墙垛子和墙肚子重叠
      Dim boardCalc As Boolean = False  '是否计算板
      Dim mcdCalc As Boolean = False  '是否计算门窗
      Dim gridCalc As Boolean = False  '是否计算柱子
      Dim doorWindowAreaF As String = String.Empty
      Dim bayWindowF As String = String.Empty
      Dim colFloorNew As Microsoft.VisualBasic.Collection = Nothing
      Dim colGirderNew As Microsoft.VisualBasic.Collection = Nothing

      ' Rule "0" enables poles, "1" the TWall collection, "2" or "4" floors, "3" doors and windows
      ' with their formulas, "10" girders, "5" the QWall collection, and "6" or "8" only switch on
      ' the board shrink sum.
      If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
         If arrRule.Contains(ChangeCltTypeString(MFno, "0")) Then
            poleCalc = True
            decInterInfo.ColInterPole = colPole
         End If
         If arrRule.Contains(ChangeCltTypeString(MFno, "1")) Then
            twallCalc = True
            decInterInfo.ColInterTWall = colTwall
         End If
         ' colFloorNew stays Nothing unless rule "2" or "4" is present, which controls what
         ' GetDecorateAverGirderBoardPly receives.
         If arrRule.Contains(ChangeCltTypeString(MFno, "2")) OrElse arrRule.Contains(ChangeCltTypeString(MFno, "4")) Then
            colFloorNew = colFloor
            decInterInfo.ColInterBoard = colFloor
         End If
         If arrRule.Contains(ChangeCltTypeString(MFno, "3")) Then
            decInterInfo.ColInterMcd = colMCD
            ' The door and window formula texts are kept only under rule "3", so without it the
            ' appends near the end add nothing.
            doorWindowAreaF = doorWindowAreaFormula
            bayWindowF = bayWindowFormula
            mcdCalc = True
         End If
         If arrRule.Contains(ChangeCltTypeString(MFno, "10")) Then
            colGirderNew = colGirder
            decInterInfo.ColInterGirder = colGirder
            gridCalc = True
         End If

         If arrRule.Contains(ChangeCltTypeString(MFno, "5")) Then
            decInterInfo.ColInterQWall = colQwall
         End If

         If arrRule.Contains(ChangeCltTypeString(MFno, "6")) OrElse arrRule.Contains(ChangeCltTypeString(MFno, "8")) Then
            boardCalc = True
         End If
      End If

      '获取每面墙的子图元及其厚度
      'wallList：墙元素
      Dim wallVSub(wallList.Count)() As Integer
      ' Each jagged array is declared with upper bound wallList.Count, giving Count+1 slots; slot
      ' i belongs to wallList(i) and the extra slot stays Nothing.
      Dim wallISub(wallList.Count)() As Integer
      Dim wallZSub(wallList.Count)() As Double
      Dim wallISolid(wallList.Count)() As Integer
      Dim wallHSub(wallList.Count)() As Double
      Dim wallTWallLen(wallList.Count)() As Double
      Dim wallQWallLen(wallList.Count)() As Double
      Dim wallQQLen(wallList.Count)() As Double
      Dim wallBoardLen(wallList.Count)() As Double
      Dim col As Microsoft.VisualBasic.Collection = Nothing

      If Not wallList Is Nothing AndAlso wallList.Count > 0 Then
         For i As Integer = 0 To wallList.Count - 1
            Dim eWall As Wall = wallList(i)
            If Not eWall Is Nothing Then
               Dim baowenGeo As CadLib.GraphicsBlock = Nothing
               If Not colWallParam Is Nothing AndAlso colWallParam.Count > 0 Then
                  ' When colWallParam has entries, walls without an entry keyed by their ID are
                  ' skipped and their slots stay Nothing. When it is empty, baowenGeo stays
                  ' Nothing and Getgirder is not called either.
                  If Not colWallParam.Contains(CStr(eWall.Id.IntegerValue)) Then Continue For
                  Dim colWallParam1 As Microsoft.VisualBasic.Collection = colWallParam(CStr(eWall.Id.IntegerValue))
                  ' Collection indexes are 1-based, so Item(2) is the second stored value for this
                  ' wall.
                  If Not colWallParam1 Is Nothing AndAlso colWallParam1.Count > 0 Then baowenGeo = colWallParam1.Item(2)
               End If

               ' Results go into slot i of each array, while col and colMCDID are shared across
               ' all walls.
               If Not baowenGeo Is Nothing Then Getgirder(colGirder, decInterInfo.ColInterPole, colTwall, baowenGeo, eWall,
                                                             wallVSub(i), wallISub(i), wallZSub(i), wallISolid(i),
                                                             wallHSub(i), wallTWallLen(i), wallQWallLen(i), wallQQLen(i),
                                                             wallBoardLen(i), col, colMCDID,
                                                             countItem)

            End If
         Next
      End If

      '********************计算收缩量：将所有墙元素的侧面投影，加上墙垛子和墙肚子的左边收缩量***********************
      '计算墙个数

      Dim curshrinkLen As Double = 0
      ' The shrink sum runs only when rule "6" or "8" is on, and walls whose wallZSub slot was
      ' never filled are passed over.
      For j As Integer = 0 To wallList.Count - 1
         If boardCalc = True Then
            '取墙的板元素信息
            If Not wallZSub Is Nothing AndAlso wallZSub.Length > 0 AndAlso Not wallZSub(j) Is Nothing Then
               For i As Integer = 0 To wallZSub(j).Length - 1
                  Dim shrinkLen As Double = wallVSub(j)(i) - wallISub(j)(i)
                  Dim poleLen1 As Double = 0 '墙肚子和立柱重叠量
                  If poleCalc = True Then poleLen1 = wallHSub(j)(i)
                  Dim twallLen1 As Double = 0 '墙肚子和墙垛子重叠量
                  If twallCalc = True Then twallLen1 = wallTWallLen(j)(i)
                  Dim wallLen1 As Double = 0 '墙肚子和墙重叠量
                  Dim boardLen1 As Double = 0 '墙和板重叠量
                  ' The wall and board overlap terms enter the sum only when the girder rule "10"
                  ' is on.
                  If gridCalc = True Then
                     wallLen1 = wallQWallLen(j)(i)
                     boardLen1 = wallBoardLen(j)(i)
                  End If
                  ' Example: wallZSub 200, wallISolid 3000 and no overlaps add 600,000, which
                  ' shows as 0.6 after the two divisions by 1000.
                  curshrinkLen += wallZSub(j)(i) * (wallISolid(j)(i) - poleLen1 - twallLen1 - wallLen1) - boardLen1
               Next
            End If
         End If
      Next

      '***********************计算墙洞的图元的面积
      '计算墙个数
      If Not wallList Is Nothing AndAlso wallList.Count > 0 Then
         Dim poleLen1 As Double = 0 '墙肚子和立柱重叠量
         Dim doorArea1 As Double = 0
         Dim twallLen1 As Double = 0 '墙肚子和墙垛子重叠量
         Dim wallLen1 As Double = 0 '墙肚子和墙重叠量
         ' Door areas add up per wall, while the ID loop repeats per wall but adds each ID once
         ' because of the Contains check.
         For i As Integer = 0 To wallList.Count - 1
            If mcdCalc Then
               doorArea1 += doorArea(i)
               For Each mcdId As Integer In qm3DCheckIdInfo.colMCD
                  If Not colMCDID.Contains(CStr(mcdId)) Then colMCDID.Add(mcdId, mcdId.ToString())
               Next
            End If
         Next
         ' The bay window area is added once, not per wall.
         If mcdCalc Then doorArea1 += bayWindowArea
         '取重叠图元信息

         '计算立柱长度
         Dim colOverObj As New List(Of OverObjClass)
         Dim addPolygon() As CadLib.GraphicsBlock = Nothing
         Dim addembedLen As Double = 0
         Dim addTwallTlen As Double = 0
         Dim addWallTLen As Double = 0
         Dim addIds As New List(Of Integer)
         ' The pole call and both wall calls pass the same addPolygon, addIds and colOverObj, so
         ' state filled by one call is visible to the next. addIds also reaches
         ' GetDecorateAverGirderBoardPly.
         poleLen1 = CalcPoleLen(decInterInfo.ColInterPole, curEle, baowenGraphy, addPolygon, addIds, colOverObj, addembedLen, colMCDID)
         '计算墙长度
         twallLen1 = CalcWallLen(decInterInfo.ColInterTWall, curEle, baowenGraphy, addPolygon, addIds, colOverObj, addTwallTlen, colMCDID)
         wallLen1 = CalcWallLen(decInterInfo.ColInterQWall, curEle, baowenGraphy, addPolygon, addIds, colOverObj, addWallTLen, colMCDID)


         Dim colFaceFormula As String = "" '记录保温板扣减的公式

         ' This branch takes its reference element from wallList(0), while the other branch uses
         ' curEle.
         Dim averDecorateBoardPly As Double = GetDecorateAverGirderBoardPly(wallList(0), baowenGraphy, colGirderNew, colFloorNew, colPole, colWall,
                                                                            lineDecoUpheight, lineDecoDownheight, colFaceFormula, colMCDID, addIds)
         ' Every piece ends with a minus sign so the door texts can follow; the trailing sign is
         ' removed afterwards.
         calcResult.formula &= $"{CTDbl(baowenLen / 1000)}-{CTDbl(poleLen1 / 1000)}-{CTDbl(twallLen1 / 1000)}-{CTDbl(wallLen1 / 1000)}-{CTDbl(baowenHeight / 1000)}{colFaceFormula}+{CTDbl(curshrinkLen / 1000 / 1000)}-{CTDbl(addembedLen / 1000 / 1000)}-{CTDbl(addTwallTlen / 1000 / 1000)}-{CTDbl(addWallTLen / 1000 / 1000)}-"
         ' CLng rounds each factor to whole millimetres before multiplying. Example: length 3000,
         ' pole 200, height 2800 and ply 100 give 2800 × 2700 = 7,560,000, which is 7.56. A door
         ' area of 1,500,000 then takes 1.5 off, and the shrink sum is added.
         calcResult.result += ((CLng(baowenLen - poleLen1 - twallLen1 - wallLen1) * CLng(baowenHeight - averDecorateBoardPly) - CLng(addembedLen + addTwallTlen + addWallTLen)) / 1000 / 1000 - doorArea1 / 1000 / 1000 + curshrinkLen / 1000 / 1000)
      Else
         Dim colOverObj As New List(Of OverObjClass)
         Dim addPolygon() As CadLib.GraphicsBlock = Nothing
         Dim addembedLen As Double = 0
         Dim addTwallTlen As Double = 0
         Dim addWallTLen As Double = 0
         Dim addIds As New List(Of Integer)
         ' With no walls there is no door, bay window or shrink term, and the factors are used
         ' without CLng rounding.
         Dim poleLen1 As Double = CalcPoleLen(decInterInfo.ColInterPole, curEle, baowenGraphy, addPolygon, addIds, colOverObj, addembedLen, colMCDID)
         '计算墙长度
         Dim twallLen1 As Double = CalcWallLen(decInterInfo.ColInterTWall, curEle, baowenGraphy, addPolygon, addIds, colOverObj, addTwallTlen, colMCDID)
         Dim wallLen1 As Double = CalcWallLen(decInterInfo.ColInterQWall, curEle, baowenGraphy, addPolygon, addIds, colOverObj, addWallTLen, colMCDID)


         Dim colFaceFormula As String = "" '记录保温板扣减的公式

         Dim averDecorateBoardPly As Double = GetDecorateAverGirderBoardPly(curEle, baowenGraphy, colGirderNew, colFloorNew, colPole, colWall,
                                                                            lineDecoUpheight, lineDecoDownheight, colFaceFormula, colMCDID, addIds)

         calcResult.formula &= $"{CTDbl(baowenLen / 1000)}-{CTDbl(poleLen1 / 1000)}-{CTDbl(twallLen1 / 1000)}-{CTDbl(wallLen1 / 1000)}-{CTDbl(baowenHeight / 1000)}{colFaceFormula}-{CTDbl(addembedLen / 1000 / 1000)}-{CTDbl(addTwallTlen / 1000 / 1000)}-{CTDbl(addWallTLen / 1000 / 1000)}"
         calcResult.result += ((baowenLen - poleLen1 - twallLen1 - wallLen1) * (baowenHeight - averDecorateBoardPly) - addembedLen - addTwallTlen - addWallTLen) / 1000 / 1000
         ' The door formulas are cleared so no door text is appended for this branch.
         doorWindowAreaF = String.Empty
         bayWindowF = String.Empty
      End If

      If Not doorWindowAreaF Is Nothing AndAlso doorWindowAreaF.Length > 0 Then
         calcResult.formula &= $"{doorWindowAreaF}-"
      End If

      If Not bayWindowF Is Nothing AndAlso bayWindowF.Length > 0 Then
         calcResult.formula &= $"{bayWindowF}-"
      End If
      '如果最后一位是减号-，则删掉
      If calcResult.formula.Length > 0 AndAlso calcResult.formula.EndsWith("-") Then calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)

      '判断是否不是矩形的,并且是剪力墙上面开的门洞

      '其他损耗的通用计算公式为：保温面积=保温实体面积-(扣减柱+扣减墙垛+扣减墙+扣减板+扣减门窗+扣减构件) 
      If isRect = False Then
         ' The ID collection is reset, so only IDs that GetWQMSubArea adds are reported for a
         ' non-rectangular face.
         colMCDID = New Microsoft.VisualBasic.Collection
         Dim subInfo As decSubAreaInfo = Me.GetWQMSubArea(curEle, decSolid, face, decInterInfo, colMCDID, countItem)
         calcResult.formula = $"{CTDbl(polygonZQBWArea)}-{CTDbl(subInfo.InterPoleArea)}-{CTDbl(subInfo.InterTWallArea)}-{CTDbl(subInfo.InterQWallArea)}-{CTDbl(subInfo.InterBoardArea)}-{CTDbl(subInfo.InterMcdArea)}-{CTDbl(subInfo.InterGirderArea)}-{CTDbl(subInfo.InterQQArea)}-{CTDbl(subInfo.InterTJXArea)}" &
            $"-{CTDbl(subInfo.InterStairArea)}-{CTDbl(subInfo.InterStepArea)}-{CTDbl(subInfo.InterRampwayArea)}-{CTDbl(subInfo.InterTYTGArea)}-{CTDbl(subInfo.InterYXArea)}-{CTDbl(subInfo.InterYPArea)}-{CTDbl(subInfo.InterCTArea)}-{CTDbl(subInfo.InterGLArea)}-{CTDbl(subInfo.InterKTBArea)}"
         ' Plain assignment replaces the accumulated result and formula with the polygon area
         ' minus every category area in subInfo.
         calcResult.result = polygonZQBWArea - subInfo.InterPoleArea - subInfo.InterTWallArea - subInfo.InterQWallArea - subInfo.InterBoardArea - subInfo.InterMcdArea - subInfo.InterGirderArea - subInfo.InterQQArea - subInfo.InterTJXArea -
            subInfo.InterStairArea - subInfo.InterStepArea - subInfo.InterRampwayArea - subInfo.InterTYTGArea - subInfo.InterYXArea - subInfo.InterYPArea - subInfo.InterCTArea - subInfo.InterGLArea - subInfo.InterKTBArea
      End If

      '添加图元编辑信息
      GetDedectionsCheckContent(curEle, colMCDID, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
   End Sub
End Class
