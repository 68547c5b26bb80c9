' Computes the side-surface area of a circular column as circumference times height, then
' subtracts the overlaps with other building elements that the active rule codes select.
' CalcGZZCircleArea fills a PoleAreaInterElem from the class-level element collections according
' to the codes in arrRule. It then takes one of two paths. When a rebar-type intersection was
' found, or the element is a generic model, it subtracts per-type areas from GetPoleSubArea, which
' it uses as square meters. Otherwise it chains the wall, girder/board and wall/MCD overlap
' helpers, which work in square millimeters. CalcGZZCircleJSJ adds a fixed 3600 to the perimeter
' and deducts only girder and floor overlaps, and both methods write a readable formula and a
' numeric result into calcResult.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GeometryClass
Imports GeometryClass.Geometry
Imports Operations.RevitOp
Imports System.Math
Imports Microsoft.VisualBasic

Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Geometry comes from the class members curEle and height rather than from elem and zcHeight.
    ''' Radius and height are in millimeters and the result is in square meters, so radius 300 and
    ''' height 3000 give 300*3.14*2*3000/1000/1000 = 5.652 before deductions.
    ''' </summary>
    Private Sub CalcGZZCircleArea(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal radius As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList,
                                  ByVal mbGirderCondition As Double, ByVal colLJYParam As Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' Each rule code below fills one member of this holder; members for codes not present in
        ' arrRule keep their default value.
        Dim interElemArea As New PoleAreaInterElem                              '相交构件类
        Dim isCalc As Boolean = False
        Dim colInterWall As Collection = Nothing                                '相交墙
        Dim colInterGirder As Collection = Nothing                              '相交梁
        ' The same collection is handed to every deduction helper in both branches, so
        ' GetDedectionsCheckContent at the end sees all deducted bodies together.
        Dim colDedection As New Collection                                      '扣减集合

        '''''粉刷层厚度
        Dim fsThinkness As Double = CalcCoverLB(curEle, False)
        Dim isQDY As Boolean = False
        ' With a null or empty rule list nothing is filled, isCalc stays False, and the else
        ' branch runs unless isGenericModel is set.
        If (Not arrRule Is Nothing AndAlso arrRule.Count > 0) Then
            If (arrRule.Contains("5590")) Then
                ' Codes that go through FilterIntersectElement keep only elements that intersect
                ' curEle, and any non-empty result switches the calculation to the GetPoleSubArea
                ' path through isCalc.
                interElemArea.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If (Not interElemArea.colInterZM Is Nothing AndAlso interElemArea.colInterZM.Count > 0) Then
                    isCalc = True '/2144/
                End If
            End If
            If (arrRule.Contains("4532")) Then
                interElemArea.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If (Not interElemArea.colInterZD Is Nothing AndAlso interElemArea.colInterZD.Count > 0) Then
                    isCalc = True '/2144/

                End If
            End If
            If (arrRule.Contains("4470")) Then
                interElemArea.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If (Not interElemArea.colInterMTJ Is Nothing AndAlso interElemArea.colInterMTJ.Count > 0) Then
                    isCalc = True '/2144/

                End If
            End If
            If (arrRule.Contains("4530")) Then '''''构造筋
                interElemArea.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If (Not interElemArea.colInterJCL Is Nothing AndAlso interElemArea.colInterJCL.Count > 0) Then
                    isCalc = True '/2144/

                End If
            End If
            If (arrRule.Contains("4506")) Then '''''加腋筋
                interElemArea.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If (Not interElemArea.colInterJSJ Is Nothing AndAlso interElemArea.colInterJSJ.Count > 0) Then
                    isCalc = True '/2144/

                End If
            End If
            ' Either of the two codes enables the same collection, so listing both has the same
            ' effect as listing one.
            If (arrRule.Contains("4452") OrElse arrRule.Contains("4468")) Then '''''吊筋
                interElemArea.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If (Not interElemArea.colInterDLJC Is Nothing AndAlso interElemArea.colInterDLJC.Count > 0) Then
                    isCalc = True '/2144/

                End If
            End If
            If (arrRule.Contains("5558")) Then
                interElemArea.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If (Not interElemArea.colInterSBJC Is Nothing AndAlso interElemArea.colInterSBJC.Count > 0) Then
                    isCalc = True '/2144/


                End If
            End If
            '''拉结筋''/2144/
            If (arrRule.Contains("4388") OrElse arrRule.Contains("4400")) Then '/2144/
                interElemArea.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If (Not interElemArea.colInterTXJC Is Nothing AndAlso interElemArea.colInterTXJC.Count > 0) Then
                    isCalc = True '/2144/

                End If
            End If
            ' From here on, codes assign the whole class-level collection without filtering. Apart
            ' from the three YZ codes further down, they do not set isCalc, so on their own they
            ' keep the else branch.
            If (arrRule.Contains("2114")) Then
                interElemArea.colInterTWall = colTwall
            End If
            If (arrRule.Contains("2206")) Then
                interElemArea.colinterQwall = colQwall
            End If
            ' Code 2042 brings in both the ordinary girder collection and the list used for the
            ' RFQ girder deduction.
            If (arrRule.Contains("2042")) Then
                interElemArea.colInterGirder = colGirder
                interElemArea.listInterRFQGirder = colRFQGirder
            End If
            If (arrRule.Contains("1522")) Then
                interElemArea.colInterBoard = colFloor
            End If
            AddTwoCollection(interElemArea.colInterTWall, interElemArea.colinterQwall, colInterWall)

            If (arrRule.Contains("13446")) Then
                interElemArea.colInterStairsLanding = colStairsLanding
            End If

            If (arrRule.Contains("5282")) Then
                interElemArea.colInterMCD = colMCD
            End If
            ' Merges girders and the elements filtered by code 4530 into colInterGirder, which the
            ' else branch passes to GetPoleModuleOverGirderAndBoardArea. This must run after both
            ' members are set above.
            AddTwoCollection(interElemArea.colInterGirder, interElemArea.colInterJCL, colInterGirder)
            If (arrRule.Contains("9578")) Then
                interElemArea.colInterYZZ = colYZZ
            End If
            If (arrRule.Contains("9610")) Then
                interElemArea.colInterYZL = colYZL
            End If
            If (arrRule.Contains("9642")) Then
                ' Codes 9642 and 9674 both write into colInterYZQ rather than separate members, so
                ' the YZQ deduction is where both kinds end up.
                CopyCollection(colYZQ, interElemArea.colInterYZQ)
            End If
            If (arrRule.Contains("9674")) Then
                '负弯矩筋暂时是把负弯矩筋当做钢筋来处理
                CopyCollection(colYZNEQ, interElemArea.colInterYZQ)
            End If
            If (arrRule.Contains("9722")) Then
                interElemArea.colInterYZB = colYZB
            End If
            ' Unlike the other YZ codes, 9754, 9782 and 9818 also set isCalc when their collection
            ' is non-empty, which sends the calculation to the GetPoleSubArea path.
            If (arrRule.Contains("9754")) Then
                interElemArea.colInterYZYTB = colYZYTB
                If (Not interElemArea.colInterYZYTB Is Nothing AndAlso interElemArea.colInterYZYTB.Count > 0) Then
                    isCalc = True '/2144/
                End If
            End If
            If (arrRule.Contains("9782")) Then
                interElemArea.colInterYZKTB = colYZKTB
                If (Not interElemArea.colInterYZKTB Is Nothing AndAlso interElemArea.colInterYZKTB.Count > 0) Then
                    isCalc = True '/2144/
                End If
            End If
            If (arrRule.Contains("9818")) Then
                interElemArea.colInterYZLT = colYZLT
                If (Not interElemArea.colInterYZLT Is Nothing AndAlso interElemArea.colInterYZLT.Count > 0) Then
                    isCalc = True '/2144/
                End If
            End If
        End If
        ' isCalc is set only by the filtered codes and the three YZ codes checked above;
        ' isGenericModel comes from class state.
        If (isCalc OrElse isGenericModel) Then        '''如果相交的钢筋则按照之前的扣减方法进行钢筋扣减
            ' The modules returned here are subtracted without conversion, unlike the else branch,
            ' so they are treated as square meters; colDedection collects the deducted bodies.
            Dim poleSubArea As PoleModuleInfo = GetPoleSubArea(cursolid, curFaceArr, False, interElemArea, colDedection, countItem)    '''求出构件底面各个节点集合
            Dim gzzJCL As Double = 0
            If (isQDY) Then
                gzzJCL = GetMCDSideArea(cursolid, colMCD)
            End If
            ' The formula mirrors the result below term by term, with radius and height shown in
            ' meters so the numbers can be checked by hand. A term added or removed in one must be
            ' changed in the other.
            calcResult.formula = "S=(" &
                          CTDbl(radius / 1000) & "*3.14*2)*" & CTDbl(height / 1000) & "-" & CTDbl(poleSubArea.InterYZZModule) & "-" & CTDbl(poleSubArea.InterYZLModule) &
                      "-" & CTDbl(poleSubArea.InterYZQModule) & "-" & CTDbl(poleSubArea.InterYZNEQModule) & "-" & CTDbl(poleSubArea.InterYZBModule) & "-" & CTDbl(poleSubArea.InterYZYTBModule) &
                      "-" & CTDbl(poleSubArea.InterYZKTBModule) & "-" & CTDbl(poleSubArea.InterYZLTModule) & "-" & CTDbl(poleSubArea.InterZDModule) &
                      "-" & CTDbl(poleSubArea.InterZMModule) & "-" & CTDbl(poleSubArea.InterDLJCModule) & "-" & CTDbl(poleSubArea.InterTXJCModule) &
                      "-" & CTDbl(poleSubArea.InterJSJModule) & "-" & CTDbl(poleSubArea.InterSBJCModule) & "-" & CTDbl(poleSubArea.InterMTJModule) &
                     "-" & CTDbl(poleSubArea.InterPoleModule) & "-" & CTDbl(poleSubArea.InterTWallModule) & "-" & CTDbl(poleSubArea.InterGirderModule) & "-" &
                      CTDbl(poleSubArea.InterRFQGirderModule) & "-" & CTDbl(poleSubArea.InterJCLModule) & "-" & CTDbl(poleSubArea.InterBoardModule) &
                      "-" & CTDbl(poleSubArea.InterStairsLandingModule) & "-" & CTDbl(poleSubArea.InterMCDModule) & "-" & CTDbl(poleSubArea.InterLJYModule) & "-" &
                      CTDbl(poleSubArea.InterQWallModule) & "-" & CTDbl(gzzJCL)
            ' Only the gross side area is converted from square millimeters; the subtracted
            ' modules are used as they are, and gzzJCL is added back at the end.
            calcResult.result = radius * 3.14 * 2 * height / 1000 / 1000 - (poleSubArea.InterYZZModule + poleSubArea.InterYZLModule +
                                                                                    poleSubArea.InterYZQModule _
                + poleSubArea.InterYZNEQModule + poleSubArea.InterYZBModule + poleSubArea.InterYZYTBModule + poleSubArea.InterYZKTBModule _
                + poleSubArea.InterYZLTModule + poleSubArea.InterZDModule + poleSubArea.InterZMModule + poleSubArea.InterRFQGirderModule +
                poleSubArea.InterPoleModule + poleSubArea.InterTWallModule +
                  poleSubArea.InterGirderModule + poleSubArea.InterJCLModule + poleSubArea.InterBoardModule +
                  poleSubArea.InterStairsLandingModule +
                      poleSubArea.InterMCDModule + poleSubArea.InterLJYModule + poleSubArea.InterQWallModule + poleSubArea.InterJSJModule +
          poleSubArea.InterDLJCModule + poleSubArea.InterTXJCModule + poleSubArea.InterSBJCModule + poleSubArea.InterMTJModule) + gzzJCL


        Else
            '''如果是本构件与板，墙，梁相交，非钢筋相交，则计算扣减体
            Dim colPoleOption As List(Of CptLib.OverObjClass) = Nothing
            '''计算获取教室GZZ离墙体的扣减
            Dim yzzOverWallArea As Double = 0
            Dim yzlOverWallArea As Double = 0
            Dim yzlOverGirderArea As Double = 0
            Dim girderArea As Double = 0
            Dim yzlOverYZBArea As Double = 0
            Dim qwallArea As Double = 0
            Dim jsdArea As Double = 0
            ' The zero-initialised totals passed in here are the ones subtracted below, so this
            ' call is expected to fill them along with colPoleOption, in addition to returning its
            ' own overlap total.
            Dim poleTWallQwallJCL As Double = GetPoleModuleOverWallArea(curEle, interElemArea.colInterYZZ, interElemArea.colInterYZL,
                                               interElemArea.colInterTWall, Nothing, Nothing, False, True, Nothing,
                                               False, PubModule.CGCondition, colPoleOption, yzzOverWallArea, yzlOverWallArea, jsdArea, colDedection, yzlOverGirderArea,
                                               interElemArea.colInterYZQ, yzlOverYZBArea, interElemArea.colInterYZB, girderArea, qwallArea)
            '''计算梁对极坐标的扣减
            Dim colOverGirderOption As New List(Of CptLib.OverObjClass)
            ' Seeds the girder step with the overlaps recorded by the wall step, so those regions
            ' are already known when girder and board overlaps are measured.
            If (Not colPoleOption Is Nothing AndAlso colPoleOption.Count > 0) Then
                colOverGirderOption.AddRange(colPoleOption)
            End If
            Dim overGirderArea As Double = 0
            Dim overBoardArea As Double = 0
            Dim overStairsArea As Double = 0
            Dim overJCLArea As Double = 0
            Dim overRFQGirderArea As Double = 0
            ' Must run after the wall step and before the Qwall/MCD step, because it receives
            ' colOverGirderOption and the next call receives the same list.
            Call GetPoleModuleOverGirderAndBoardArea(curEle, 0, interElemArea.colInterBoard, colInterGirder, interElemArea.listInterRFQGirder, interElemArea.colInterStairsLanding, True, True, False,
                                                     PubModule.CGCondition, colPoleOption, Nothing, colOverGirderOption, overBoardArea, overGirderArea, overRFQGirderArea, overStairsArea, overJCLArea, 0, colDedection)
            ' Handles the Qwall and MCD overlaps with the combined option list; jsdArea,
            ' colDedection and qwallArea are the same variables given to the first call.
            Dim qwallMCDArea As Double = GetPoleModuleOverWallArea(curEle, Nothing, Nothing,
                                              interElemArea.colinterQwall, Nothing, interElemArea.colInterMCD, True, True, colOverGirderOption, False,
                                               PubModule.CGCondition, Nothing, 0, 0, jsdArea, colDedection, 0, Nothing, 0, Nothing, 0, qwallArea)
            ' Each subtracted term is divided by 1000 twice so it is shown in square meters;
            ' jsdArea is the only term added back.
            calcResult.formula = "S=(" &
                     CTDbl(radius / 1000) & "*3.14*2)*" & CTDbl(height / 1000) & "-" & CTDbl(yzzOverWallArea / 1000 / 1000) & "-" &
                 CTDbl(yzlOverWallArea / 1000 / 1000) & "-" & CTDbl(yzlOverGirderArea / 1000 / 1000) & "-" & CTDbl(girderArea / 1000 / 1000) & "-" &
                 CTDbl(yzlOverYZBArea / 1000 / 1000) & "-" & CTDbl(fsThinkness / 1000 / 1000) & "-" & CTDbl(poleTWallQwallJCL / 1000 / 1000) & "-" & CTDbl(qwallMCDArea / 1000 / 1000) & "-" &
                 CTDbl(overGirderArea / 1000 / 1000) & "-" & CTDbl(overRFQGirderArea / 1000 / 1000) & "-" & CTDbl(overJCLArea / 1000 / 1000) & "-" & CTDbl(overBoardArea / 1000 / 1000) & "-" & CTDbl(overStairsArea / 1000 / 1000) & "-" &
                 CTDbl(qwallArea / 1000 / 1000) & "+" & CTDbl(jsdArea / 1000 / 1000)
            ' All terms are combined in square millimeters and converted once at the end. In the
            ' example, 5.652 gross minus 600000 mm² of overlaps gives 5.052.
            calcResult.result = (radius * 3.14 * 2 * height - yzzOverWallArea - yzlOverWallArea - yzlOverGirderArea - girderArea - yzlOverYZBArea - fsThinkness - poleTWallQwallJCL - qwallMCDArea - overGirderArea -
                                 overJCLArea - overBoardArea - overStairsArea + jsdArea - overRFQGirderArea - qwallArea) / 1000 / 1000
        End If
        ' Runs after either branch, so the deduction bodies gathered in colDedection are attached
        ' to calcResult in both cases.
        GetDedectionsCheckContent(curFaceArr, colDedection, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Uses the same circumference-times-height base as CalcGZZCircleArea, but adds 3600 mm to the
    ''' perimeter and deducts only girders and floors. With radius 300 and height 3000 the gross
    ''' value is (1884+3600)*3000/1000/1000 = 16.452.
    ''' </summary>
    Private Sub CalcGZZCircleJSJ(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal radius As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList,
                                 ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim interElemArea As New PoleAreaInterElem
        Dim jsjArea As Double = 0
        Dim jsdArea As Double = 0
        Dim colInterGirder As Collection = Nothing                              '相交梁
        Dim colInterWall As Collection = Nothing                                '相交墙
        Dim colDedection As New Collection
        ' Without rule codes both collections stay Nothing, so the helper gets no girders or
        ' floors to deduct.
        If (Not arrRule Is Nothing AndAlso arrRule.Count > 0) Then
            If (arrRule.Contains("2042")) Then
                colInterGirder = colGirder
            End If
            ' Floors selected by code 1522 are held in colInterWall, which the call below passes
            ' in the board position of GetPoleModuleOverGirderAndBoardArea.
            If (arrRule.Contains("1522")) Then
                colInterWall = colFloor
            End If
        End If
        ' floorArea, jsdArea and jsjArea start at zero and take whatever the next call writes, all
        ' in square millimeters.
        Dim floorArea As Double = 0
        '获取离梁扣减以及离板的扣减
        Call GetPoleModuleOverGirderAndBoardArea(curEle, 0, colInterWall, colInterGirder, interElemArea.listInterRFQGirder, True, False, PubModule.CGCondition,
                                                 Nothing, Nothing, jsdArea, jsjArea, floorArea, colDedection)
        ' The formula shows 3600 as 3.6 meters added inside the parentheses before multiplying by
        ' height.
        calcResult.formula = "S=(" &
                      CTDbl(radius / 1000) & "*3.14*2+" & CTDbl(3600 / 1000) & ")" & "*" & CTDbl(height / 1000) & "-" & CTDbl(jsjArea / 1000 / 1000) & "-" &
                      CTDbl(floorArea / 1000 / 1000) & "-" & CTDbl(jsdArea / 1000 / 1000)

        ' Each deduction is converted to square meters separately, and all three are subtracted
        ' from the gross area.
        calcResult.result = (radius * 3.14 * 2 + 3600) * height / 1000 / 1000 - jsjArea / 1000 / 1000 - jsdArea / 1000 / 1000 - floorArea / 1000 / 1000
        ' Attaches the bodies collected in colDedection by the girder and floor call to
        ' calcResult.
        GetDedectionsCheckContent(curFaceArr, colDedection, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult) '''获取扣减体的集合
    End Sub
End Class
