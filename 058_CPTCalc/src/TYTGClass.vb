' Computes quantity take-off values for the current Revit element: a length, volumes, areas, brush
' areas, two base-face areas and any configured check faces. Each value is net of the parts shared
' with intersecting columns, beams, walls and other elements of the same kind. Calc first resets
' the per-element collections. A bounding-box search then sorts every intersecting element into
' those collections by its component class name. CalcTYTG1 derives the element's solid, centre
' curves and reference faces, then loops over the class names configured for the current type,
' where the user rule list decides which collections are deducted and a helper writes a readable
' formula and a numeric result into a CalcResult. When enterprise rules are on, results are kept
' in two parallel collections and combined at the end.
Imports Autodesk.Revit.DB

Imports CptLib
Imports RevitLib
Imports ElevationLib
Imports GraphicsMathLib
Imports GraphicsLib
Imports Graphics2D
Imports CommonLib
Imports CadLib

''' <summary>
''' Relies on OtherBase for curEle, the rule lookups, the intersection helpers and the check-content
''' writers. The collections below hold the neighbours of one element and are replaced at the start
''' of every Calc.
''' </summary>
Public Class TYTGClass
    Inherits OtherBase
#Region "相交构件"
    Public Shared MFno As Integer = 910
    ''' <summary>
    ''' Union of the brick-wall and 土坯墙 class members. The length and check-face calculations deduct
    ''' walls from this collection, while the area calculations use colTWall instead.
    ''' </summary>
    Dim colWall As Collection = Nothing '墙体
    Dim colQWall As Collection = Nothing '墙身
    ''' <summary>
    ''' Holds only members of the brick-wall class names. CalcTytgArea and CalcTytgBrushArea deduct
    ''' walls from this collection under either of the two wall rules.
    ''' </summary>
    Dim colTWall As Collection = Nothing '参与刷墙的砖墙
    Dim colGirder As Collection = Nothing '梁
    Dim colPole As Collection = Nothing '柱
    ''' <summary>
    ''' Every neighbour of class 土坯土面. Length and volume deductions against elements of the same
    ''' kind read this collection.
    ''' </summary>
    Dim colTYTGVol As Collection = Nothing '土胎土工砖
    ''' <summary>
    ''' Has the same members as colTYTGVol, but only the check-face calculation reads it.
    ''' </summary>
    Dim colTYTGArea As Collection = Nothing '土胎土工砖
    ''' <summary>
    ''' Neighbours of class 土坯土面 whose element Id is larger than the current element's. Together
    ''' with colTYTG2 they split colTYTGVol into two groups by Id order.
    ''' </summary>
    Dim colTYTG1 As Collection = Nothing '土胎土工砖_1
    ''' <summary>
    ''' Neighbours of class 土坯土面 with a smaller Id than the current element. GetTYTGArea projects
    ''' this group with a different GetAreaGraphyParam call than colTYTG1.
    ''' </summary>
    Dim colTYTG2 As Collection = Nothing '土胎土工砖_2
    Dim colFloor As Collection = Nothing '地面
    ''' <summary>
    ''' Floors and FootPrintRoofs found by the box search, whatever their class name. Only the
    ''' HostedSweep branch of CalcTYTG1 reads this collection.
    ''' </summary>
    Dim colHostElem As Collection = Nothing
#End Region

    ''' <summary>
    ''' Lists exactly the fourteen class names that the Select Case in GetAllTYTGInterElems sorts
    ''' into collections, so keep both lists in step when adding a class.
    ''' </summary>
    Public Shared NeedSubClassNames As String() = {"砖墙", "砖墙_1", "土坯墙", "土坯墙_1", "土坯墙_2", "梁", "梁_1", "梁_2", "梁_3", "柱", "柱_1", "柱_2", "土坯土面", "地面"}

    ''' <summary>
    ''' 计算土胎土工砖长度
    ''' </summary>
    ''' <param name="listCurve"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    ''' <remarks></remarks>
    Private Sub CalcTytgLen(ByVal listCurve As List(Of Curve), ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Collections are assigned only for the rules that are present. With an empty or Nothing
        ' arrRule, nothing is assigned and yxInterElem keeps its defaults.
        Dim yxInterElem As New YXInterElem
        ' GetInterLen fills this with the faces that caused deductions, and it is then handed to
        ' GetDedectionsCheckContent for the check display.
        Dim colWastageFace As New Collection '损耗面
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' ArrayList.Contains compares with Equals, so rule strings match by value. Each rule
            ' enables one kind of neighbour independently of the others.
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Pole) Then '柱子
                yxInterElem.colInterPole = colPole
            End If
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Girder) Then '梁
                yxInterElem.colInterGirder = colGirder
            End If
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_WallFaceQYT) Then '墙面或墙胎或墙身
                ' Uses colWall, so both brick walls and 土坯墙 walls are deducted under this rule,
                ' unlike the area methods.
                yxInterElem.colInterWall = colWall
            End If
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_TYTG) Then '土胎土工砖
                yxInterElem.colInterYX = colTYTGVol
            End If
        End If
        '构件长度
        Dim maxLen As Double = listCurve.Sum(Function(c As Curve) c.Length * 0.3048)
        ' curEle must be the element whose neighbour collections were filled by
        ' GetAllTYTGInterElems. The lengths returned here are subtracted as they are from maxLen.
        Dim yxLenInfo As YXLenInfo = Me.GetInterLen(Me.curEle, listCurve, yxInterElem, colWastageFace)
        ' The formula text lists the gross length followed by the pole, girder, wall and same-kind
        ' deductions, joined by FormulaOperate tokens. The result line below uses the same order.
        calcResult.formula = "L=" & CTDbl(maxLen) & CStr(ModQYZHSJ.FormulaOperate(0)) & CTDbl(yxLenInfo.interPoleLen) & CStr(ModQYZHSJ.FormulaOperate(2)) _
            & CTDbl(yxLenInfo.interGirderLen) & CStr(ModQYZHSJ.FormulaOperate(6)) & CTDbl(yxLenInfo.interWallLen) & ModQYZHSJ.FormulaOperate(62) _
            & CTDbl(yxLenInfo.interYXLen)
        ' Example: 4.572 gross, pole 0.3, girder 0, wall 0.2 and same-kind 0 give 4.072.
        calcResult.result = maxLen - yxLenInfo.interPoleLen - yxLenInfo.interGirderLen - yxLenInfo.interWallLen - yxLenInfo.interYXLen
        ' The check content is built from the centre curves themselves plus the faces collected in
        ' colWastageFace.
        GetDedectionsCheckContent(listCurve, colWastageFace, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算土胎土工砖体积
    ''' </summary>
    ''' <param name="tytgSolidRVT"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    ''' <remarks></remarks>
    Private Sub CalcTytgVol(ByVal tytgSolidRVT As Solid, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' GetIntersectVolume adds to these outputs with +=, so they must start at zero here.
        Dim interPoleVol As Double = 0, interGirderVol As Double = 0, interTytgVol As Double = 0 '相交柱体体积、梁体积、土胎土工砖体积
        Dim colWastageVol As New Collection '损耗体积
        ' With no rules the intersection step is skipped entirely, and the result is the gross
        ' solid volume.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            Dim colInterPole As Collection = Nothing '参与计算损耗的柱子
            Dim colInterGirder As Collection = Nothing '参与计算损耗的梁
            Dim colInterSoil As Collection = Nothing '参与计算损耗的土胎土工砖
            ' Walls are never deducted from volume here; only the pole, girder and same-kind rules
            ' matter.
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Pole) Then
                colInterPole = colPole
            End If
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Girder) Then
                colInterGirder = colGirder
            End If
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_TYTG) Then
                colInterSoil = colTYTGVol
            End If
            '该方法中已将相交构件所占体积进行累计赋值
            GetIntersectVolume(tytgSolidRVT, colInterPole, colInterGirder, colInterSoil, interPoleVol, interGirderVol, interTytgVol, colWastageVol, countItem)
        End If
        ' Solid.Volume is in cubic feet, and 304.8 cubed turns it into cubic millimetres. Example:
        ' 2 ft³ becomes about 56,633,693 mm³.
        Dim tytgVolume As Double = tytgSolidRVT.Volume * 304.8 * 304.8 * 304.8
        ' Every term is divided by 1000 three times so that the formula and the result use the
        ' same cubic-metre scale.
        calcResult.formula = CTDbl(tytgVolume / 1000 / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(0)) & CTDbl(interPoleVol / 1000 / 1000 / 1000) _
            & CStr(ModQYZHSJ.FormulaOperate(2)) & CTDbl(interGirderVol / 1000 / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(5)) & CTDbl(interTytgVol / 1000 / 1000 / 1000)
        ' Example: 56,633,693 mm³ minus a 10,000,000 mm³ pole gives 46,633,693, which is about
        ' 0.0466 after the three divisions.
        calcResult.result = (tytgVolume - interPoleVol - interGirderVol - interTytgVol) / 1000 / 1000 / 1000
        ' The check content is keyed on curEle rather than on a face array, unlike the length and
        ' area variants.
        GetDedectionsCheckContent(curEle, colWastageVol, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算土胎土工砖面积
    ''' </summary>
    ''' <param name="tytgSolidRVT"></param>
    ''' <param name="colTempliteFace"></param>
    ''' <param name="colDtFaces">垫层表面</param>
    ''' <param name="templiteArea"></param>
    ''' <param name="dtArea">垫层面积</param>
    ''' <param name="arrRule"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    ''' <remarks></remarks>
    Private Sub CalcTytgArea(ByVal tytgSolidRVT As Solid, ByVal colTempliteFace As Collection, ByVal colDtFaces As Collection, ByVal templiteArea As Double, ByVal dtArea As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' The deduction totals come back from GetTYTGArea in the same millimetre scale as
        ' templiteArea, and the result divides by 1000 twice.
        Dim interPoleArea As Double = 0, interGirderArea As Double = 0, interTYTGArea As Double = 0 '土胎土工砖面积
        Dim interWallArea As Double = 0
        ' When the 垫层 rule is absent, GetTYTGArea skips the 垫层 faces and sideArea stays zero. When
        ' the rule is present, dtArea is added and those faces take part in deductions.
        Dim isAddSideFace As Boolean = False '是否考虑砖的侧面
        Dim sideArea As Double = 0 '侧面面积
        Dim colWastageFace As New Collection
        ' GetTYTGArea is called only when a rule list exists, so with no rules the result is
        ' templiteArea alone.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            Dim colInterPole As Collection = Nothing  '相交柱
            Dim colInterGirder As Collection = Nothing  '相交梁
            Dim colInterTYTG As Collection = Nothing '相交土胎土工砖
            Dim colInterWall As Collection = Nothing  '相交墙
            Dim colInnerFace As Collection = Nothing  '相交内硬面
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Pole) Then
                colInterPole = colPole
            End If
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Girder) Then
                colInterGirder = colGirder
            End If
            ' Either wall rule selects colTWall here, which holds brick walls only.
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_WallFaceQYT) OrElse arrRule.Contains(ModRuleString.TYTG_ArrRule_Wall) Then '墙面或墙胎或墙身
                colInterWall = colTWall
            End If
            ' colTYTG1 and colTYTG2 go into separate arguments because GetTYTGArea projects the
            ' two Id groups with different GetAreaGraphyParam calls.
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_TYTG) Then '土胎土工砖
                colInterTYTG = colTYTG1
                colInnerFace = colTYTG2
            End If
            ' Besides adding dtArea, this flag decides whether GetSideFaceCheckContent shows the
            ' side faces at the end.
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_DT) Then '垫层
                isAddSideFace = True
                sideArea = dtArea
            End If
            ' Passing True with Nothing for the top faces means no face of colTempliteFace is
            ' excluded as a top face.
            Me.GetTYTGArea(tytgSolidRVT, colTempliteFace, True, Nothing, isAddSideFace, colDtFaces, colInterPole, colInterWall, colInterGirder, colInterTYTG, colInnerFace, interPoleArea, interWallArea, interGirderArea, interTYTGArea, colWastageFace, countItem)
        End If
        calcResult.formula = CTDbl(templiteArea / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(10)) & CTDbl(sideArea / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(0)) & CTDbl(interPoleArea / 1000 / 1000) _
            & CStr(ModQYZHSJ.FormulaOperate(2)) & CTDbl(interGirderArea / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(6)) & CTDbl(interWallArea / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(5)) & CTDbl(interTYTGArea / 1000 / 1000)
        ' Example: a templiteArea of 5,000,000, a dtArea of 1,000,000, pole 200,000 and wall
        ' 300,000 give 5,500,000, which is 5.5 after dividing twice by 1000.
        calcResult.result = (templiteArea + sideArea - interPoleArea - interGirderArea - interWallArea - interTYTGArea) / 1000 / 1000
        '将刷子表面的圈从子图形面中减掉,例勒脚面的刷子，减掉下表面
        Dim faceArr As New FaceArray
        ' There is no Nothing check here, unlike CalcTytgBrushArea. For Each over a Nothing
        ' collection throws, so the caller must supply template faces.
        For Each calcFace As Face In colTempliteFace
            Dim isIsDtFace As Boolean = False
            If colDtFaces IsNot Nothing AndAlso colDtFaces.Count <> 0 Then
                For Each curDtFace As Face In colDtFaces
                    ' A face counts as 垫层 only if it compares equal with = to one of colDtFaces.
                    ' Such faces are left out of the check display, which then lists only the
                    ' template faces.
                    If curDtFace = calcFace Then
                        isIsDtFace = True
                        Exit For
                    End If
                Next
            End If
            If Not isIsDtFace Then
                faceArr.Append(calcFace)
            End If
        Next
        ' The check display pairs the non-垫层 faces with the faces that caused deductions.
        Me.GetDedectionsCheckContent(faceArr, colWastageFace, MemoryProperDataClass.CurType, countItem, calcResult)

        '侧面计算过程
        Me.GetSideFaceCheckContent(isAddSideFace, colDtFaces, calcResult)
    End Sub

    '计算土胎土工砖的刷子面面积
    Private Sub CalcTytgBrushArea(ByVal tytgSolidRVT As Solid, ByVal colBrushFace As Collection, ByVal colDtFaces As Collection, ByVal topestFaces As Collection, ByVal brushArea As Double, ByVal dtArea As Double, ByVal arrRule As ArrayList, ByVal isAddTopFace As Boolean, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim interPoleArea As Double = 0, interGirderArea As Double = 0, interWallArea As Double = 0
        Dim interTYTGArea As Double = 0 '土胎土工砖面积
        Dim isAddSideFace As Boolean = False '是否考虑砖的侧面
        Dim sideArea As Double = 0 '侧面面积
        Dim colWastageFace As New Collection
        Dim colInterPole As Collection = Nothing  '相交柱
        Dim colInterGirder As Collection = Nothing  '相交梁
        Dim colInterTYTG As Collection = Nothing '相交土胎土工砖
        Dim colInterWall As Collection = Nothing  '相交墙
        Dim colInnerFace As Collection = Nothing  '相交内硬面
        ' Unlike CalcTytgArea, GetTYTGArea runs below even with no rules. All collections are then
        ' Nothing, and its guard makes it return without deductions.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Pole) Then
                colInterPole = colPole
            End If
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Girder) Then
                colInterGirder = colGirder
            End If
            ' Either wall rule selects brick walls only, as in CalcTytgArea.
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_WallFaceQYT) OrElse arrRule.Contains(ModRuleString.TYTG_ArrRule_Wall) Then '墙面或墙胎或墙身
                colInterWall = colTWall
            End If
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_TYTG) Then '土胎土工砖
                colInterTYTG = colTYTG1
                colInnerFace = colTYTG2
            End If
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_DT) Then '垫层
                isAddSideFace = True
                sideArea = dtArea
            End If
        End If
        ' isAddTopFace and topestFaces are passed through. When isAddTopFace is False, the faces
        ' in topestFaces receive no deductions inside GetTYTGArea.
        Me.GetTYTGArea(tytgSolidRVT, colBrushFace, isAddTopFace, topestFaces, isAddSideFace, colDtFaces, colInterPole, colInterWall, colInterGirder, colInterTYTG, colInnerFace, interPoleArea, interWallArea, interGirderArea, interTYTGArea, colWastageFace, countItem)

        ' CalcTYTG1 passes True for 刷子面积 and False for 刷子面面积.
        If isAddTopFace Then
            calcResult.formula = CTDbl(brushArea / 1000 / 1000) & ModQYZHSJ.FormulaOperate(10) & CTDbl(sideArea / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(0)) & CTDbl(interPoleArea / 1000 / 1000) _
                       & CStr(ModQYZHSJ.FormulaOperate(2)) & CTDbl(interGirderArea / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(6)) & CTDbl(interWallArea / 1000 / 1000) _
                       & CStr(ModQYZHSJ.FormulaOperate(5)) & CTDbl(interTYTGArea / 1000 / 1000)
            ' Example: brushArea 8,000,000, sideArea 0 and a pole deduction of 100,000 give 7.9.
            calcResult.result = (brushArea + sideArea - interPoleArea - interGirderArea - interWallArea - interTYTGArea) / 1000 / 1000
        Else
            ' When the top faces are excluded, their area is also taken off the gross brush area.
            ' They then count neither in the gross figure nor in the deductions.
            Dim clothBrushArea As Double
            clothBrushArea = 0
            ' When topestFaces is Nothing, nothing is taken off and the full brush area counts.
            If Not topestFaces Is Nothing Then
                For Each smFace As Face In topestFaces
                    ' Face.Area is in square feet, and 304.8 squared turns it into square
                    ' millimetres. Example: 2 ft² adds 185,806.08.
                    clothBrushArea += smFace.Area * 304.8 * 304.8
                Next
            End If
            '表现的原始公式展示
            calcResult.formula = CTDbl((brushArea - clothBrushArea) / 1000 / 1000) & ModQYZHSJ.FormulaOperate(10) & CTDbl(sideArea / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(0)) & CTDbl(interPoleArea / 1000 / 1000) _
               & CStr(ModQYZHSJ.FormulaOperate(2)) & CTDbl(interGirderArea / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(6)) & CTDbl(interWallArea / 1000 / 1000) _
               & CStr(ModQYZHSJ.FormulaOperate(5)) & CTDbl(interTYTGArea / 1000 / 1000)
            ' Example: 8,000,000 − 185,806.08 − 100,000 = 7,714,193.92, shown as about 7.714.
            calcResult.result = (brushArea - clothBrushArea + sideArea - interPoleArea - interGirderArea - interWallArea - interTYTGArea) / 1000 / 1000
        End If
        '将刷子表面的圈从子图形面中减掉,例勒脚面的刷子，减掉下表面
        Dim faceArr As New FaceArray
        ' When the brush collection is Nothing, the check display receives an empty FaceArray
        ' instead of failing.
        If Not colBrushFace Is Nothing Then
            For Each calcFace As Face In colBrushFace
                Dim isIsDtFace As Boolean = False
                If colDtFaces IsNot Nothing AndAlso colDtFaces.Count <> 0 Then
                    For Each curDtFace As Face In colDtFaces
                        ' 垫层 faces are matched with = and left out of the check display, as in
                        ' CalcTytgArea.
                        If curDtFace = calcFace Then
                            isIsDtFace = True
                            Exit For
                        End If
                    Next
                End If
                If Not isIsDtFace Then
                    faceArr.Append(calcFace)
                End If
            Next
        End If
        Me.GetDedectionsCheckContent(faceArr, colWastageFace, MemoryProperDataClass.CurType, countItem, calcResult)

        '侧面计算过程
        Me.GetSideFaceCheckContent(isAddSideFace, colDtFaces, calcResult)
    End Sub

    ''' <summary>
    ''' Check-face variant: the gross area comes from the caller's area argument, while the formula
    ''' shows the text that GetArea builds from the same faces.
    ''' </summary>
    Private Sub CalcTytgCheckFaceArea(ByVal tytgSolidRVT As Solid, ByVal colFace As Collection, ByVal area As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim interPoleArea As Double = 0, interWallArea As Double = 0, interGirderArea As Double = 0, interTYTGArea As Double = 0 '参与计算的各个面积，其他构件与土坯的相交面积
        Dim colWastageFace As New Collection
        ' This string is used only for display in the formula; the numeric result uses the area
        ' parameter.
        Dim areaValue As String = Me.GetArea(colFace)
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            Dim colInterPole As Collection = Nothing  '相交墩台
            Dim colInterGirder As Collection = Nothing  '相交梁
            Dim colInterTYTG As Collection = Nothing '相交土坯构件
            Dim colInterWall As Collection = Nothing  '相交墙
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Pole) Then
                colInterPole = colPole
            End If
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Girder) Then
                colInterGirder = colGirder
            End If
            If arrRule.Contains(ModRuleString.TYTG_ArrRule_TYTG) Then
                ' Uses colTYTGArea, which holds all same-kind neighbours in one group, rather than
                ' the Id-split pair.
                colInterTYTG = colTYTGArea
            End If

            If arrRule.Contains(ModRuleString.TYTG_ArrRule_WallFaceQYT) Then '墙面或墙胎或墙身
                ' Uses colWall, so both kinds of wall are deducted, but only under the
                ' TYTG_ArrRule_WallFaceQYT rule.
                colInterWall = colWall
            End If
            ' Nothing is passed for both the top-face and 垫层-face lists, so no face of colFace is
            ' skipped.
            Me.GetIntersectBrushNotTangent(tytgSolidRVT, colFace, True, Nothing, True, Nothing, colInterPole, colInterWall, colInterGirder, colInterTYTG, interPoleArea, interTYTGArea, interWallArea, interGirderArea, colWastageFace, countItem)
        End If

        '表现的原始公式展示
        calcResult.formula = "S表皮面=" & areaValue & ModQYZHSJ.FormulaOperate(22) & CTDbl(interPoleArea / 1000 / 1000) _
           & CStr(ModQYZHSJ.FormulaOperate(2)) & CTDbl(interWallArea / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(6)) & CTDbl(interTYTGArea / 1000 / 1000) _
           & CStr(ModQYZHSJ.FormulaOperate(5)) & CTDbl(interGirderArea / 1000 / 1000)
        ' Example: area 3,000,000, pole 100,000 and wall 200,000 give 2.7.
        calcResult.result = (area - interPoleArea - interWallArea - interTYTGArea - interGirderArea) / 1000 / 1000

        ' All check faces are shown; there is no 垫层 filtering in this method.
        Dim faceArr As New FaceArray
        For Each calcFace As Face In colFace
            faceArr.Append(calcFace)
        Next
        Me.GetDedectionsCheckContent(faceArr, colWastageFace, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算土胎土工砖相交面积
    ''' </summary>
    ''' <param name="curSolid">土胎土工砖实体</param>
    ''' <param name="colFace">土胎土工砖下表面</param>
    ''' <param name="isAddTopFace"></param>
    ''' <param name="topFaces"></param>
    ''' <param name="isAddDT">是否考虑垫层的侧面</param>
    ''' <param name="dtFaces">垫层表面</param>
    ''' <param name="colInterPole"></param>
    ''' <param name="colInterWall"></param>
    ''' <param name="colInterGirder"></param>
    ''' <param name="colInterTYTG1"></param>
    ''' <param name="colInterTYTG2"></param>
    ''' <param name="outPoleArea"></param>
    ''' <param name="outWallArea"></param>
    ''' <param name="outGirderArea"></param>
    ''' <param name="outTYTGArea"></param>
    ''' <param name="col3DCheckId">每个面相交不同的构件，都要放到他的三维检查id集合中</param>
    ''' <remarks></remarks>
    Public Sub GetTYTGArea(ByVal curSolid As Solid, ByVal colFace As Collection, ByVal isAddTopFace As Boolean,
                            ByVal topFaces As Collection, ByVal isAddDT As Boolean, ByVal dtFaces As Collection,
                            ByVal colInterPole As Collection, ByVal colInterWall As Collection,
                            ByVal colInterGirder As Collection, ByVal colInterTYTG1 As Collection,
                            ByVal colInterTYTG2 As Collection,
                            ByRef outPoleArea As Double, ByRef outWallArea As Double, ByRef outGirderArea As Double, ByRef outTYTGArea As Double,
                            ByRef col3DCheckId As Collection, ByVal calcItem As String)

        ' A non-zero Count converts to True, so the body runs only when at least one collection
        ' has members. Otherwise the outputs and col3DCheckId are left untouched.
        If (colInterPole IsNot Nothing AndAlso colInterPole.Count) OrElse _
           (colInterWall IsNot Nothing AndAlso colInterWall.Count) OrElse _
           (colInterGirder IsNot Nothing AndAlso colInterGirder.Count) OrElse _
           (colInterTYTG1 IsNot Nothing AndAlso colInterTYTG1.Count) OrElse _
           (colInterTYTG2 IsNot Nothing AndAlso colInterTYTG2.Count) Then
            Dim mainSolid As Solid = curSolid
            Dim colMainPoreface As New Collection
            Dim colMainWastageFace As New Collection '砖的损耗面（用于返回损耗面赋值）
            Dim colInterPoleFace As New List(Of SolidInfo)() '参与计算的表面
            Dim colDiffPoleFace As New List(Of SolidInfo)() '不参与计算的表面
            Dim colPoleFace As New List(Of SolidInfo)()
            ' Each category is split into intersecting and non-intersecting SolidInfo lists for
            ' the planar path. All five calls append wastage faces to the same colMainWastageFace,
            ' which is reported once at the end.
            GetInterAndDiffSolid(mainSolid, colInterPole, colInterPoleFace, colDiffPoleFace, colMainWastageFace, False)

            Dim colInterWallFace As New List(Of SolidInfo)()
            Dim colDiffWallFace As New List(Of SolidInfo)()
            Dim colWallFace As New List(Of SolidInfo)() '参与计算的表面
            GetInterAndDiffSolid(mainSolid, colInterWall, colInterWallFace, colDiffWallFace, colMainWastageFace, False)

            Dim colInterGirderFace As New List(Of SolidInfo)()
            Dim colDiffGirderFace As New List(Of SolidInfo)()
            Dim colGirderFace As New List(Of SolidInfo)() '参与计算的表面
            GetInterAndDiffSolid(mainSolid, colInterGirder, colInterGirderFace, colDiffGirderFace, colMainWastageFace, False)

            Dim colInterTYTG1Face As New List(Of SolidInfo)()
            Dim colDiffTYTG1Face As New List(Of SolidInfo)()
            Dim colTYTG1Face As New List(Of SolidInfo)() '参与计算的表面
            GetInterAndDiffSolid(mainSolid, colInterTYTG1, colInterTYTG1Face, colDiffTYTG1Face, colMainWastageFace, False)

            Dim colInterTYTG2Face As New List(Of SolidInfo)()
            Dim colDiffTYTG2Face As New List(Of SolidInfo)()
            Dim colTYTG2Face As New List(Of SolidInfo)()
            GetInterAndDiffSolid(mainSolid, colInterTYTG2, colInterTYTG2Face, colDiffTYTG2Face, colMainWastageFace, False)

            ' GetRelativeCoordinate rewrites these locals for each planar face, and they are
            ' copied into the single axInfo that every face reuses.
            Dim linePole As Line = Nothing, lineWall As Line = Nothing
            Dim originPolePt As XYZ = Nothing, vectorXPole As XYZ = Nothing, vectorYWall As XYZ = Nothing

            ' Neither value is assigned below, so axInfo.xRef and axInfo.yRef are 0 for every
            ' face.
            Dim xRefGirder As Double = 0
            Dim yRefWall As Double = 0

            Dim xyzRefGirder As String = XBkStr
            Dim axInfo As New MTJClass.AxisInformation
            ' Cylindrical intersections are computed once, on the first cylindrical face, and
            ' reused for every later one.
            Dim isFirstCylinder As Boolean = True

            '取面积的时候，如果面为普通面，则计算它的面积，如果面是圆柱面，则计算它与相交构件的面积之和
            For Each smFace As Face In colFace
                '以下的判断，是为了只取表土砖的上表面或下表面的面积，至于侧面面积，在参考刷子中单独计算
                If Not isAddTopFace Then      '不要上表面
                    ' 标识是否找到了相同元素
                    Dim isFoundFace As Boolean = False
                    ' The face is skipped when it compares equal with = to any top face. With
                    ' topFaces Nothing or empty, no face is skipped.
                    If Not topFaces Is Nothing AndAlso Not topFaces.Count = 0 Then
                        For Each topFace As Face In topFaces
                            If topFace = smFace Then
                                isFoundFace = True
                                Exit For
                            End If
                        Next
                    End If

                    ' 找到了不获取参考面（上表面）的面积
                    If isFoundFace Then Continue For
                End If

                ' With isAddDT False every 垫层 face is skipped before any projection. With True,
                ' those faces are processed like the rest.
                If isAddDT = False Then       '不要垫层
                    ' 标识是否找到了相同元素
                    Dim isFoundFace As Boolean = False
                    If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                        For Each dtFace As Face In dtFaces
                            If dtFace = smFace Then
                                isFoundFace = True
                                Exit For
                            End If
                        Next
                    End If

                    ' 找到了垫层面不获取其面积
                    If isFoundFace Then Continue For
                End If

                ' 判断表面是否可以进行面积交集
                If TypeOf smFace Is PlanarFace Then
                    '如果该表面为水平平面时
                    Dim isHorizontal As Boolean = False
                    '如果该面垂直或水平时,计算水平的交面积
                    If Math.Abs(smFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(smFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        ' Example: a normal of (0,0,1) or (0,0,-1) gives a difference of 0 and
                        ' marks the face horizontal. A wall face with normal (1,0,0) is 1 away on
                        ' both tests and stays False. Sampling one UV point is enough because a
                        ' planar face has a single normal.
                        isHorizontal = True
                    End If

                    '生成局部坐标系
                    Dim getCordinate As Boolean = CalcGeometry3D.GetRelativeCoordinate(smFace, linePole, lineWall, originPolePt, vectorXPole, vectorYWall, xyzRefGirder)

                    ' When no local frame is found, the face is skipped and adds nothing to any
                    ' output.
                    If getCordinate Then
                        axInfo.axisX = linePole
                        axInfo.axisY = lineWall
                        axInfo.originPt = originPolePt
                        axInfo.vectorX = vectorXPole
                        axInfo.vectorY = vectorYWall
                        axInfo.yRef = yRefWall
                        axInfo.xRef = xRefGirder
                        axInfo.xyzRef = xyzRefGirder

                        ' Horizontal faces are projected directly, and other faces go through
                        ' axInfo. One face can yield several outlines with holes, and each outline
                        ' is processed on its own.
                        Dim AG As GraphicsWithHole() = Nothing
                        If isHorizontal = True Then
                            CalcTransform.TransformFaceToAreaGraphy(smFace, AG)
                        Else
                            CalcTransform.TransformFaceToAreaGraphy(smFace, axInfo, AG)
                        End If

                        If AG IsNot Nothing Then
                            For Each calcGraphy As GraphicsWithHole In AG
                                Dim temAreaGraphyParam As List(Of BasicOverObjClass1) = Nothing

                                ' The trailing numbers tag each group with its priority: 1 pole, 2
                                ' wall, 3 girder, 4 same kind. That tag decides which output each
                                ' overlap piece is added to below.
                                Me.GetAreaGraphyParam(calcGraphy, smFace, isHorizontal, colDiffPoleFace, colInterPoleFace, axInfo, 1, temAreaGraphyParam)
                                Me.GetAreaGraphyParam(calcGraphy, smFace, isHorizontal, colDiffWallFace, colInterWallFace, axInfo, 2, temAreaGraphyParam)
                                Me.GetAreaGraphyParam(calcGraphy, smFace, isHorizontal, colDiffGirderFace, colInterGirderFace, axInfo, 3, temAreaGraphyParam)
                                Me.GetAreaGraphyParam(calcGraphy, smFace, isHorizontal, colDiffTYTG1Face, colInterTYTG1Face, axInfo, 4, temAreaGraphyParam)
                                ' Only the non-intersecting list is passed for the colTYTG2 group,
                                ' so this call uses a different GetAreaGraphyParam overload from
                                ' the four above.
                                Me.GetAreaGraphyParam(calcGraphy, smFace, isHorizontal, colDiffTYTG2Face, axInfo, 4, temAreaGraphyParam)

                                ' When the list is still Nothing or empty, no group overlapped
                                ' this outline and it adds no deduction.
                                If temAreaGraphyParam IsNot Nothing AndAlso temAreaGraphyParam.Count <> 0 Then
                                    Dim graphyModule As New BasicOverObjClass1
                                    ' Priority 0 marks the face outline itself, so every neighbour
                                    ' group ranks above it.
                                    graphyModule.priority = 0
                                    graphyModule.obj = calcGraphy
                                    Dim BCList As List(Of BasicOverObjClass) = Nothing
                                    Me.GetModuleOverObj(graphyModule, temAreaGraphyParam, BCList)
                                    If BCList IsNot Nothing AndAlso BCList.Count <> 0 Then
                                        For Each basObj As BasicOverObjClass In BCList
                                            ' Each overlap piece's area goes to the output that
                                            ' matches its priority tag; any other priority value
                                            ' is ignored.
                                            Dim inArea As Double = basObj.obj.CalcArea()
                                            Select Case basObj.priority
                                                Case 1
                                                    outPoleArea += inArea
                                                Case 2
                                                    outWallArea += inArea
                                                Case 3
                                                    outGirderArea += inArea
                                                Case 4
                                                    outTYTGArea += inArea
                                            End Select
                                            ' Collection.Add throws on a repeated key, so each
                                            ' neighbour Id is added only once, even when several
                                            ' faces hit the same neighbour.
                                            If Not col3DCheckId.Contains(basObj.id.ToString()) Then
                                                col3DCheckId.Add(basObj.id, basObj.id.ToString())
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                ElseIf TypeOf smFace Is CylindricalFace Then
                    '通用取交集方法（主要是支持普通组的参与交面积）
                    If isFirstCylinder Then
                        ' colPoleFace and the other lists start out empty, so these assignments on
                        ' the first cylindrical face are what give GetNeedSubArea something to
                        ' work with.
                        colPoleFace = GetInterSolid(colInterPole, mainSolid, colMainWastageFace, False)
                        colWallFace = GetInterSolid(colInterWall, mainSolid, colMainWastageFace, False)
                        colGirderFace = GetInterSolid(colInterGirder, mainSolid, colMainWastageFace, False)
                        colTYTG1Face = GetInterSolid(colInterTYTG1, mainSolid, colMainWastageFace, False)
                        colTYTG2Face = GetInterSolid(colInterTYTG2, mainSolid, colMainWastageFace, False)
                        isFirstCylinder = False
                    End If

                    '圆柱形
                    outPoleArea += GetNeedSubArea(smFace, colPoleFace, False) * 1000 * 1000
                    outWallArea += GetNeedSubArea(smFace, colWallFace, False) * 1000 * 1000
                    outGirderArea += GetNeedSubArea(smFace, colGirderFace, False) * 1000 * 1000
                    outTYTGArea += GetNeedSubArea(smFace, colTYTG1Face, False) * 1000 * 1000
                    outTYTGArea += GetNeedSubArea(smFace, colTYTG2Face, False) * 1000 * 1000
                End If
            Next
            ' Wastage faces from all five categories are reported once, against curEle, under
            ' calcItem.
            Me.AddErrorInfo(Me.curEle, colMainWastageFace, calcItem)
        End If
    End Sub

    ''' <summary>
    ''' The order of calls is required. InitIntersectComponent creates the collections that
    ''' GetAllTYTGInterElems adds to, and CalcTYTG1 reads them afterwards; adding to a Nothing
    ''' collection would throw.
    ''' </summary>
    Public Overrides Sub Calc()
        '计算工程量
        Me.SetPosValue(True)
        '初始化相交构件集合
        InitIntersectComponent()

        '获取所有相交构件
        GetAllTYTGInterElems(curEle.Document, curEle)
        CalcTYTG1()
    End Sub

    ''' <summary>
    ''' 初始化图元的相交构件集合
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub InitIntersectComponent()
        ' Fresh collections are created on every call, so neighbours found for a previous element
        ' do not carry over.
        colQWall = New Collection '墙身
        colTWall = New Collection '参与刷墙的砖墙
        colWall = New Collection '参与刷墙的墙体
        colGirder = New Collection '参与刷墙的梁
        colPole = New Collection '参与刷墙的柱
        colTYTGVol = New Collection '参与刷墙的土胎土工砖
        colTYTGArea = New Collection '参与刷墙的土胎土工砖
        colTYTG1 = New Collection
        colTYTG2 = New Collection
        colFloor = New Collection
        colHostElem = New Collection
    End Sub

    ''' <summary>
    ''' 计算土胎土工砖(1)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcTYTG1()
        '获取图元对应的所有土工砖刷子（包含处理带窗户和门的墙）

        '获取所有土胎土工砖相关联的面
        Dim mainTYTGGeometry As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(Me.curEle, False, ViewDetailLevel.Fine)) '得出土胎土工砖的实体
        ' The fine-detail solids are united into one solid. If that union is Nothing, the
        ' medium-detail solid is used instead, and every volume and area below is measured on the
        ' chosen solid.
        If mainTYTGGeometry Is Nothing Then '如果土胎土工砖实体为空，则将粗略的作为实体（解决中心塔柱玉石台基龙尾道的问题）
            mainTYTGGeometry = CalcGeometry3D.GetSolid(Me.curEle, ViewDetailLevel.Medium)
        End If

        ' The GetTempleteBrushLengthAndFace variants fill these ByRef. Any value the chosen
        ' variant leaves unset stays Nothing or 0, and the matching class names then report no
        ' faces or zero.
        Dim subLenthCollection As Collection = Nothing
        Dim TempliteLenth As Double = 0 ' 刷子长度
        Dim TempliteFace As Collection = Nothing ' 刷子
        Dim TempliteArea As Double = 0 ' 刷子面积
        Dim BrushFace As Collection = Nothing
        Dim BrushArea As Double = 0
        Dim DTTopFace As Collection = Nothing ' 垫层顶面
        Dim DianTopArea As Double = 0 ' 垫层面积
        Dim TopestFace As Collection = Nothing
        ' floorTopFace1 sums the TopestFace areas and topFace1 sums the BaseFace areas, both in
        ' square millimetres.
        Dim floorTopFace1 As Double = 0
        Dim BaseFace As Collection = Nothing
        Dim topFace1 As Double = 0
        ' midLine holds the centre curves used for the length. midLine_T receives the extra curves
        ' that GetMidLine1 and GetMidLine2 return.
        Dim midLine As List(Of Curve) = New List(Of Curve)
        Dim midLine_T As List(Of Curve) = New List(Of Curve)

        '墙：midLine是墙轴线，  midLine_T是墙表面的两个面
        '柱：midLine是中作底边所构成句柄的中线， midLine_T是柱周边的面

        ''这里不能用topSolid原因是sweep类型需取任意一个solid
        If TypeOf Me.curEle Is FamilyInstance OrElse TypeOf Me.curEle Is Wall Then
            ' A Wall or FamilyInstance with a curve location takes that curve as its only centre
            ' line. It then jumps past every type-specific branch to FindArea.
            If Me.curEle.Location IsNot Nothing Then
                If TypeOf Me.curEle.Location Is LocationCurve Then
                    midLine.Add(CType(Me.curEle.Location, LocationCurve).Curve)

                    GetTempleteBrushLengthAndFace(Me.curEle, mainTYTGGeometry, TempliteFace, BrushFace, DTTopFace, TopestFace, BaseFace, subLenthCollection, TempliteLenth, TempliteArea, BrushArea, DianTopArea)

                    GoTo FindArea
                End If
            End If
        End If

        ' Reached by FamilyInstances without a curve location and by every other element type.
        If TypeOf Me.curEle Is FamilyInstance Then ''包含整体瓷板
            midLine = Me.GetMidLine1(Me.curEle, midLine_T)

            ' Variant 5 is chosen when GetMidLine1 returned extra curves, and variant 6 otherwise.
            If midLine_T.Count > 0 Then
                GetTempleteBrushLengthAndFace5(Me.curEle, mainTYTGGeometry, midLine_T, TempliteFace, BrushFace, DTTopFace, TopestFace, BaseFace, subLenthCollection, TempliteLenth, TempliteArea, BrushArea, DianTopArea)
            Else
                GetTempleteBrushLengthAndFace6(Me.curEle, mainTYTGGeometry, TempliteFace, BrushFace, DTTopFace, TopestFace, BaseFace, subLenthCollection, TempliteLenth, TempliteArea, BrushArea, DianTopArea)
            End If
        ElseIf TypeOf Me.curEle Is WallSweep Then
            ' For sweeps, the centre lines are derived from the solid rather than from a location.
            midLine = Me.GetMidLine2(mainTYTGGeometry, midLine_T)

            GetTempleteBrushLengthAndFace2(Me.curEle, mainTYTGGeometry, TempliteFace, BrushFace, DTTopFace, TopestFace, BaseFace, subLenthCollection, TempliteLenth, TempliteArea, BrushArea, DianTopArea)
        ElseIf TypeOf Me.curEle Is Floor Then
            ' A Floor first collects faces of the other components below and above it, then
            ' follows the same midline and variant choice as a FamilyInstance.
            GetOtherComponentBottomFace(curEle)
            '全散水（造散水）
            '碎砖干铺散水（碎砖底铺散水）（碎砖灌浆墁砖散水）

            '基座
            GetOtherComponentTopFace(Me.curEle)

            midLine = Me.GetMidLine1(Me.curEle, midLine_T)

            If midLine_T.Count > 0 Then
                GetTempleteBrushLengthAndFace5(Me.curEle, mainTYTGGeometry, midLine_T, TempliteFace, BrushFace, DTTopFace, TopestFace, BaseFace, subLenthCollection, TempliteLenth, TempliteArea, BrushArea, DianTopArea)
            Else
                GetTempleteBrushLengthAndFace6(Me.curEle, mainTYTGGeometry, TempliteFace, BrushFace, DTTopFace, TopestFace, BaseFace, subLenthCollection, TempliteLenth, TempliteArea, BrushArea, DianTopArea)
            End If
        ElseIf TypeOf Me.curEle Is HostedSweep Then '包含装饰条
            midLine = Me.GetMidLine2(mainTYTGGeometry, midLine_T)

            ' Only this branch passes colHostElem, the floors and roofs found around the element.
            GetTempleteBrushLengthAndFace3(Me.curEle, mainTYTGGeometry, colHostElem, TempliteFace, BrushFace, DTTopFace, TopestFace, BaseFace, subLenthCollection, TempliteLenth, TempliteArea, BrushArea, DianTopArea)
        ElseIf TypeOf Me.curEle Is Wall Then '墙体为砖墙时
        End If
FindArea:
        '获取参考上表面
        If Not TopestFace Is Nothing AndAlso Not TopestFace.Count = 0 Then
            For Each smFace As Face In TopestFace
                ' Example: one top face of 10 ft² adds 929,030.4, which is shown later as about
                ' 0.929.
                floorTopFace1 += smFace.Area * 304.8 * 304.8
            Next
        End If
        If Not BaseFace Is Nothing AndAlso Not BaseFace.Count = 0 Then
            For Each smFace As Face In BaseFace
                topFace1 += smFace.Area * 304.8 * 304.8
            Next
        End If

        '获取土工砖所在的楼层
        Dim TQD As Integer = -1
        Dim TQcengdie As Integer = -1
        Dim TQDImString As String = String.Empty
        Dim TQDZ As String = ""

        ' GetTQD fills the floor number, a layer index, a text and a suffix. TQD stays -1 when no
        ' floor is found.
        GetTQD(Me.curEle, "", TQD, TQcengdie, TQDImString, TQDZ)
        Dim isLabelExisted = IsMs(TQDImString) '是否是明垫层
        '该段是构件名称循环开始的地方；
        Dim colClassItem As Collection
        ' The class names configured for the current type drive the loop below. Each name is used
        ' as a Collection key, so a repeated name would make Collection.Add throw.
        colClassItem = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colItemSort As New Collection()
        Dim colItemQDD As New Collection()
        Dim ms As String = MemoryProperDataClass.CurType
        Dim checkFaceInfo As String = String.Empty
        Dim characteristic As String = ""
        ' One characteristic string is built from the element, its floor, its type mark and its
        ' annotation, and every result shares it.
        AddCharacteristic(Me.curEle, characteristic)
        AddTQDCharacteristic(TQD, TQcengdie, isLabelExisted, TQDZ, characteristic)
        Dim typeMarkStr As String = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(Me.curEle.GetTypeId()), PropertyStrClass.TypeMark, PubModule.m_doc)
        AddCharacteristic(PropertyStrClass.TypeMark, typeMarkStr, characteristic)
        AddAnnotation(Me.curEle, characteristic)
        '****起始土胎土工砖

        For Each className As String In colClassItem
            Dim colDedectionClass As New Collection
            ' calcResult goes to colItemSort and calcResult1 goes to colItemQDD. Both start with
            ' the same characteristic and remark.
            Dim calcResult As New CalcResult
            calcResult.characteristic = characteristic '填充特征
            calcResult.remark = GetRemark(Me.curEle, Me.curValue.cptClass, CStr(className))
            Dim calcResult1 = New CalcResult
            calcResult1.characteristic = characteristic '填充特征
            calcResult1.remark = GetRemark(Me.curEle, Me.curValue.cptClass, CStr(className))
            Select Case className
                Case "长度"
                    ' With enterprise rules, GetUserDefineRule returns two rule lists. True means
                    ' one result serves both collections; False means each list gets its own
                    ' calculation and result.
                    If PubModule.isQDDERule = True Then
                        Dim colProDef As ArrayList = Nothing
                        Dim wJDProDef As ArrayList = Nothing
                        If GetUserDefineRule(ms, className, colProDef, wJDProDef) = True Then
                            CalcTytgLen(midLine, colProDef, calcResult, className)
                            colItemSort.Add(calcResult, CStr(className))
                            colItemQDD.Add(calcResult, CStr(className))
                        Else
                            CalcTytgLen(midLine, colProDef, calcResult, className)
                            CalcTytgLen(midLine, wJDProDef, calcResult1, className)
                            colItemSort.Add(calcResult, CStr(className))
                            colItemQDD.Add(calcResult1, CStr(className))
                        End If
                    Else
                        ' Without enterprise rules only colItemSort gets a result. It is computed
                        ' inline, in the same way as CalcTytgLen.
                        Dim arrRule As ArrayList = Me.GetUserDefineRule(ms, className)
                        Dim curYXInterElem As New OtherBase.YXInterElem
                        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Pole) Then '柱子
                                curYXInterElem.colInterPole = Me.colPole
                            End If
                            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Girder) Then '梁
                                curYXInterElem.colInterGirder = Me.colGirder
                            End If
                            If arrRule.Contains(ModRuleString.TYTG_ArrRule_WallFaceQYT) Then '墙面或墙胎或墙身
                                curYXInterElem.colInterWall = Me.colWall
                            End If
                            If arrRule.Contains(ModRuleString.TYTG_ArrRule_TYTG) Then '土胎土工砖
                                curYXInterElem.colInterYX = Me.colTYTGVol
                            End If
                        End If

                        '构件长度
                        Dim maxLen As Double
                        maxLen = 0
                        For Each lc As Curve In midLine
                            maxLen += lc.Length * 0.3048
                        Next
                        ' colDedectionClass is created fresh for each class name, so it collects
                        ' only the deducting faces of this item.
                        Dim yxLenInfo As OtherBase.YXLenInfo = Me.GetInterLen(Me.curEle, midLine, curYXInterElem, colDedectionClass)

                        calcResult.formula = "L=" & CTDbl(maxLen) & CStr(ModQYZHSJ.FormulaOperate(0)) & CTDbl(yxLenInfo.interPoleLen) & CStr(ModQYZHSJ.FormulaOperate(2)) _
                            & CTDbl(yxLenInfo.interGirderLen) & CStr(ModQYZHSJ.FormulaOperate(6)) & CTDbl(yxLenInfo.interWallLen) & ModQYZHSJ.FormulaOperate(62) _
                            & CTDbl(yxLenInfo.interYXLen)
                        calcResult.result = maxLen - yxLenInfo.interPoleLen - yxLenInfo.interGirderLen - yxLenInfo.interWallLen - yxLenInfo.interYXLen
                        GetDedectionsCheckContent(midLine, colDedectionClass, MemoryProperDataClass.CurType, className, calcResult)
                        colItemSort.Add(calcResult, CStr(className))
                    End If
                Case "体积"
                    '表现的原始公式
                    If TQD <> -1 Then
                        ' Example: a TQD of 3 gives 位于3层, and -1 gives just 层. The 明垫层 marker or
                        ' another 层, then TQDZ, are appended after it.
                        calcResult.TQD = "位于" & CStr(TQD) & "层"
                        calcResult1.TQD = "位于" & CStr(TQD) & "层"
                    Else
                        calcResult.TQD = "层"
                        calcResult1.TQD = "层"
                    End If
                    If isLabelExisted Then
                        calcResult.TQD &= "(明垫层)"
                        calcResult1.TQD &= "(明垫层)"
                    Else
                        calcResult.TQD &= "层"
                        calcResult1.TQD &= "层"
                    End If
                    calcResult.TQD &= TQDZ
                    calcResult1.TQD &= TQDZ

                    '体积=长宽高，散水属于不规则体
                    If PubModule.isQDDERule = True Then
                        Dim colProDef As ArrayList = Nothing
                        Dim wJDProDef As ArrayList = Nothing
                        If GetUserDefineRule(ms, className, colProDef, wJDProDef) = True Then
                            CalcTytgVol(mainTYTGGeometry, colProDef, calcResult, className)
                            colItemSort.Add(calcResult, CStr(className))
                            colItemQDD.Add(calcResult, CStr(className))
                        Else
                            CalcTytgVol(mainTYTGGeometry, colProDef, calcResult, className)
                            CalcTytgVol(mainTYTGGeometry, wJDProDef, calcResult1, className)
                            colItemSort.Add(calcResult, CStr(className))
                            colItemQDD.Add(calcResult1, CStr(className))
                        End If
                    Else
                        ' Inline version of CalcTytgVol for the single-rule case, with the same
                        ' deductions and unit conversion.
                        Dim arrRule As ArrayList = Me.GetUserDefineRule(ms, className)
                        Dim interPoleVol As Double = 0, interGirderVol As Double = 0, interTytgVol As Double = 0 '相交柱体积、梁体积、土胎土工砖体积
                        Dim colInterPole As Collection, colInterGirder As Collection, colInterTYTG As Collection
                        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                            colInterPole = Nothing : colInterGirder = Nothing : colInterTYTG = Nothing
                            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Pole) Then
                                colInterPole = colPole
                            End If
                            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Girder) Then
                                colInterGirder = colGirder
                            End If
                            If arrRule.Contains(ModRuleString.TYTG_ArrRule_TYTG) Then
                                colInterTYTG = colTYTGVol
                            End If
                            GetIntersectVolume(mainTYTGGeometry, colInterPole, colInterGirder, colInterTYTG, interPoleVol, interGirderVol, interTytgVol, colDedectionClass, className)
                        End If
                        Dim tytgVolume As Double = mainTYTGGeometry.Volume * 304.8 * 304.8 * 304.8
                        calcResult.formula = CTDbl(tytgVolume / 1000 / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(0)) & CTDbl(interPoleVol / 1000 / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(2)) _
                            & CTDbl(interGirderVol / 1000 / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(5)) & CTDbl(interTytgVol / 1000 / 1000 / 1000)
                        calcResult.result = (tytgVolume - interPoleVol - interGirderVol - interTytgVol) / 1000 / 1000 / 1000
                        GetDedectionsCheckContent(curEle, colDedectionClass, MemoryProperDataClass.CurType, className, calcResult)
                        colItemSort.Add(calcResult, CStr(className))
                    End If
                ' Same calculation as 体积, but without the floor text.
                Case "实体体积"
                    If PubModule.isQDDERule = True Then
                        Dim colProDef As ArrayList = Nothing
                        Dim wJDProDef As ArrayList = Nothing
                        If GetUserDefineRule(ms, className, colProDef, wJDProDef) = True Then
                            CalcTytgVol(mainTYTGGeometry, colProDef, calcResult, className)
                            colItemSort.Add(calcResult, CStr(className))
                            colItemQDD.Add(calcResult, CStr(className))
                        Else
                            CalcTytgVol(mainTYTGGeometry, colProDef, calcResult, className)
                            CalcTytgVol(mainTYTGGeometry, wJDProDef, calcResult1, className)
                            colItemSort.Add(calcResult, CStr(className))
                            colItemQDD.Add(calcResult1, CStr(className))
                        End If
                    Else
                        Dim arrRule As ArrayList = Me.GetUserDefineRule(ms, className)
                        Dim interPoleVol As Double = 0, interGirderVol As Double = 0, interTytgVol As Double = 0 '相交柱体积、梁体积、土胎土工砖体积
                        Dim colInterPole As Collection, colInterGirder As Collection, colInterTYTG As Collection
                        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                            colInterPole = Nothing : colInterGirder = Nothing : colInterTYTG = Nothing
                            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Pole) Then
                                colInterPole = colPole
                            End If
                            If arrRule.Contains(ModRuleString.TYTG_ArrRule_Girder) Then
                                colInterGirder = colGirder
                            End If
                            If arrRule.Contains(ModRuleString.TYTG_ArrRule_TYTG) Then
                                colInterTYTG = colTYTGVol
                            End If
                            GetIntersectVolume(mainTYTGGeometry, colInterPole, colInterGirder, colInterTYTG, interPoleVol, interGirderVol, interTytgVol, colDedectionClass, className)
                        End If
                        Dim tytgVolume As Double = mainTYTGGeometry.Volume * 304.8 * 304.8 * 304.8
                        calcResult.formula = CTDbl(tytgVolume / 1000 / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(0)) & CTDbl(interPoleVol / 1000 / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(2)) _
                            & CTDbl(interGirderVol / 1000 / 1000 / 1000) & CStr(ModQYZHSJ.FormulaOperate(5)) & CTDbl(interTytgVol / 1000 / 1000 / 1000)
                        calcResult.result = (tytgVolume - interPoleVol - interGirderVol - interTytgVol) / 1000 / 1000 / 1000
                        GetDedectionsCheckContent(curEle, colDedectionClass, MemoryProperDataClass.CurType, className, calcResult)
                        colItemSort.Add(calcResult, CStr(className))
                    End If
                ' 面积 is computed only when enterprise rules are on. Otherwise calcResult is built
                ' but never added to either collection.
                Case "面积"
                    If PubModule.isQDDERule = True Then
                        Dim colProDef As ArrayList = Nothing
                        Dim wJDProDef As ArrayList = Nothing
                        If GetUserDefineRule(ms, className, colProDef, wJDProDef) = True Then
                            CalcTytgArea(mainTYTGGeometry, TempliteFace, DTTopFace, TempliteArea, DianTopArea, colProDef, calcResult, className)
                            colItemSort.Add(calcResult, CStr(className))
                            colItemQDD.Add(calcResult, CStr(className))
                        Else
                            CalcTytgArea(mainTYTGGeometry, TempliteFace, DTTopFace, TempliteArea, DianTopArea, colProDef, calcResult, className)
                            CalcTytgArea(mainTYTGGeometry, TempliteFace, DTTopFace, TempliteArea, DianTopArea, wJDProDef, calcResult1, className)
                            colItemSort.Add(calcResult, CStr(className))
                            colItemQDD.Add(calcResult1, CStr(className))
                        End If
                    End If
                ' The two brush cases differ only in the isAddTopFace argument. True keeps the top
                ' faces; False removes them from both the gross area and the deductions.
                Case "刷子面积"
                    If PubModule.isQDDERule = True Then
                        Dim colProDef As ArrayList = Nothing
                        Dim wJDProDef As ArrayList = Nothing
                        If GetUserDefineRule(ms, className, colProDef, wJDProDef) = True Then
                            CalcTytgBrushArea(mainTYTGGeometry, BrushFace, DTTopFace, TopestFace, BrushArea, DianTopArea, colProDef, True, calcResult, className)
                            colItemSort.Add(calcResult, className)
                            colItemQDD.Add(calcResult, className)
                        Else
                            CalcTytgBrushArea(mainTYTGGeometry, BrushFace, DTTopFace, TopestFace, BrushArea, DianTopArea, colProDef, True, calcResult, className)
                            CalcTytgBrushArea(mainTYTGGeometry, BrushFace, DTTopFace, TopestFace, BrushArea, DianTopArea, wJDProDef, True, calcResult1, className)
                            colItemSort.Add(calcResult, CStr(className))
                            colItemQDD.Add(calcResult1, CStr(className))
                        End If
                    End If
                Case "刷子面面积"
                    If PubModule.isQDDERule = True Then
                        Dim colProDef As ArrayList = Nothing
                        Dim wJDProDef As ArrayList = Nothing
                        If GetUserDefineRule(ms, className, colProDef, wJDProDef) = True Then
                            CalcTytgBrushArea(mainTYTGGeometry, BrushFace, DTTopFace, TopestFace, BrushArea, DianTopArea, colProDef, False, calcResult, className)
                            colItemSort.Add(calcResult, className)
                            colItemQDD.Add(calcResult, className)
                        Else
                            CalcTytgBrushArea(mainTYTGGeometry, BrushFace, DTTopFace, TopestFace, BrushArea, DianTopArea, colProDef, False, calcResult, className)
                            CalcTytgBrushArea(mainTYTGGeometry, BrushFace, DTTopFace, TopestFace, BrushArea, DianTopArea, wJDProDef, False, calcResult1, className)
                            colItemSort.Add(calcResult, CStr(className))
                            colItemQDD.Add(calcResult1, CStr(className))
                        End If
                    End If
                ' A plain sum of the TopestFace areas with no deductions. The same result object
                ' goes into both collections.
                Case ModRuleString.TYTG_ArrRule_MJJBMJ '模板基本面积
                    calcResult.formula = CTDbl(floorTopFace1 / 1000 / 1000)
                    calcResult.result = floorTopFace1 / 1000 / 1000
                    GetDedectionsCheckContent(TopestFace, colDedectionClass, MemoryProperDataClass.CurType, className, calcResult)
                    colItemSort.Add(calcResult, CStr(className))
                    colItemQDD.Add(calcResult, CStr(className))
                ' A plain sum of the BaseFace areas, handled the same way as the case above.
                Case ModRuleString.TYTG_ArrRule_TIJIJBMJ '体积基本面积
                    calcResult.formula = CTDbl(topFace1 / 1000 / 1000)
                    calcResult.result = topFace1 / 1000 / 1000
                    GetDedectionsCheckContent(BaseFace, colDedectionClass, MemoryProperDataClass.CurType, className, calcResult)
                    colItemSort.Add(calcResult, CStr(className))
                    colItemQDD.Add(calcResult, CStr(className))
                Case Else
                    '增加检查面的检查内容
                    Dim cf As CheckFace = GetCheckFaceValue(ms & className)
                    If cf IsNot Nothing Then
                        Dim checkArea As Double = 0
                        ' GetCheckFace returns the faces and writes their total area into
                        ' checkArea.
                        Dim colCheckFace As Collection = GetCheckFace(PubModule.m_doc, curEle, cf, checkArea)
                        If colCheckFace IsNot Nothing AndAlso colCheckFace.Count > 0 Then
                            Dim colProDef As ArrayList = Nothing
                            Dim wJDProDef As ArrayList = Nothing
                            If GetUserDefineRule(ms, className, colProDef, wJDProDef) = True Then
                                CalcTytgCheckFaceArea(mainTYTGGeometry, colCheckFace, checkArea, colProDef, calcResult, className)
                                colItemSort.Add(calcResult, CStr(className))
                                colItemQDD.Add(calcResult, CStr(className))
                            Else
                                CalcTytgCheckFaceArea(mainTYTGGeometry, colCheckFace, checkArea, colProDef, calcResult, className)
                                CalcTytgCheckFaceArea(mainTYTGGeometry, colCheckFace, checkArea, wJDProDef, calcResult1, className)
                                colItemSort.Add(calcResult, CStr(className))
                                colItemQDD.Add(calcResult1, CStr(className))
                            End If
                            ' Skips the zero result below. Inside a Select Case, Continue For
                            ' moves straight on to the next class name.
                            Continue For
                        End If
                    End If
                    ' Unknown names with no check face get an empty formula and zero, and are not
                    ' added to any collection.
                    calcResult.formula = ""
                    calcResult.result = 0
            End Select
        Next '***结束土胎土工砖

        '企业定额算法

        '如果存在企业定额则需要按此方法进一步计算
        If PubModule.isQDDERule Then
            ' The mode-specific results of both collections are computed first. GetQDResult then
            ' combines them, and GetEnterpriseResult works on colItemQDD last.
            GetItemResult(colItemSort, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colItemQDD, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colItemSort, colItemQDD)
            GetEnterpriseResult(colItemQDD)
        End If
    End Sub

    ''' <summary>
    ''' 计算土胎土工砖的体积
    ''' </summary>
    ''' <param name="curSolid">土胎土工砖实体</param>
    ''' <param name="colInterPole">相交柱子体积</param>
    ''' <param name="colInterGirder">相交梁体积</param>
    ''' <param name="colInterTYTG">相交土胎土工砖体积</param>
    ''' <param name="outPoleVol">需扣除的柱子体积</param>
    ''' <param name="outGirderVol">需扣除的梁体积</param>
    ''' <param name="outTYTGVol">需扣除的土胎土工砖体积</param>
    ''' <param name="col3DCheckId">三维检查列表</param>
    ''' <remarks></remarks>
    Private Overloads Sub GetIntersectVolume(ByVal curSolid As Solid, ByVal colInterPole As Collection, ByVal colInterGirder As Collection, ByVal colInterTYTG As Collection, ByRef outPoleVol As Double, ByRef outGirderVol As Double, ByRef outTYTGVol As Double, ByRef col3DCheckId As Collection, ByVal calcItem As String)
        ' A non-zero Count converts to True, so nothing is computed and the totals are unchanged
        ' unless some collection has members.
        If (colInterPole IsNot Nothing AndAlso colInterPole.Count) OrElse _
           (colInterGirder IsNot Nothing AndAlso colInterGirder.Count) OrElse _
           (colInterTYTG IsNot Nothing AndAlso colInterTYTG.Count) Then
            ' Each category calls the collection overload of GetIntersectVolume. All three calls
            ' share col3DCheckId and the wastage collection, and the results add to the ByRef
            ' totals.
            Dim mainSolid As Solid = curSolid
            Dim colMainWastageFace As New Collection  '该集合没有任何返回的地方,只是在函数里充当一个参数而已
            '******相交柱******
            outPoleVol += GetIntersectVolume(colInterPole, mainSolid, colMainWastageFace, col3DCheckId, False)
            '***************
            '******相交梁******
            outGirderVol += GetIntersectVolume(colInterGirder, mainSolid, colMainWastageFace, col3DCheckId, False)
            '***************
            '******相交土胎土工砖******
            outTYTGVol += GetIntersectVolume(colInterTYTG, mainSolid, colMainWastageFace, col3DCheckId, False)
            '***************
            AddErrorInfo(curEle, colMainWastageFace, calcItem)
        End If
    End Sub

    ''' <summary>
    ''' 获取与当前构件相交的构件，并按构件类别放入对应的集合中
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="tytg"></param>
    ''' <remarks></remarks>
    Private Sub GetAllTYTGInterElems(ByVal doc As Document, ByVal tytg As Element)
        '获取所有相交构件
        Dim interElems As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, tytg, False, False, False)
        ' A Nothing search result leaves every collection empty, so every later calculation
        ' deducts nothing.
        If interElems IsNot Nothing Then
            For Each sm As Element In interElems
                ' The search result can include the element itself, which is skipped here.
                If sm.Id.IntegerValue <> tytg.Id.IntegerValue Then
                    Dim smName As String = MemoryProperDataClass.GetComponentClassName(sm, sm.Document, "类型")
                    ' This check runs before the class switch, so a floor or roof can also land in
                    ' one of the class collections.
                    If TypeOf sm Is Floor OrElse TypeOf sm Is FootPrintRoof Then
                        colHostElem.Add(sm)
                    End If
                    Select Case smName
                        ' Brick walls go into two collections: colTWall for area work, and colWall
                        ' for length and check faces.
                        Case "砖墙", "砖墙_1" '取所有砖墙
                            colTWall.Add(sm)
                            colWall.Add(sm)
                        Case "土坯墙", "土坯墙_1", "土坯墙_2" '取所有土坯墙
                            colQWall.Add(sm)
                            colWall.Add(sm)
                        Case "梁", "梁_1", "梁_2", "梁_3"
                            ' Beams in category -2000123 are dropped entirely by jumping to
                            ' ContinueNextSm.
                            If sm.Category IsNot Nothing AndAlso sm.Category.Id.IntegerValue = -2000123 Then
                                GoTo ContinueNextSm
                            End If
                            colGirder.Add(sm)
                        Case "柱", "柱_1", "柱_2"
                            colPole.Add(sm)
                        Case "土坯土面" '土坯土面（将土工砖中的任意一个取进来，用于计算出面积）
                            colTYTGArea.Add(sm)
                            '土胎土工砖........
                            If sm.Id.IntegerValue > Me.curEle.Id.IntegerValue Then
                                colTYTG1.Add(sm)
                            Else
                                colTYTG2.Add(sm)
                            End If
                            colTYTGVol.Add(sm)
                        Case "地面"
                            colFloor.Add(sm)
                    End Select
                End If
ContinueNextSm:
            Next
        End If
    End Sub
End Class
