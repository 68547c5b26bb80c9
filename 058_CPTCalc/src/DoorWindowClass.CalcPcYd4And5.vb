' Computes quantity figures for the parts of a window opening in the 4 and 5 variants. Each
' routine turns keywords found in arrRule into flags. It then writes a readable expression into
' calcResult.formula and the matching number into calcResult.result, and finally passes calcResult
' to GetDedectionsCheckContent. The groove routines (CalcYdVol4, CalcYdArea4, CalcYdVol5) subtract
' the overlaps that GetInterVol or GetInterArea report, and also return their expression and value
' through ByRef parameters. The frame routines (CalcPcArea4, CalcPcVol5, CalcPcArea5) receive
' those groove figures as plain inputs and append them when the rule contains 槽, so a caller that
' wants them included must run the matching groove routine first. Lengths are handled in
' millimetres and divided by 1000 once per dimension, giving metres, square metres or cubic
' metres.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms.ListView
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection
Imports CPTCalc.ciYuanGongShi
Imports CPTCalc.fun
Imports CPTCalc.RevitData
Imports CPTCalc.sysCommandInfo
Imports CPTCalc.sysUserOptionInfo
Imports ElevationLib.ElevationCommand
Imports CptLib
Imports ElevationLib

Partial Public Class DoorWindowClass
    Inherits BaseGraphy
#Region "窗"
    ''' <summary>
    ''' 计算窗樘口体积
    ''' </summary>
    Private Sub CalcYdVol4(ByVal arrRule As ArrayList, _
                           ByRef calcResult As CptLib.CalcResult, _
                           ByVal countItem As String, _
                           ByVal ydSolid As Solid, _
                           ByVal bottomlenght As Double, _
                           ByVal ydLeftLenght As Double, _
                           ByVal ydRightLenght As Double, _
                           ByVal wallply As Double, _
                           ByVal ydHeight As Double, _
                           ByRef calcYDVolFormula As String, _
                           ByRef calcYDVolResult As Double)
        '根节点判定
        Dim colPole As Collection = Nothing
        ' The column and wall collections stay Nothing unless the rule names them, so GetInterVol
        ' receives only the collections the rule asks for; with a missing or empty rule both are
        ' passed as Nothing.
        Dim colTWall As Collection = Nothing
        If Not arrRule Is Nothing Then
            If arrRule.Count > 0 Then
                If arrRule.Contains("柱") Then
                    colPole = Me.colPole
                End If
                If arrRule.Contains("墙") Then
                    colTWall = Me.colTWall
                End If
            End If
        End If
        ' GetInterVol fills both values through its ByRef arguments; the triple division by 1000
        ' below treats them as cubic millimetres, the same unit as the box volume they are
        ' subtracted from.
        Dim InterVolume As Double = 0
        Dim alReadyCalc As Double = 0
        '2014  7.14 柱 自定义洞 体积裁切
        GetInterVol(ydSolid, colPole, colTWall, InterVolume, alReadyCalc, countItem)
        '工程量表达式
        calcYDVolFormula = "(" & CTDbl(bottomlenght / 1000.0# + (ydLeftLenght + ydRightLenght) / 1000.0#) & "*" & CTDbl(wallply / 1000.0#) & "*" & CTDbl(ydHeight / 1000.0#) & ")-" & CTDbl(InterVolume / 1000.0# / 1000.0# / 1000.0#) & "-" & CTDbl(alReadyCalc / 1000.0# / 1000.0# / 1000.0#)
        '计算结果
        calcYDVolResult = ((bottomlenght + (ydLeftLenght + ydRightLenght)) * wallply * ydHeight - InterVolume - alReadyCalc) / 1000.0# / 1000.0# / 1000.0#
        ' The groove is treated as a box whose length is the bottom length plus both side lengths.
        ' For example, (1000 + 300 + 300) × 240 × 100 mm gives 38,400,000 mm³, which is 0.0384 m³
        ' before deductions. The same text and value also leave through the ByRef parameters so
        ' that a frame routine can append them.
        calcResult.formula = calcYDVolFormula
        calcResult.result = calcYDVolResult
        '增加未计算原因 2014  7.13
        Dim ListAllReason As New Collection
        '获取当前构件的不计算原因
        GetDedectionsCheckContent(curEle, ListAllReason, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    '计算窗口周长 窗
    Private Sub CalcPcArea4(ByVal arrRule As ArrayList, _
                            ByRef calcResult As CptLib.CalcResult, _
                            ByVal countItem As String, _
                            ByVal isHaveTop As Boolean, _
                            ByVal toplenght As Double, _
                            ByVal topwidth As Double, _
                            ByVal topheight As Double, _
                            ByVal bottomlenght As Double, _
                            ByVal bottomwidth As Double, _
                            ByVal bottomheight As Double, _
                            ByVal lenght As Double, _
                            ByVal dzWidth As Double, _
                            ByVal dzHeight As Double, _
                            ByVal calcYDAreaFormula As String, _
                            ByVal calcYDAreaResult As Double)
        ' Each flag records whether the rule names that part; every enabled part then adds its
        ' area in square metres to calcResult, and the top sill additionally requires isHaveTop.
        Dim isTop As Boolean = False
        Dim isBottom As Boolean = False
        Dim isYD As Boolean = False
        Dim isDZ As Boolean = False
        If Not arrRule Is Nothing Then
            If arrRule.Count > 0 Then
                If arrRule.Contains("顶槛板") Then
                    isTop = True
                End If
                If arrRule.Contains("底槛板") Then
                    isBottom = True
                End If
                If arrRule.Contains("槽") Then
                    isYD = True
                End If
                If arrRule.Contains("单扇") Then
                    isDZ = True
                End If
            End If
        End If
        ' Only this branch assigns rather than appends. When it does not run, the later pieces
        ' beginning with '+' are added onto whatever formula and result calcResult already held,
        ' and the text then starts with '+'.
        If isHaveTop Then
            If isTop Then
                calcResult.formula = "(" & CTDbl(toplenght / 1000.0#) & "*" & CTDbl(topwidth / 1000.0#) & "+(" & CTDbl(toplenght / 1000.0#) & "+2*" & CTDbl(topwidth / 1000.0#) & ")*" & _
                                     CTDbl(topheight / 1000.0#) & ")"
                ' Top sill area is the plan face L·W plus a strip of height H along L + 2W. For
                ' example, L=1000, W=200, H=50 gives 200,000 + 1,400·50 = 270,000 mm², which is
                ' 0.27 m².
                calcResult.result = (toplenght * topwidth + (toplenght + 2 * topwidth) * topheight) / 1000.0# / 1000.0#
            End If
        End If
        If isBottom Then
            calcResult.formula += "+(" & CTDbl(bottomlenght / 1000.0#) & "*" & CTDbl(bottomwidth / 1000.0#) & "+(" & CTDbl(bottomlenght / 1000.0#) & "+2*" & CTDbl(bottomwidth / 1000.0#) & ")*" & _
                                  CTDbl(bottomheight / 1000.0#) & ")"
            ' Same shape as the top sill, built from the bottom dimensions; += keeps any top sill
            ' figure already present.
            calcResult.result += (bottomlenght * bottomwidth + (bottomlenght + 2 * bottomwidth) * bottomheight) / 1000.0# / 1000.0#
        End If

        If isDZ Then
            calcResult.formula += "+(" & CTDbl(lenght / 1000.0#) & "*2+" & CTDbl(width / 1000.0#) & "*2+(" & CTDbl((lenght - dzWidth) / 1000.0#) & "+" & _
                                     CTDbl((width - dzWidth / 2) / 1000.0#) & ")*2*" & CTDbl(dzHeight / 1000.0#) & ")"
            ' The result is (2·lenght + 4·width − 2·dzWidth)·dzHeight. For example, lenght=1000,
            ' width=200, dzWidth=50, dzHeight=100 gives (2000 + 800 − 100)·100 = 270,000 mm²,
            ' which is 0.27 m².
            calcResult.result += (lenght * 2 + width * 4 - 2 * dzWidth) * dzHeight / 1000.0# / 1000.0#
        End If
        ' The groove text and value are only read here, so they must already hold the groove's
        ' figures, such as the ByRef outputs of CalcYdArea4.
        If isYD Then
            calcResult.formula += "+" & calcYDAreaFormula & ""
            calcResult.result += calcYDAreaResult
        End If
        ' If the groove expression passed in is empty, appending it leaves a dangling '+', and
        ' this step removes it; a formula that is still Nothing is skipped.
        If calcResult.formula IsNot Nothing Then
            If calcResult.formula.EndsWith("+") Then
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
            End If
        End If
        '增加未计算原因 2014  7.13
        Dim ListAllReason As Collection = New Collection
        '获取当前构件的不计算原因
        GetDedectionsCheckContent(curEle, ListAllReason, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Computes the groove surface area. When the rule contains 侧边墙, the faces searched for
    ''' overlaps switch from listFace to listAllFace, and both side walls, 2·wallply·ydHeight, are
    ''' added to the area.
    ''' </summary>
    Private Sub CalcYdArea4(ByVal arrRule As ArrayList, _
                            ByRef calcResult As CptLib.CalcResult, _
                            ByVal countItem As String, _
                            ByVal listFace As List(Of Face), _
                            ByVal listAllFace As List(Of Face), _
                            ByVal ydSolid As Solid, _
                            ByVal bottomlenght As Double, _
                            ByVal ydLeftLenght As Double, _
                            ByVal ydRightLenght As Double, _
                            ByVal ydHeight As Double, _
                            ByVal bottomheight As Double, _
                            ByVal wallply As Double, _
                            ByRef calcYDAreaFormula As String, _
                            ByRef calcYDAreaResult As Double)
        '根节点判定
        Dim colPole As Collection = Nothing
        ' Left as Nothing unless the rule contains 墙, just as the column collection depends on 柱.
        Dim colTWall As Collection = Nothing
        Dim calcFace As List(Of Face) = listFace
        ' Stays 0 unless 侧边墙 is in the rule, so without it no side wall area is added.
        Dim sideWallFaceArea As Double = 0
        If Not arrRule Is Nothing Then
            If arrRule.Count > 0 Then
                If arrRule.Contains("柱") Then
                    colPole = Me.colPole
                End If
                If arrRule.Contains("墙") Then
                    colTWall = Me.colTWall

                End If

                If arrRule.Contains("侧边墙") Then
                    calcFace = listAllFace
                    sideWallFaceArea = (wallply * ydHeight) * 2
                End If
            End If
        End If
        ' GetInterArea fills these values. Unlike the volume routines, they are subtracted below
        ' without unit scaling, so this code takes them as already in square metres.
        Dim InterArea As Double = 0
        Dim alReadyCalc As Double = 0
        '2014  7.14 柱 自定义洞 面积裁切
        GetInterArea(ydSolid, calcFace, colPole, colTWall, InterArea, alReadyCalc, countItem)
        '工程量表达式
        calcYDAreaFormula = "(" & CTDbl(bottomlenght / 1000.0# + (ydLeftLenght + ydRightLenght) / 1000.0#) & ")*" & CTDbl(ydHeight / 1000.0#) & "+" & CTDbl(sideWallFaceArea / 1000.0# / 1000.0#) & _
        "-" & CTDbl(bottomlenght / 1000.0#) & "*" & CTDbl(bottomheight / 1000.0#) & "-" & CTDbl(InterArea) & "-" & CTDbl(alReadyCalc)
        '计算结果
        calcYDAreaResult = ((bottomlenght + (ydLeftLenght + ydRightLenght)) * 2 * ydHeight + sideWallFaceArea - bottomlenght * bottomheight) / 1000.0# / 1000.0# - (InterArea + alReadyCalc)
        ' The result is 2·(bottom + left + right)·ydHeight, plus the side walls, minus the bottom
        ' band, all divided by 1000². For example, 1000/500/500 mm, ydHeight 200, bottomheight 50
        ' and wallply 240 with 侧边墙 give 800,000 + 96,000 − 50,000 = 846,000 mm², which is 0.846 m²
        ' before deductions.
        calcResult.formula = calcYDAreaFormula
        calcResult.result = calcYDAreaResult
        '增加未计算原因 2014  7.13
        Dim ListAllReason As New Collection
        '获取当前构件的不计算原因
        GetDedectionsCheckContent(curEle, ListAllReason, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    '洞体积计算  五边形墙洞工程量
    Private Sub CalcPcVol5(ByVal arrRule As ArrayList, _
                           ByRef calcResult As CptLib.CalcResult, _
                           ByVal countItem As String, _
                           ByVal isHaveTop As Boolean, _
                           ByVal topArea As Double, _
                           ByVal topheight As Double, _
                           ByVal bottomArea As Double, _
                           ByVal bottomheight As Double, _
                           ByVal isHaveLeft As Boolean, _
                           ByVal leftLenght As Double, _
                           ByVal leftwidth As Double, _
                           ByVal isHaveRight As Boolean, _
                           ByVal rightLenght As Double, _
                           ByVal rightwidth As Double, _
                           ByVal topBottomHeight As Double, _
                           ByVal dzlenght As Double, _
                           ByVal dzWidth As Double, _
                           ByVal dzHeight As Double, _
                           ByVal calcYDVolFormula As String, _
                           ByVal calcYDVolResult As Double)
        '顶槛板
        Dim isTop As Boolean = False
        '底槛板
        Dim isBottom As Boolean = False
        '侧槛板
        Dim isSide As Boolean = False
        '槽
        Dim isYD As Boolean = False
        '单扇
        Dim isDZ As Boolean = False
        '查找当前规则是否存在顶槛板
        If Not arrRule Is Nothing Then
            ' The bottom sill volume is switched on by the 墙 keyword rather than 底槛板. Each side
            ' sill needs both 侧槛板 and its own isHaveLeft or isHaveRight.
            If arrRule.Count > 0 Then
                If arrRule.Contains("顶槛板") Then
                    isTop = True
                End If
                If arrRule.Contains("墙") Then
                    isBottom = True
                End If
                If arrRule.Contains("侧槛板") Then
                    isSide = True
                End If
                If arrRule.Contains("槽") Then
                    isYD = True
                End If
                If arrRule.Contains("单扇") Then
                    isDZ = True
                End If
            End If
        End If
        '如果存在顶槛板，且添加了槛板
        If isHaveTop Then
            If isTop Then
                ' topArea is a plan area in mm². The text shows it divided by 1000² times the
                ' height in metres, while the result divides the product by 1000³. For example,
                ' 240,000 mm² × 50 mm = 12,000,000 mm³, which is 0.012 m³.
                calcResult.formula = "(" & CTDbl(topArea / 1000.0# / 1000.0#) & "*" & CTDbl(topheight / 1000.0#) & ")"
                calcResult.result = (topArea * topheight) / 1000.0# / 1000.0# / 1000.0#
            End If
        End If
        '赋值底槛板体积
        If isBottom Then
            ' Appends onto whatever the top branch left behind; if that branch did not run, the
            ' text begins with '+'.
            calcResult.formula += "+(" & CTDbl(bottomArea / 1000.0# / 1000.0#) & "*" & CTDbl(bottomheight / 1000.0#) & ")"
            calcResult.result += (bottomArea * bottomheight) / 1000.0# / 1000.0# / 1000.0#
        End If
        '赋值侧槛板体积
        If isHaveLeft Then
            If isSide Then
                ' Both side sills use the shared topBottomHeight as their height. For example, 300
                ' × 100 × 1500 mm = 45,000,000 mm³, which is 0.045 m³.
                calcResult.formula += "+(" & CTDbl(leftLenght / 1000.0#) & "*" & CTDbl(leftwidth / 1000.0#) & "*" & CTDbl(topBottomHeight / 1000.0#) & ")"
                calcResult.result += (leftLenght * leftwidth * topBottomHeight) / 1000.0# / 1000.0# / 1000.0#
            End If
        End If
        '赋值侧槛板体积
        If isHaveRight Then
            If isSide Then
                calcResult.formula += "+(" & CTDbl(rightLenght / 1000.0#) & "*" & CTDbl(rightwidth / 1000.0#) & "*" & CTDbl(topBottomHeight / 1000.0#) & ")"
                calcResult.result += (rightLenght * rightwidth * topBottomHeight) / 1000.0# / 1000.0# / 1000.0#
            End If
        End If
        '单扇
        If isDZ Then
            ' The single leaf is a plain box from its three dimensions, added on top of the sill
            ' volumes.
            calcResult.formula += "+(" & CTDbl(dzlenght / 1000.0#) & "*" & CTDbl(dzWidth / 1000.0#) & "*" & CTDbl(dzHeight / 1000.0#) & ")"
            calcResult.result += (dzlenght * dzWidth * dzHeight) / 1000.0# / 1000.0# / 1000.0#
        End If
        ' Appends the groove volume that the caller supplies, for instance the ByRef outputs of
        ' CalcYdVol5.
        If isYD Then
            calcResult.formula += "+" & calcYDVolFormula & ""
            calcResult.result += calcYDVolResult
        End If
        ' Removes the trailing '+' that an empty groove expression would leave.
        If calcResult.formula IsNot Nothing Then
            If calcResult.formula.EndsWith("+") Then
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
            End If
        End If
        '增加未计算原因 2014  7.13
        Dim ListAllReason As Collection = New Collection
        '获取当前构件的不计算原因
        GetDedectionsCheckContent(curEle, ListAllReason, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    '计算窗体积
    Private Sub CalcYdVol5(ByVal arrRule As ArrayList, _
                           ByRef calcResult As CptLib.CalcResult, _
                           ByVal countItem As String, _
                           ByVal ydSolid As Solid, _
                           ByRef calcYDVolFormula As String, _
                           ByRef calcYDVolResult As Double)
        '根节点判定
        Dim colPole As Collection = Nothing
        ' Unlike CalcYdVol4, the gross volume comes from the solid itself rather than from its
        ' dimensions. Column and wall overlaps are still chosen by the rule's 柱 and 墙 keywords.
        Dim colTWall As Collection = Nothing
        '当前规则下是否有柱、墙
        If Not arrRule Is Nothing Then
            If arrRule.Count > 0 Then
                If arrRule.Contains("柱") Then
                    colPole = Me.colPole
                End If
                If arrRule.Contains("墙") Then
                    colTWall = Me.colTWall
                End If
            End If
        End If
        ' GetInterVol fills both values in cubic millimetres, matching the converted solid volume.
        Dim InterVolume As Double = 0
        Dim alReadyCalc As Double = 0
        '2014  7.14 柱 自定义洞 体积裁切
        GetInterVol(ydSolid, colPole, colTWall, InterVolume, alReadyCalc, countItem)
        Dim curSolidVolume As Double = 0
        If Not ydSolid Is Nothing Then
            ' Solid.Volume is in Revit's internal cubic feet; multiplying by 304.8 three times
            ' converts it to mm³. For example, 0.5 ft³ becomes 14,158,423 mm³, about 0.0142 m³.
            ' With no solid the gross volume stays 0, so the result is just minus the deductions.
            curSolidVolume = ydSolid.Volume * 304.8 * 304.8 * 304.8
        End If
        '工程量表达式
        calcYDVolFormula = "V" & CTDbl(curSolidVolume / 1000.0# / 1000.0# / 1000.0#) & _
                           ")-" & CTDbl(InterVolume / 1000.0# / 1000.0# / 1000.0#) & "-" & CTDbl(alReadyCalc / 1000.0# / 1000.0# / 1000.0#)
        '计算结果
        calcYDVolResult = (curSolidVolume - InterVolume - alReadyCalc) / 1000.0# / 1000.0# / 1000.0#
        ' The same text and number are also returned through the ByRef parameters so that
        ' CalcPcVol5 can append them.
        calcResult.formula = calcYDVolFormula
        calcResult.result = calcYDVolResult
        '增加未计算原因 2014  7.13
        Dim ListAllReason As Collection = New Collection
        '获取当前构件的不计算原因
        GetDedectionsCheckContent(curEle, ListAllReason, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    '五边形墙的面积计算  通过装饰面得出洞口面积
    Private Sub CalcPcArea5(ByVal arrRule As ArrayList, _
                            ByRef calcResult As CptLib.CalcResult, _
                            ByVal countItem As String, _
                            ByVal isHaveTop As Boolean, _
                            ByVal topArea As Double, _
                            ByVal toplenght1 As Double, _
                            ByVal topwidth1 As Double, _
                            ByVal toplenght2 As Double, _
                            ByVal topwidth2 As Double, _
                            ByVal topheight As Double, _
                            ByVal bottomArea As Double, _
                            ByVal bottomlenght1 As Double, _
                            ByVal bottomwidth1 As Double, _
                            ByVal bottomlenght2 As Double, _
                            ByVal bottomwidth2 As Double, _
                            ByVal bottomheight As Double, _
                            ByVal leftLenght As Double, _
                            ByVal leftwidth As Double, _
                            ByVal rightLenght As Double, _
                            ByVal rightwidth As Double, _
                            ByVal isHaveLeft As Boolean, _
                            ByVal isHaveRight As Boolean, _
                            ByVal topBottomHeight As Double, _
                            ByVal lenght1 As Double, _
                            ByVal tempWidth1 As Double, _
                            ByVal lenght2 As Double, _
                            ByVal tempWidth2 As Double, _
                            ByVal dzlenght1 As Double, _
                            ByVal dzwidth1 As Double, _
                            ByVal dzlenght2 As Double, _
                            ByVal dzwidth2 As Double, _
                            ByVal dzHeight As Double, _
                            ByVal calcYDAreaFormula As String, _
                            ByVal calcYDAreaResult As Double)
        '顶槛板
        Dim isTop As Boolean = False
        '底槛板
        Dim isBottom As Boolean = False
        '侧槛板
        Dim isSide As Boolean = False
        '槽
        Dim isYD As Boolean = False
        '单扇
        Dim isDZ As Boolean = False
        '查找当前规则是否存在顶槛板
        If Not arrRule Is Nothing Then
            ' Here the bottom sill depends on 底槛板, unlike CalcPcVol5. Side sills again require 侧槛板
            ' together with each side's isHave flag.
            If arrRule.Count > 0 Then
                If arrRule.Contains("顶槛板") Then
                    isTop = True
                End If
                If arrRule.Contains("底槛板") Then
                    isBottom = True
                End If
                If arrRule.Contains("侧槛板") Then
                    isSide = True
                End If
                If arrRule.Contains("槽") Then
                    isYD = True
                End If
                If arrRule.Contains("单扇") Then
                    isDZ = True
                End If
            End If
        End If
        '如果存在顶槛板，且添加了顶槛板
        If isHaveTop Then
            If isTop Then
                calcResult.formula = "(" & CTDbl(topArea / 1000.0# / 1000.0#) & "+(" & CTDbl(toplenght1 / 1000.0#) & "+" & CTDbl(topwidth1 / 1000.0#) & "+" & CTDbl(toplenght2 / 1000.0#) & "+" & CTDbl(topwidth2 / 1000.0#) & ")*" & CTDbl(topheight / 1000.0#) & ")"
                ' The top area is topArea plus an edge strip of height topheight along four
                ' lengths. For example, 240,000 + (1000 + 240 + 760 + 240)·50 = 352,000 mm², which
                ' is 0.352 m².
                calcResult.result = (topArea + (toplenght1 + topwidth1 + toplenght2 + topwidth2) * topheight) / 1000.0# / 1000.0#
            End If
        End If
        '如果底槛板
        If isBottom Then
            calcResult.formula += "+(" & CTDbl(bottomArea / 1000.0# / 1000.0#) & "+(" & CTDbl(bottomlenght1 / 1000.0#) & "+" & CTDbl(bottomwidth1 / 1000.0#) & "+" & CTDbl(bottomlenght2 / 1000.0#) & "+" & CTDbl(bottomwidth2 / 1000.0#) & ")*" & CTDbl(bottomheight / 1000.0#) & ")"
            ' Uses the same layout as the top sill with the bottom dimensions, appended with +=.
            calcResult.result += (bottomArea + (bottomlenght1 + bottomwidth1 + bottomlenght2 + bottomwidth2) * bottomheight) / 1000.0# / 1000.0#
        End If
        '赋值侧槛板面积
        If isHaveLeft Then
            If isSide Then
                calcResult.formula += "+(" & CTDbl(leftLenght / 1000.0#) & "*2+" & CTDbl(leftwidth / 1000.0#) & ")*" & CTDbl(topBottomHeight / 1000.0#) & ")"
                ' Each side sill counts twice its length plus its width, times topBottomHeight.
                ' For example, (2·300 + 100)·1500 = 1,050,000 mm², which is 1.05 m².
                calcResult.result += (leftLenght * 2 + leftwidth) * topBottomHeight / 1000.0# / 1000.0#
            End If
        End If
        '赋值侧槛板面积
        If isHaveRight Then
            If isSide Then
                calcResult.formula += "+(" & CTDbl(rightLenght / 1000.0#) & "*2+" & CTDbl(rightwidth / 1000.0#) & ")*" & CTDbl(topBottomHeight / 1000.0#) & ")"
                calcResult.result += (rightLenght * 2 + rightwidth) * topBottomHeight / 1000.0# / 1000.0#
            End If
        End If
        ' This branch assigns rather than appends. When the rule contains 单扇, the top, bottom and
        ' side contributions built above are replaced, and only the leaf strip plus any groove
        ' figure remains.
        If isDZ Then
            calcResult.formula = "(" & CTDbl((lenght1) / 1000.0#) & "+" & CTDbl(tempWidth1 / 1000.0#) & "+" & CTDbl((lenght2) / 1000.0#) & "+" & CTDbl(tempWidth2 / 1000.0#) & _
                               "+" & CTDbl((dzlenght1) / 1000.0#) & "+" & CTDbl(dzwidth1 / 1000.0#) & "+" & CTDbl((dzlenght2) / 1000.0#) & "+" & CTDbl(dzwidth2 / 1000.0#) & _
                               "" & CTDbl(dzHeight / 1000.0#) & ")"
            ' The result is the sum of the eight given lengths times dzHeight, divided by 1000².
            ' For example, 8 lengths totalling 4000 mm with dzHeight 60 give 240,000 mm², which is
            ' 0.24 m².
            calcResult.result = ((lenght1) + tempWidth1 + lenght2 + tempWidth2 + dzlenght1 + dzwidth1 + dzlenght2 + dzwidth2) * dzHeight / 1000.0# / 1000.0#
        End If
        '如果槽存在，将槽的工程量带入表达式中
        If isYD Then
            ' The groove figures come in from the caller, such as CalcYdArea4's ByRef outputs, and
            ' are added unchanged.
            calcResult.formula += "+" & calcYDAreaFormula & ""
            calcResult.result += calcYDAreaResult
        End If
        '如果最后一个字符为加号则将其删去
        If calcResult.formula IsNot Nothing Then
            ' Removes a trailing '+' left by an empty groove expression so that the displayed
            ' formula ends on a term.
            If calcResult.formula.EndsWith("+") Then
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
            End If
        End If
        '增加未计算原因 2014  7.13
        Dim ListAllReason As Collection = New Collection
        '获取当前构件的不计算原因
        GetDedectionsCheckContent(curEle, ListAllReason, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


#End Region

End Class
