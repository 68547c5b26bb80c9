' Computes quantity results for a board element (curEle) from its Revit solid and its 2D outline,
' one result per rule code returned by GetClassnameCount for the current type. CalcYZB() measures
' the solid's height into the Ply field and replaces CurGraphy with the solid's lowest bottom
' face, then calls the CalcYZB overload, which reads both. The overload sorts elements of the
' class-level colYZB into the colCrossBoard1 and colCrossBoard2 fields and computes a volume, less
' openings when the rule list asks for it. CalcYZKTB() does the same for a second solid kind,
' using face areas and the solid's volume. Both fill two collections keyed by rule code and pass
' them on only when isQDDERule is True; a helper attaches side-face lists to a result for 3D
' checking.
Imports Autodesk.Revit.DB
Imports System.Math
Imports CPTCalc.PubModule
Imports Autodesk.Revit.ApplicationServices
Imports BaseControlLibrary
Imports System.Collections.Generic
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Plumbing
Imports CptLib
Imports CommonLib
Imports CadLib
Imports Graphics2DLib
Imports ElevationLib

Partial Public Class BoardClass
    Inherits BaseGraphy

#Region "依照原先计算规则计算的集合"
    ''' <summary>
    ''' 原先预制板的计算
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcYZB()
        '根据规则计算
        Dim col1 As Collection = GetClassnameCount(MemoryProperDataClass.CurType)

        ' This local colYZB hides the class-level colYZB that the CalcYZB overload iterates, so
        ' the two are different collections; both local collections are keyed by rule code, and
        ' Collection.Add throws if a key that reaches a Case is added twice.
        Dim colYZB As New Collection

        Dim colQD As New Collection

        Dim sChar As String = ""

        '添加构件的所有属性
        AddCharacteristic(curEle, sChar)

        Dim dAreaFrom As Double = 0 '总投影面积的上表面积
        Dim dAreaTo As Double = 0 '总投影面积的下表面积
        Dim dArea As Double = 0

        ' Floor elements skip this step, so Ply and CurGraphy keep whatever values they already
        ' hold.
        If TypeOf curEle Is Autodesk.Revit.DB.Floor Then

        Else
            Dim boardSolid As Autodesk.Revit.DB.Solid = GetYZBSolid(curEle)

            If boardSolid IsNot Nothing Then
                Dim bdBox As BoundingBoxXYZ = boardSolid.GetBoundingBox()

                ' Bounding-box height in feet times 304.8 gives millimetres (0.5 ft becomes 152.4
                ' mm); the overload uses Ply as the thickness factor.
                Ply = (bdBox.Max.Z - bdBox.Min.Z) * 304.8
                '替换失效的图形集合
                CurGraphy = CalcGeometry2D.GetSolidLowBottomFace(boardSolid)
            End If
        End If

        ' CalcArea fills the three values by reference and returns whether the outline is
        ' rectangular; isRect decides below between the product of the first two values and dArea.
        Dim isRect As Boolean = CalcArea(CurGraphy, dAreaFrom, dAreaTo, dArea)

        If dAreaFrom > dAreaTo Then
            Dim dTemp As Double = dAreaTo
            dAreaTo = dAreaFrom
            dAreaFrom = dTemp
        End If


        For Each sTemp As String In col1
            '为了防止材质不参与规则，导致计算没有显示计算规则，可根据构件和计算条件进行传值备注
            Dim CalEle As New CalcResult With {.characteristic = sChar, .remark = GetRemark(curEle, curValue.cptClass, sTemp)}
            Dim NewCalEle As New CalcResult With {.characteristic = sChar, .remark = GetRemark(curEle, curValue.cptClass, sTemp)}

            ' A fresh qdColl per code is passed to the overload as col3DCheckId, which hands it to
            ' GetBoardSubVol.
            Dim qdColl As New Collection
            Select Case sTemp
                Case "G4.5.7" '面层面积
                    CalEle.formula = "   " & CTDbl(dAreaTo / 1000) '保留面层面积
                    CalEle.result = dAreaTo / 1000
                    colYZB.Add(CalEle, sTemp)
                    colQD.Add(CalEle, sTemp)
                Case "G4.5.7.1" '底面面积
                    CalEle.formula = "   " & CTDbl(dAreaFrom / 1000) '保留面层面积
                    CalEle.result = dAreaFrom / 1000
                    colYZB.Add(CalEle, sTemp)
                    colQD.Add(CalEle, sTemp)
                Case "G4.5.7.2"
                    If isRect Then
                        CalEle.formula = "   " & CTDbl(dAreaTo / 1000) & "  ×  " & CTDbl(dAreaFrom / 1000)

                        ' Each value is divided by 1000 alone but the product by 1000 twice: 1200
                        ' and 6000 give a formula showing 6 and 1.2 and a result of 7.2.
                        CalEle.result = dAreaFrom * dAreaTo / 1000 / 1000
                    Else
                        ' dArea is divided by 1000 twice, so 7,200,000 gives 7.2.
                        CalEle.formula = "   " & CTDbl(dArea / 1000 / 1000)
                        CalEle.result = dArea / 1000 / 1000
                    End If
                    colYZB.Add(CalEle, sTemp)
                    colQD.Add(CalEle, sTemp)
                ' Computed exactly as G4.5.7.2.
                Case "G4.5.7.3"
                    If isRect Then
                        CalEle.formula = "   " & CTDbl(dAreaTo / 1000) & "  ×  " & CTDbl(dAreaFrom / 1000)

                        CalEle.result = dAreaFrom * dAreaTo / 1000 / 1000
                    Else
                        CalEle.formula = "   " & CTDbl(dArea / 1000 / 1000)
                        CalEle.result = dArea / 1000 / 1000
                    End If
                    colYZB.Add(CalEle, sTemp)
                    colQD.Add(CalEle, sTemp)
                Case "G4.5.7.4"
                    ' Both lists start as Nothing and are filled by reference in
                    ' GetUserDefineRule; the overload skips opening handling when its list is
                    ' Nothing or empty.
                    Dim sListBoardRule As ArrayList = Nothing
                    Dim sListCutBoardRule As ArrayList = Nothing

                    Dim sGDType As String = MemoryProperDataClass.CurType
                    '用户自定义
                    If GetUserDefineRule(sGDType, sTemp, sListBoardRule, sListCutBoardRule) = True Then
                        ' The arguments map as height = dAreaTo, width = dAreaFrom and Area =
                        ' dArea; on this branch only the board rule list is used and its numbers
                        ' are copied so both collections show the same result.
                        CalcYZB(sListBoardRule, dAreaTo, isRect, CalEle, dArea, dAreaFrom, sTemp, qdColl)

                        NewCalEle.formula = CalEle.formula
                        NewCalEle.result = CalEle.result
                        colYZB.Add(CalEle, sTemp)
                        colQD.Add(NewCalEle, sTemp)
                    Else
                        ' Here the board rule list drives the colYZB result and the cut-board rule
                        ' list drives the colQD result, so the two may differ.
                        CalcYZB(sListBoardRule, dAreaTo, isRect, CalEle, dArea, dAreaFrom, sTemp, qdColl)


                        CalcYZB(sListCutBoardRule, dAreaTo, isRect, NewCalEle, dArea, dAreaFrom, sTemp, qdColl)

                        colYZB.Add(CalEle, sTemp)
                        colQD.Add(NewCalEle, sTemp)
                    End If


            End Select
        Next

        ' The collections built above are passed on only when isQDDERule is True.
        If isQDDERule = True Then
            GetItemResult(colYZB, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colQD, BaseGraphy.Mode.ZDYQD)
            'qdcj
            GetQDResult(colYZB, colQD)
            '简易计算规则添加
            GetEnterpriseResult(colQD)
        End If
    End Sub

    ''' <summary>
    ''' 套用计算规则
    ''' </summary>
    ''' <param name="arrRule">计算规则</param>
    ''' <param name="height">图形的高度</param>
    ''' <param name="isRect">图形类型：true 矩形；false 异形</param>
    ''' <param name="calcResult">计算结果</param>
    ''' <remarks></remarks>
    Public Sub CalcYZB(ByVal arrRule As ArrayList, ByVal height As Double,
                                       ByVal isRect As Boolean, ByRef calcResult As CalcResult, ByVal Area As Double,
                                       ByVal width As Double, ByVal countItem As String, ByVal col3DCheckId As Collection)
        Dim doc As Document = m_doc
        Dim app As Application = m_app
        Dim elem As Element = curEle
        ' The same GetBoardXS call is made for each crossing element below, and both results are
        ' compared with 1 to a tolerance of 0.00001.
        Dim holeXS As Double = GetBoardXS(doc, app, elem)

        Dim sideXS As Double = 0
        Dim topArea As Double = 0
        Dim bottomArea As Double = 0
        Dim holeArea As Double = 0

        Dim listTopFace As New List(Of Face)
        Dim listSideFace As New List(Of Face)
        Dim listBottomFace As New List(Of Face)

        '求上面的12种类型标准扣减项
        Dim bStander As Boolean = IsStanderBoard(curEle, topArea, listTopFace, sideXS, listSideFace, bottomArea, listBottomFace, _
                                       holeArea)

        ' These fields are replaced on every call, so they hold only the split made by the latest
        ' call.
        colCrossBoard1 = New Collection
        colCrossBoard2 = New Collection

        Dim solidObj As Solid = Nothing
        Dim boardObjSolid As Solid = Nothing

        '得到板solid和其中一个子体extrusion或blend体
        If bStander = True AndAlso Abs(holeXS - 1) < 0.00001 Then '如果开孔的底面积等于柱实体的水平投影面积
            solidObj = GetBoardSolid(curEle, bStander, boardObjSolid)

            For Each crossEle As Element In colYZB
                Dim doc3 As Document = m_doc
                Dim app3 As Application = m_app
                Dim elem3 As Element = crossEle
                Dim crossXS As Double = GetBoardXS(doc3, app3, elem3)
                ' In this branch set 1 needs both a larger element id and a factor near 1; a
                ' larger id with a factor of 0.8 goes to set 2.
                If (crossEle.Id.IntegerValue > curEle.Id.IntegerValue) AndAlso Abs(crossXS - 1) < 0.00001 Then
                    colCrossBoard1.Add(Item:=crossEle)
                Else
                    colCrossBoard2.Add(Item:=crossEle)
                End If
            Next
        Else
            solidObj = GetBoardSolid(curEle, bStander, boardObjSolid)

            For Each crossEle As Element In colYZB
                Dim doc3 As Document = m_doc
                Dim app3 As Application = m_app
                Dim elem3 As Element = crossEle
                Dim crossXS As Double = GetBoardXS(doc3, app3, elem3)

                ' Here either condition is enough, so the same crossing element can land in a
                ' different set depending on bStander and holeXS of the current board.
                If crossEle.Id.IntegerValue > curEle.Id.IntegerValue OrElse Abs(crossXS - 1) < 0.00001 Then '如果开孔的底面积等于柱实体的水平投影面积
                    colCrossBoard1.Add(Item:=crossEle)
                Else
                    colCrossBoard2.Add(Item:=crossEle)
                End If
            Next
        End If

        Dim re As New BoardInterElem
        Dim bHasHoleHeight As Boolean = False

        ' If arrRule is Nothing or empty, no opening is deducted and re.holeSolid stays unset.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("开口深度") OrElse arrRule.Contains("开口个数应过滤空值") Then
                bHasHoleHeight = True
                re.holeSolid = boardObjSolid
            End If
        End If

        If isRect Then '计算矩形面积
            '计算带孔截面积时，由于有结算序号3的开口面积。 先计算结算序号3的总面积， 并扣减
            Dim holeSumArea As Double = 0
            If bHasHoleHeight Then
                ' The opening area is subtracted in mm² before multiplying by Ply, so it reduces
                ' the area, not the volume directly.
                holeSumArea = GetBoardHoleArea(m_doc, m_app, curEle, 0, CurGraphy)
            End If

            calcResult.formula = "   （" & CTDbl(height / 1000) _
                      & "  ×  " & CTDbl(width / 1000) & "－" & _
                      CTDbl(holeSumArea / 1000 / 1000) & "）×" & CTDbl(Ply / 1000)

            ' With height 6000, width 1200, no opening and Ply 120, the result is 6000 × 1200 ×
            ' 120 / 1e9 = 0.864 m³.
            calcResult.result = (width * height - holeSumArea) * Ply / 1000 / 1000 / 1000

        Else '只计算最外轮廓范围（异形）
            ' GetBoardSubVol runs whether or not opening rules apply; re carries holeSolid only
            ' when bHasHoleHeight was set.
            Dim boardVolInfo As BoardVolInfo = GetBoardSubVol(solidObj, re, col3DCheckId, countItem)

            calcResult.formula = "   " & CTDbl(Area / 1000 / 1000) & "×  " & CTDbl(Ply / 1000)

            ' Area in mm² times Ply in mm divided by 1e9 gives m³: 7,200,000 × 120 gives 0.864.
            calcResult.result = Area * Ply / 1000 / 1000 / 1000
            '计算用于称之的体积
            If bHasHoleHeight Then
                ' The intersected opening volume is scaled by the same 1e9 and taken off both the
                ' formula text and the result.
                calcResult.formula += "－" & CTDbl(boardVolInfo.interHoleVol / 1000 / 1000 / 1000)
                calcResult.result -= boardVolInfo.interHoleVol / 1000 / 1000 / 1000
            End If
        End If
    End Sub
#End Region

#Region "真空板的计算"
    ''' <summary>
    ''' 预应力空心板的计算
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcYZKTB()
        Dim col1 As Collection = GetClassnameCount(MemoryProperDataClass.CurType)

        Dim colYZB As New Collection

        Dim colQD As New Collection

        Dim sChar As String = ""

        '添加构件的所有属性
        AddCharacteristic(curEle, sChar)

        Dim dArea As Double = 0 '总投影面积
        Dim dHeight As Double = 0
        Dim dVol As Double = 0

        ' If this returns Nothing, CurGraphy keeps its previous value and dReA and dHeightArea
        ' stay 0.
        Dim boardSolid As Autodesk.Revit.DB.Solid = GetYZKTBSolid(curEle)

        If boardSolid IsNot Nothing Then
            Dim bdBox As BoundingBoxXYZ = boardSolid.GetBoundingBox()

            '替换失效的图形集合
            CurGraphy = CalcGeometry2D.GetSolidLowBottomFace(boardSolid)
        End If

        Dim faceArray As New FaceArray
        Dim dReA As Double = 0 '空心板上下底面面积
        Dim dHeightArea As Double = 0

        If boardSolid IsNot Nothing Then

            Dim bottomFace As Face = Nothing
            ' maxBottom ends at the highest up-facing planar face. maxGraphy moves to a lower face
            ' only when that face is the first found or larger than the face held. The board
            ' height itself comes from the solid's bounding box.
            Dim maxBottom As Double = -2147483648 '定义为最小的整数
            Dim maxGraphy As Double = 2147483647 '定义为最大的整数
            Dim dDownA As Double = 0

            For Each boardFace As Face In boardSolid.Faces
                If TypeOf boardFace Is PlanarFace Then
                    ' The normal is sampled at UV(0.5, 0.5); a Z within PRECISION of +1 marks an
                    ' up-facing face, of −1 a down-facing one.
                    If Abs(boardFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                        Dim pFace As PlanarFace = CType(boardFace, PlanarFace)
                        Dim o As Double = pFace.Origin.Z * 304.8
                        If o > maxBottom Then
                            maxBottom = o
                        End If
                        If o < maxGraphy Then
                            If bottomFace Is Nothing Then
                                maxGraphy = o '添加最小的
                                bottomFace = boardFace
                            Else
                                If bottomFace.Area < boardFace.Area Then
                                    maxGraphy = o '添加最小的
                                    bottomFace = boardFace
                                End If
                            End If
                        End If
                    ElseIf Abs(boardFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        faceArray.Append(boardFace)
                        ' dDownA sums the down-facing planar faces and dReA takes that sum after the
                        ' loop. 304.8² turns ft² into mm², so 1 ft² becomes 92,903.04 mm².
                        dDownA += boardFace.Area * 304.8 * 304.8 '空心板上下底面面积
                    Else
                        'AngleTo使用
                        If Not (boardFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) < Math.PI / 2) OrElse _
                            Abs(boardFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - Math.PI / 2) <= 0.0001 Then
                            ' Accepts faces whose normal is at or beyond 90° from +Z, with
                            ' anything within 0.0001 radians of π/2 treated as 90°.
                            faceArray.Append(boardFace)
                            dReA = boardFace.Area * 304.8 * 304.8 '空心板上下底面面积
                        End If
                    End If
                Else
                    faceArray.Append(boardFace)
                    dReA = boardFace.Area * 304.8 * 304.8 '空心板上下底面面积
                End If
            Next

            dReA = dDownA
            Dim hBox As BoundingBoxXYZ = boardSolid.GetBoundingBox()
            dHeightArea = (hBox.Max.Z - hBox.Min.Z) * 304.8 '求取板的高度
        End If


        ' CalcArea fills its outputs in the same order as in CalcYZB, so dArea and dHeight
        ' correspond to dAreaFrom and dAreaTo there, and dVol to dArea.
        Dim isRect As Boolean = CalcArea(CurGraphy, dArea, dHeight, dVol)

        ' After the swap dArea is no larger than dHeight; 6000 and 1200 become dArea = 1200,
        ' dHeight = 6000.
        If dArea > dHeight Then
            Dim dTemp As Double = dHeight
            dHeight = dArea
            dArea = dTemp
        End If

        For Each sTemp As String In col1
            Dim CalEle As New CalcResult With {.characteristic = sChar, .remark = GetRemark(curEle, curValue.cptClass, sTemp)}
            Dim NewCalEle As New CalcResult With {.characteristic = sChar, .remark = GetRemark(curEle, curValue.cptClass, sTemp)}
            Dim qdColl As New Collection
            Select Case sTemp
                Case "G4.5.7.2"
                    If isRect Then
                        CalEle.formula = "   " & CTDbl(dHeight / 1000) & "  ×  " & CTDbl(dArea / 1000)
                        CalEle.result = dArea * dHeight / 1000 / 1000
                    Else
                        CalEle.formula = "   " & CTDbl(dVol / 1000 / 1000)
                        ' For a non-rectangular outline, the third CalcArea output divided by 1000
                        ' twice is used instead of the product.
                        CalEle.result = dVol / 1000 / 1000
                    End If
                    colYZB.Add(CalEle, sTemp)
                    colQD.Add(CalEle, sTemp)
                ' Both codes get the same value, the summed down-facing area: two 3,600,000 mm²
                ' faces give 7.2.
                Case "G4.5.7", "G4.5.7.1" '单机的上下表面积
                    CalEle.formula = "   " & CTDbl(dReA / 1000 / 1000) '保留面层面积
                    CalEle.result = dReA / 1000 / 1000
                    colYZB.Add(CalEle, sTemp)
                    colQD.Add(CalEle, sTemp)

                Case "G4.5.7.5", "G4.5.7.6" '实心体积

                    If Not boardSolid Is Nothing Then
                        Dim skz As Double = boardSolid.Volume
                        ' Cubing 304.8 turns ft³ into mm³: 1 ft³ is 28,316,846.592 mm³, and
                        ' dividing by 1e9 gives about 0.0283 m³.
                        Dim skz1 As Double = skz * 304.8 * 304.8 * 304.8

                        Dim sCalForm As String = "   " & CTDbl(skz1 / 1000 / 1000 / 1000) '计算公式最外面部分
                        Dim lValue As Double = skz1 / 1000 / 1000 / 1000 '计算结果
                        CalEle.formula = sCalForm
                        CalEle.result = lValue
                    End If

                    ' When boardSolid is Nothing, CalEle is still added with its formula and
                    ' result left unset.
                    colYZB.Add(CalEle, sTemp)
                    colQD.Add(CalEle, sTemp)

                Case "G4.5.7.3"
                    ' The board height from the solid's bounding box, in millimetres, shown in metres.
                    CalEle.formula = "   " & CTDbl(dHeightArea / 1000)
                    CalEle.result = dHeightArea / 1000
                    colYZB.Add(CalEle, sTemp)
                    colQD.Add(CalEle, sTemp)
            End Select
        Next

        ' Same post-processing as in CalcYZB, run only when isQDDERule is True.
        If isQDDERule = True Then
            GetItemResult(colYZB, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colQD, BaseGraphy.Mode.ZDYQD)
            'qdcj
            GetQDResult(colYZB, colQD)
            '简易计算规则添加
            GetEnterpriseResult(colQD)
        End If

    End Sub

#End Region

    '获取侧边面的检查元素
    Private Sub GetSideFaceCheckContent(ByVal isAddSide As Boolean, _
                                        ByVal isAddHoleSide As Boolean, _
                                        ByRef listSideFace As List(Of Face), _
                                        ByRef listHoleSideFace As List(Of Face), _
                                        ByRef calcResult As CalcResult)
        ' Nothing is added when both flags are False; each flag adds one entry, the side entry
        ' before the hole-side entry, and the collection is created only when missing, so existing
        ' entries stay.
        If isAddHoleSide OrElse isAddSide Then
            If isAddSide Then
                If calcResult.col3DCheckAddContent Is Nothing Then
                    calcResult.col3DCheckAddContent = New Collection
                End If

                Dim content As New CheckContent
                content.name = "项目：板侧边（有洞边）面积 计算面：侧边（有洞边）"
                ' obj holds the list object itself, so later changes to listSideFace show up in
                ' this check content.
                content.obj = listSideFace

                calcResult.col3DCheckAddContent.Add(Item:=content)
            End If


            If isAddHoleSide Then
                If calcResult.col3DCheckAddContent Is Nothing Then
                    calcResult.col3DCheckAddContent = New Collection
                End If

                Dim content As New CheckContent
                content.name = "项目：板侧边（无洞边）面积 计算面：侧边（无洞边）"
                content.obj = listHoleSideFace

                ' Add is called without a key, so repeated calls append further entries instead of
                ' replacing them.
                calcResult.col3DCheckAddContent.Add(Item:=content)
            End If
        End If
    End Sub

End Class
