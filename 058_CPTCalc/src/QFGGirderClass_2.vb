' Computes the quantity result for a side-beam element in three ways: a box volume less
' deductions, a two-sided formwork area with additions and deductions, and a solid volume less
' intersection volumes. Each method first turns the rule list into collections taken from the
' class's element fields. It then passes them with Me.curEle to geometry helpers that report
' deductions through ByRef arguments or return values. Finally it writes a readable formula string
' and the numeric result into calcResult. A shared Collection (dictNullInfor, or calcQlVolObject
' in the polygon case) travels through the helpers and is read last by GetDedectionsCheckContent,
' so that call must stay after all the others.
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB

Partial Public Class QFGGirderClass

    Inherits BaseGraphy

    ''' <summary>
    ''' 计算侧梁体积
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub CalcQlVol(ByVal length As Double, ByVal width As Double, ByVal height As Double, ByVal arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult,
                          ByVal countItem As String)
        ' Deduction holders: ePolyQlVol comes from GetCrossGirderVolume's return, while crossVol,
        ' polyArea, polygonFace and edgeFaceArray are filled through its arguments; each stays at
        ' its initial value if the helper leaves it.
        Dim ePolyQlVol As Double = 0
        Dim crossVol As Double = 0
        Dim polyArea As Double = 0
        Dim yjFormula As String = ""
        Dim polygonFace As Double() = Nothing
        Dim edgeFaceArray As Double() = Nothing
        Dim colEndGL As Collection = Nothing
        Dim colGirderMidLine As Collection = Nothing
        Dim colSideQL As Collection = Nothing
        Dim colKPole As Collection = Nothing
        Dim colQPole As Collection = Nothing
        Dim colTemp As Collection = Nothing
        Dim colGPole As Collection = Nothing
        Dim colPole As Collection = Nothing
        Dim colTWalls As Collection = Nothing
        Dim colQWall As Collection = Nothing
        Dim colWall As Collection = Nothing
        Dim colBoard As Collection = Nothing
        Dim colQL As Collection = Nothing
        Dim colFL As Collection = Nothing
        Dim colGL As Collection = Nothing
        Dim colQL_FL As Collection = Nothing
        Dim colQL_FL_GL As Collection = Nothing
        Dim colQL_GL As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim colMCD As Collection = Nothing
        Dim isGPole As Boolean = False
        ' dictNullInfor is one Collection shared by every helper below and read last by
        ' GetDedectionsCheckContent.
        Dim dictNullInfor As New Collection

        ' With a Nothing or empty rule list every collection stays Nothing, so no rule-driven
        ' neighbours reach the helpers.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' ArrayList.Contains compares whole strings, so each rule must match its entry
            ' exactly.
            If arrRule.Contains("柱") Then
                colKPole = Me.colKPole
            End If
            If arrRule.Contains("构造柱") Then
                colQPole = Me.colQPole
            End If
            If arrRule.Contains("钢支撑") Then
                colGPole = Me.colGPole
                isGPole = False
            End If
            ' Both steel rules load the same Me.colGPole; this check comes second, so when both
            ' rules are present isGPole ends True.
            If arrRule.Contains("剪刀撑(45°钢柱斜撑)") OrElse arrRule.Contains("剪刀撑(45钢柱斜撑)") Then
                colGPole = Me.colGPole
                isGPole = True
            End If
            ' AddTwoCollection fills its third argument from the first two, chaining colKPole and
            ' colQPole into colTemp and then colTemp with colGPole into colPole.
            AddTwoCollection(colKPole, colQPole, colTemp)
            AddTwoCollection(colTemp, colGPole, colPole)
            If arrRule.Contains("混凝土模板墙体") Then
                colTWalls = Me.colTwall
            End If
            If arrRule.Contains("浇筑混凝土墙") Then
                colQWall = Me.colQWall
            End If
            AddTwoCollection(colTWalls, colQWall, colWall)
            If arrRule.Contains("纵梁") Then
                colGirder = Me.colGirder
            End If
            If arrRule.Contains("木枋") Then
                colBoard = Me.colBoard
            End If
            If arrRule.Contains("侧梁") Then
                colQL = Me.colQL
            End If
            If arrRule.Contains("封口梁") Then
                colFL = Me.colFL
            End If
            AddTwoCollection(colQL, colFL, colQL_FL)
            If arrRule.Contains("过梁") Then
                colGL = Me.colGL
            End If
            AddTwoCollection(colQL_FL, colGL, colQL_FL_GL)
            ' colQL_GL pairs colQL with the class field Me.colGL directly, so the 过梁 rule does not
            ' change it.
            AddTwoCollection(colQL, Me.colGL, colQL_GL)
            If arrRule.Contains("拉杆") Then
            End If
            If arrRule.Contains("磨擦桩(搅拌桩)") Then
                colMCD = Me.colMCD
            End If
        End If

        Dim colPoleFootprint As Collection = Nothing
        Dim colTWallFootprint As Collection = Nothing
        Dim colPW_TW As Collection = Nothing
        ' GetPoleVol returns the pole volume to subtract and fills colPoleFootprint, which
        ' GetTwallLength needs next, so this call must come first.
        Dim ltwall As Double = GetPoleVol(colPole, colPoleFootprint, dictNullInfor, isGPole)

        ' The return value is subtracted as a volume in both the formula and the result.
        Dim TwallLength As Double = GetTwallLength(colTWalls, colPoleFootprint, colTWallFootprint, dictNullInfor)

        ' Pole and wall footprints are merged so that GetCrossGirderVolume receives them as one
        ' collection.
        AddTwoCollection(colPoleFootprint, colTWallFootprint, colPW_TW)

        Dim qlVolBySuperposition As Double = 0

        ' ClassifyGirder fills three outputs from colQL_GL: colSideQL goes to
        ' GetCrossGirderVolume, and colEndGL with colGirderMidLine go to SubEndGirder.
        ClassifyGirder(colQL_GL, colEndGL, colGirderMidLine, colSideQL)
        Dim dtVol As Double = 0
        ePolyQlVol = GetCrossGirderVolume(Me.curEle, colGirder, colBoard, colMCD, Nothing, Nothing, colSideQL, Nothing, colPW_TW, polygonFace, edgeFaceArray, crossVol, polyArea, qlVolBySuperposition, dtVol, dictNullInfor)

        ' FilterFormula builds, from the polygon and edge face data, the formula fragment shown
        ' where ePolyQlVol is deducted.
        yjFormula = FilterFormula(polygonFace, edgeFaceArray)

        Dim leftLen As Double = 0
        Dim rightLen As Double = 0
        ' leftLen and rightLen are trimmed from the beam length, shortening the box in both the
        ' formula and the result.
        SubEndGirder(Me.curEle, colEndGL, colGirderMidLine, colPole, colGirder, leftLen, rightLen, dictNullInfor)

        ' Lengths are divided by 1000 once and volumes by 1000 three times, turning millimetres
        ' into metres and cubic metres in the displayed text.
        calcResult.formula = "(" & CTDbl(length / 1000) & "-" & CTDbl(leftLen / 1000) & "-" & CTDbl(rightLen / 1000) & ")×" & CTDbl(height / 1000) &
                             "×" & CTDbl(width / 1000) & "-" & CTDbl(ltwall / 1000 / 1000 / 1000) & yjFormula & "-" & CTDbl(polyArea / 1000 / 1000 / 1000) &
                             "-" & CTDbl(crossVol / 1000 / 1000 / 1000) & "-" & CTDbl(qlVolBySuperposition / 1000 / 1000 / 1000) & "-" & CTDbl(TwallLength / 1000 / 1000 / 1000)


        ' Example: length 6000, leftLen 200, rightLen 300, width 300 and height 500 give
        ' 5500×300×500 = 825,000,000 mm³, i.e. 0.825 m³ before deductions; ePolyQlVol is
        ' subtracted as returned, without the 1000³ division applied to the other terms.
        calcResult.result = (length - rightLen - leftLen) * width * height / 1000 / 1000 / 1000 - ltwall / 1000 / 1000 / 1000 - ePolyQlVol - crossVol / 1000 / 1000 / 1000 - polyArea / 1000 / 1000 / 1000 - qlVolBySuperposition / 1000 / 1000 / 1000 - TwallLength / 1000 / 1000 / 1000
        ' Runs last because it reads dictNullInfor after every helper has written to it, and it
        ' may further update calcResult.
        GetDedectionsCheckContent(Me.curEle, dictNullInfor, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算侧梁面积
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub CalcQlArea(ByVal colTemplateFace As Collection, ByVal lowestFaces As Collection, ByVal dtFaces As Collection, ByVal length As Double, ByVal width As Double, ByVal height As Double,
                           ByVal arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim crossArea As Double = 0
        Dim nullCrossArea2 As Double = 0
        Dim colEndGL As Collection = Nothing
        Dim colGirderMidLine As Collection = Nothing
        Dim colSideQL As Collection = Nothing
        Dim yjFormula As String = ""
        Dim dictNullInfor As Collection = New Collection
        Dim colKPole As Collection = Nothing
        Dim colQPole As Collection = Nothing
        Dim colTemp As Collection = Nothing
        Dim colGPole As Collection = Nothing
        Dim colPole As Collection = Nothing
        Dim colTWalls As Collection = Nothing
        Dim colQWall As Collection = Nothing
        Dim colWall As Collection = Nothing
        Dim colBoard As Collection = Nothing
        Dim colQL As Collection = Nothing
        Dim colFL As Collection = Nothing
        Dim colGL As Collection = Nothing
        Dim colQL_FL As Collection = Nothing
        Dim colQL_FL_GL As Collection = Nothing
        Dim colQL_GL As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim colMCD As Collection = Nothing
        ' getMethodByYj enables the MCD side-area addition, and haveCT enables girderDTArea, the
        ' area added for the 填实3个腰带之间 rule.
        Dim getMethodByYj As Boolean = False
        Dim isGPole As Boolean = False
        Dim haveCT As Boolean = False
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("柱") Then
                colKPole = Me.colKPole
            End If
            If arrRule.Contains("构造柱") Then
                colQPole = Me.colQPole
            End If
            If arrRule.Contains("钢支撑") Then
                colGPole = Me.colGPole
                isGPole = False
            End If
            If arrRule.Contains("剪刀撑(45°钢柱斜撑)") OrElse arrRule.Contains("剪刀撑(45钢柱斜撑)") Then
                colGPole = Me.colGPole
                isGPole = True
            End If
            AddTwoCollection(colKPole, colQPole, colTemp)
            AddTwoCollection(colTemp, colGPole, colPole)
            If arrRule.Contains("混凝土模板墙体") Then
                colTWalls = Me.colTwall
            End If
            If arrRule.Contains("浇筑混凝土墙") Then
                colQWall = Me.colQWall
            End If
            AddTwoCollection(colTWalls, colQWall, colWall)
            If arrRule.Contains("纵梁") Then
                colGirder = Me.colGirder
            End If
            If arrRule.Contains("侧梁") Then
                colQL = Me.colQL
            End If
            If arrRule.Contains("封口梁") Then
                colFL = Me.colFL
            End If
            AddTwoCollection(colQL, colFL, colQL_FL)
            If arrRule.Contains("过梁") Then
                colGL = Me.colGL
            End If
            AddTwoCollection(colQL_FL, colGL, colQL_FL_GL)
            AddTwoCollection(colQL, Me.colGL, colQL_GL)
            If arrRule.Contains("拉杆") Then
            End If
            If arrRule.Contains("磨擦桩(搅拌桩)") Then
                colMCD = Me.colMCD
            End If
            ' This string differs from 磨擦桩(搅拌桩), so Contains treats them as separate rules; either
            ' one loads Me.colMCD, but only this one sets getMethodByYj.
            If arrRule.Contains("磨擦桩(搅拌桩) - 新") Then
                getMethodByYj = True
                colMCD = Me.colMCD
            End If
            If arrRule.Contains("木枋") Then
                colBoard = Me.colBoard
            End If
            If arrRule.Contains("填实3个腰带之间") Then
                haveCT = True
            End If
        End If
        Dim colPoleFootprint As Collection = Nothing
        Dim colTWallFootprint As Collection = Nothing
        Dim colPW_TW As Collection = Nothing
        Dim qtwallLength As Double = 0
        ' GetPoleLength returns a length that shortens the beam before the two sides are counted,
        ' and it fills colPoleFootprint for GetTwallLength.
        qtwallLength = GetPoleLength(colPole, colPoleFootprint, dictNullInfor, isGPole)
        Dim ltwallLength As Double = 0
        ' Only the colTWallFootprint output of this call is used in this method.
        GetTwallLength(colTWalls, colPoleFootprint, colTWallFootprint, dictNullInfor)
        AddTwoCollection(colPoleFootprint, colTWallFootprint, colPW_TW)
        ' colSideQL is taken as colQL_GL directly without ClassifyGirder, so colEndGL and
        ' colGirderMidLine remain Nothing when passed to SubEndGirder and GetCrossGirderModule2.
        colSideQL = colQL_GL
        GetCrossGirderModule(Me.curEle, 1, False, False, False, colGirder, Nothing, colBoard, colQWall, colMCD, Nothing, Nothing, colSideQL, colPW_TW, Nothing, crossArea, 0, yjFormula, dictNullInfor, "")

        Dim subLeftLen As Double = 0
        Dim subRightLen As Double = 0

        SubEndGirder(Me.curEle, colEndGL, colGirderMidLine, colPole, colGirder, subLeftLen, subRightLen, dictNullInfor)

        Dim qlByCrossGirigerByYj As Double = 0
        ' qlByCrossGirigerByYj is filled here and is added into mcdVol only on the getMethodByYj
        ' branch.
        GetCrossGirderModule2(Me.curEle, 1, True, False, colGirder, Nothing, Nothing, colQWall, colMCD, colEndGL, colGirderMidLine, colSideQL, Nothing, Nothing, 0, 0, 0, dictNullInfor, qlByCrossGirigerByYj, "")

        ' This call reads the class fields (Me.colGirder, Me.colBoard, Me.colQWall, Me.colMCD)
        ' rather than the rule-filtered locals, and it fills crossArea and nullCrossArea2, which
        ' the lines below read.
        GetCrossGirderModule1(Me.curEle, 1, True, False, Me.colGirder, Nothing, Me.colBoard, Me.colQWall, Me.colMCD, Nothing, Nothing, colSideQL, colPW_TW, Nothing, crossArea, nullCrossArea2, yjFormula, dictNullInfor, "")
        Dim mcdVol As Double
        If getMethodByYj Then
            mcdVol = GetMCDSideArea(Me.curEle, colMCD, colPW_TW)
            Dim doorLen2 As Double = 0
            Dim doorLen1 As Double = 0
            CalcDoorLen(colMCD, dictNullInfor, doorLen1, doorLen2, colPW_TW)
            ' doorLen1 is counted twice, and the cross-girder value from GetCrossGirderModule2 is
            ' added on top of the MCD side area.
            mcdVol += doorLen1 * 2 + qlByCrossGirigerByYj
        Else
            mcdVol = 0
        End If

        Dim girderDTArea As Double = 0
        ' Example: width 300 and length 6000 give 1,800,000 mm²; if nullCrossArea2 is 2,000,000,
        ' the difference is negative and is clamped to 0, so this term never lowers the result.
        Dim surplusLen As Double = width * length - nullCrossArea2
        If surplusLen < 0 Then
            surplusLen = 0
        End If
        If haveCT Then
            Dim colDTLines As New Collection
            colDTLines.OfType(Of Element)()
            ' midLines and colDTLines both feed GetGirderDTAreaByEntity, and GetNeedCalcDTLines
            ' fills colDTLines from Me.colGirder.
            Dim midLines As CadLib.GraphicsBlock() = GetWallSideNotParallelMidLine(Me.curEle, False)
            GetNeedCalcDTLines(Me.curEle, Me.colGirder, colDTLines)
            girderDTArea = GetGirderDTAreaByEntity(Me.curEle, 1, midLines, colGirder, colQL_FL_GL, Nothing, colMCD, colBoard, Me.colQWall, colPW_TW, colDTLines, dictNullInfor, colTWalls)
        End If

        ' The text doubles the trimmed length times height, then appends the surplus, yj, DT and
        ' MCD terms converted to square metres.
        calcResult.formula = "(" & CTDbl(length / 1000) & "-" & CTDbl(ltwallLength / 1000) & "-" & CTDbl(subLeftLen / 1000) &
            "-" & CTDbl(subRightLen / 1000) & "-" & CTDbl(qtwallLength / 1000) & ")×" & CTDbl(height / 1000) & "×2+" &
            CTDbl(surplusLen / 1000 / 1000) & yjFormula & "+" & CTDbl(girderDTArea / 1000 / 1000) & "+" & CTDbl(mcdVol / 1000 / 1000)

        ' Two side faces: length 6000 with no trims and height 500 give 6000×500×2 = 6,000,000
        ' mm², i.e. 6 m²; crossArea is then subtracted and the DT, MCD and surplus areas are
        ' added, each divided by 1000².
        calcResult.result = (length - subRightLen - subLeftLen - ltwallLength - qtwallLength) * height * 2 / 1000 / 1000 -
                                  crossArea / 1000 / 1000 + girderDTArea / 1000 / 1000 + mcdVol / 1000 / 1000 + surplusLen / 1000 / 1000

        ' resultFace keeps each template face found in neither dtFaces nor lowestFaces; Nothing or
        ' empty filter collections exclude nothing, while a Nothing colTemplateFace makes the For
        ' Each throw.
        Dim resultFace As New FaceArray
        For Each face As Face In colTemplateFace
            Dim filtrate As Boolean = False
            If Not dtFaces Is Nothing AndAlso dtFaces.Count <> 0 Then
                For Each face2 As Face In dtFaces
                    If face2 = face Then
                        filtrate = True
                        Exit For
                    End If
                Next
            End If
            If Not filtrate Then
                Dim isLowest As Boolean = False
                If Not lowestFaces Is Nothing AndAlso lowestFaces.Count <> 0 Then
                    For Each face2 As Face In lowestFaces
                        If face2 = face Then
                            isLowest = True
                            Exit For
                        End If
                    Next
                End If
                If Not isLowest Then
                    resultFace.Append(face)
                End If
            End If
        Next
        ' Unlike the volume method, this check receives the filtered faces rather than the
        ' element.
        GetDedectionsCheckContent(resultFace, dictNullInfor, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算侧梁体积 - 侧梁面是多边形
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub CalcPolygonQlVol(ByVal yxSolidRVT As Solid, ByVal arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' calcQlVolObject gathers details from GetYDSubVol and is handed to the final check.
        Dim calcQlVolObject As New Collection
        ' colYDInterElem carries one collection per neighbour category into GetYDSubVol.
        Dim colYDInterElem As New YDInterElem
        Dim colKPole As Collection = Nothing
        Dim colQPole As Collection = Nothing
        Dim colTemp As Collection = Nothing
        Dim colGPole As Collection = Nothing
        Dim colQL As Collection = Nothing
        Dim colFL As Collection = Nothing
        Dim colGL As Collection = Nothing
        Dim colQL_FL As Collection = Nothing
        Dim colQL_FL_GL As Collection = Nothing
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            If arrRule.Contains("柱") Then
                colKPole = Me.colKPole
            End If
            If arrRule.Contains("构造柱") Then
                colQPole = Me.colQPole
            End If

            ' Both steel rules load Me.colGPole, and no isGPole flag is kept in this method.
            If arrRule.Contains("钢支撑") Then
                colGPole = Me.colGPole
            End If
            If arrRule.Contains("剪刀撑(45°钢柱斜撑)") OrElse arrRule.Contains("剪刀撑(45钢柱斜撑)") Then
                colGPole = Me.colGPole
            End If
            AddTwoCollection(colKPole, colQPole, colTemp)
            AddTwoCollection(colTemp, colGPole, colYDInterElem.colInterPole)
            If arrRule.Contains("混凝土模板墙体") Then
                colYDInterElem.colInterTWall = Me.colTwall
            End If
            If arrRule.Contains("浇筑混凝土墙") Then
                colYDInterElem.colInterQWall = Me.colQWall
            End If
            If arrRule.Contains("纵梁") Then
                colYDInterElem.colInterGirder = Me.colGirder
            End If
            If arrRule.Contains("木枋") Then
                colYDInterElem.colInterBoard = Me.colBoard
            End If
            If arrRule.Contains("侧梁") Then
                colQL = Me.colQL
            End If
            If arrRule.Contains("封口梁") Then
                colFL = Me.colFL
            End If
            AddTwoCollection(colQL, colFL, colQL_FL)
            If arrRule.Contains("过梁") Then
                colGL = Me.colGL
            End If
            AddTwoCollection(colQL_FL, colGL, colQL_FL_GL)
            If arrRule.Contains("拉杆") Then
                colYDInterElem.colInterCT = Me.colCT
            End If

            If arrRule.Contains("磨擦桩(搅拌桩)") Then
                colYDInterElem.colInterMCD = Me.colMCD
            End If
            ' colInterYD1 is set from Me.colYD2 whenever the rule list is non-empty, independent
            ' of any rule.
            colYDInterElem.colInterYD1 = Me.colYD2
        End If
        ' This three-argument ClassifyGirder splits colQL_FL_GL into colInterQFG1 and
        ' colInterQFG2; with an empty rule list it receives Nothing.
        ClassifyGirder(colQL_FL_GL, colYDInterElem.colInterQFG1, colYDInterElem.colInterQFG2)
        ' The returned YDVolInfo holds one intersection volume per category, and each is
        ' subtracted below.
        Dim pursueJCVolInfo As YDVolInfo = GetYDSubVol(yxSolidRVT, colYDInterElem, calcQlVolObject, countItem)
        ' A rectangular family instance with a curve location uses width×height×lenght as its base
        ' volume; anything else uses the solid's own volume.
        If isRect AndAlso TypeOf curEle Is FamilyInstance AndAlso (Not curEle.Location Is Nothing) AndAlso TypeOf (curEle.Location) Is LocationCurve Then
            calcResult.formula = "(" & CTDbl(width / 1000) & "×" & CTDbl(height / 1000) & "×" & CTDbl(lenght / 1000) & ")"
            calcResult.result = CDbl(width) * height * lenght / 1000 / 1000 / 1000
        Else
            ' Revit reports volume in cubic feet, and 304.8 mm per foot cubed converts it to mm³,
            ' so 1 ft³ becomes about 28,316,847 mm³, or 0.0283 m³ after the divisions below.
            Dim solidVol As Double = yxSolidRVT.Volume * 304.8 * 304.8 * 304.8

            calcResult.formula = CTDbl(solidVol / 1000 / 1000 / 1000)
            calcResult.result = solidVol / 1000 / 1000 / 1000
        End If
        ' The formula lists the eight deductions in the same order as the sum subtracted on the
        ' next line.
        calcResult.formula &= "-" & CTDbl(pursueJCVolInfo.interPoleVol / 1000 / 1000 / 1000) & "-" & CTDbl(pursueJCVolInfo.interGirderVol / 1000 / 1000 / 1000) &
            "-" & CTDbl(pursueJCVolInfo.interWallVol / 1000 / 1000 / 1000) & "-" & CTDbl(pursueJCVolInfo.interBoardVol / 1000 / 1000 / 1000) &
            "-" & CTDbl(pursueJCVolInfo.interQFGVol / 1000 / 1000 / 1000) & "-" & CTDbl(pursueJCVolInfo.interCTVol / 1000 / 1000 / 1000) &
            "-" & CTDbl(pursueJCVolInfo.interYDVol / 1000 / 1000 / 1000) & "-" & CTDbl(pursueJCVolInfo.interMCDVol / 1000 / 1000 / 1000)
        ' Example: a base of 0.9 m³ with interPoleVol at 45,000,000 mm³ and the other deductions
        ' at zero gives 0.9 − 0.045 = 0.855 m³.
        calcResult.result -= (pursueJCVolInfo.interPoleVol + pursueJCVolInfo.interGirderVol + pursueJCVolInfo.interWallVol + pursueJCVolInfo.interBoardVol + pursueJCVolInfo.interQFGVol + pursueJCVolInfo.interCTVol + pursueJCVolInfo.interYDVol + pursueJCVolInfo.interMCDVol) / 1000 / 1000 / 1000
        GetDedectionsCheckContent(Me.curEle, calcQlVolObject, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
