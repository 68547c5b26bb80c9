' Computes finishing quantities for a Revit room: the floor area, the side-face area and a layered
' floor area. Each result is given in square metres, together with a formula string. Each method
' takes raw areas in square millimetres and a rule list. It applies only the deductions whose
' CalRules entry is in the list, subtracts them, and divides by 1,000,000. The IDs of the
' deducting elements are collected and passed with curEle to GetDedectionsCheckContent, after the
' formula and result have been written into the same CalcResult. Element groups such as colPole,
' colTwall and colQwall are class fields, so they must be filled before these methods run.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports System.Collections.ObjectModel
Imports CptLib
Imports System.Linq
Imports BaseControlLib.ClsStrFormulaCalcon
Imports Autodesk.Revit.DB.Structure
Imports System.Runtime.CompilerServices
Imports ProjectXmlAndImge
Imports CptLib.CptPropertysNew
Imports System.Security.Cryptography
Imports RevitLib.CtrlDbManage
Imports CptLib.XmlVerify.XmlVerifyUtil
Imports RevitLib
Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    Dim linearDecoHoleCondition As Double
    Dim linearDecoHoleConditionQD As Double
    Dim lineDecoUpHeight As Double
    Dim lineDecoDownHeight As Double
    Dim tjxHeight As Double
    Dim qqHeight As Double
    Dim nqmHeight As Double
    Dim ddHeight As Double
    Dim fsHeight As Double
    ''''房间顶面face
    Dim topFace As Autodesk.Revit.DB.Face
    Dim roomAreaObj As GraphicsWithHole
    ''''房间底面face
    Dim bottomFace As Autodesk.Revit.DB.Face
    ''''房间侧面face
    Dim SideFases As List(Of Autodesk.Revit.DB.Face)
    ''''房间底面face所在平面
    Dim dcply As Double

    ''' <summary>
    ''' Each element group is a VB Collection that starts as Nothing, so a group that is never
    ''' filled reaches the calculations as Nothing.
    ''' </summary>
    Dim colLDMJSJ As Collection = Nothing
    Dim colPole As Collection = Nothing
    Dim colKPole As Collection = Nothing
    Dim colGPole As Collection = Nothing
    Dim colQPole As Collection = Nothing
    Dim colWall As Collection = Nothing
    Dim colWallLB As Collection = Nothing
    Dim colMCD As Collection = Nothing
    Dim colWindow As Collection = Nothing
    Dim colDoor As Collection = Nothing
    Dim colBayWindow As Collection = Nothing
    Dim colLineDecorate As Collection = Nothing
    Dim colQQ As Collection = Nothing
    Dim colTJX As Collection = Nothing
    Dim colKTB As Collection = Nothing
    Dim colCT As Collection = Nothing
    Dim colFloor As Collection = Nothing
    Dim colGirder As Collection = Nothing
    Dim colAllGirder As Collection = Nothing
    Dim colWMQJ As Collection = Nothing
    Dim colSBJC As Collection = Nothing
    Dim colJBQ As Collection = Nothing
    Dim colFL As Collection = Nothing
    Dim colGL As Collection = Nothing
    Dim colTrench As Collection = Nothing
    '房间装饰初始化
    Dim RoomCurEle As Element
#Region "临时材料中包含的属性"
    Dim colTp As Collection = Nothing
    Dim colLDMQJ As Collection = Nothing
    Dim colStep As Collection = Nothing
    Dim colRampway As Collection = Nothing
    Dim colYP As Collection = Nothing
    Dim colTYTG As Collection = Nothing
    Dim colYX As Collection = Nothing
    Dim colLB As Collection = Nothing
    ''' <summary>
    ''' colTwall and colQwall are read by the area methods below when the 特墙 and Qwall rules are
    ''' active.
    ''' </summary>
    Dim colTwall As Collection = Nothing
    Dim colQwall As Collection = Nothing
    Dim colQL As Collection = Nothing
    Dim colZM As Collection = Nothing
    Dim colYD As Collection = Nothing
    Dim colRoom As Collection = Nothing
    Dim colStair As Collection = Nothing
#End Region


#Region "复杂的计算分类"
    ''' <summary>
    ''' Floor area of the room: the input area in mm² minus the pole area (地面 rule) and the
    ''' special-wall area (特墙 rule), reported in m².
    ''' </summary>
    Private Sub CalcRoomArea(area As Double,
                             arrRule As ArrayList,
                             poleArea As Double, poleFormula As String, colPole3DCheckId As Collection,
                             tqArea As Double,
                             ByRef calcResult As CalcResult, countItem As String)
        Dim polePlus As Double = 0
        Dim poleFormula1 As String = String.Empty
        Dim qqArea As Double = 0
        Dim roomCheckID As New Collection
        ' If the rule list is Nothing or empty, nothing is deducted, and the formula is just the
        ' area followed by a subtraction of zero.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(CalRules.地面) Then
                polePlus = poleArea
                poleFormula1 = poleFormula
                ' The Collection is keyed by the ID's string form, and Contains checks that key,
                ' so a repeated ID is added once instead of making Add throw on a duplicate key.
                For Each i As Integer In colPole3DCheckId
                    If Not roomCheckID.Contains(i) Then
                        roomCheckID.Add(i, i.ToString())
                    End If
                Next
            End If
            If arrRule.Contains(CalRules.特墙) Then
                qqArea = tqArea
            End If
        End If
        ' Areas arrive in mm²; dividing twice by 1000 gives m², so 12,000,000 becomes 12.
        Dim areaS As String = CTDbl(area / 1000 / 1000)
        calcResult.formula = "" & areaS & poleFormula1 & "-" & CTDbl(qqArea / 1000 / 1000)
        ' For example, area 12,000,000 with pole 400,000 and no special wall gives (12,000,000 −
        ' 400,000 − 0) / 1,000,000 = 11.6.
        calcResult.result = (area - polePlus - qqArea) / 1000 / 1000
        ' This runs last so that the check content is attached to a CalcResult whose formula and
        ' result are already set.
        GetDedectionsCheckContent(curEle, roomCheckID, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Side-face area of the room: the summed face areas minus the wall and hole overlaps that
    ''' GetRoomIntersectArea works out against the room solid.
    ''' </summary>
    Private Sub CalcRoomSideArea(roomSolid As Solid, sideFase As List(Of Autodesk.Revit.DB.Face), arrRule As ArrayList, colPole3DCheckId As Collection, ByRef calcResult As CalcResult, countItem As String)
        Dim holeSideArea As Double = 0
        Dim wallSideArea As Double = 0
        Dim colHoleSide As Collection = Nothing
        Dim colWallSide As Collection = Nothing
        Dim colCheckID As New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' The hole and wall collections stay Nothing unless their rule is active, so
            ' GetRoomIntersectArea only sees the groups chosen by the rules.
            If arrRule.Contains(CalRules.地面) Then
                colHoleSide = colPole
            End If
            If arrRule.Contains(CalRules.特墙) Then
                colWallSide = colTwall
            End If
        End If
        Dim totalArea As Double = 0
        For Each f In sideFase
            ' Revit face areas are in square feet, and 304.8 mm per foot converts them to mm²; a
            ' 10 ft² face becomes 929,030.4 mm², or about 0.929 m².
            totalArea = totalArea + f.Area * 304.8 * 304.8
        Next
        GetRoomIntersectArea(roomSolid, sideFase, colWallSide, wallSideArea, holeSideArea, colHoleSide, colCheckID, countItem)
        Dim areaS As String = CTDbl(totalArea / 1000 / 1000)
        calcResult.formula = "" & areaS & "-" & CTDbl(wallSideArea) & "-" & CTDbl(holeSideArea)
        ' Only totalArea is divided down from mm², so wallSideArea and holeSideArea are subtracted
        ' as values already in m².
        calcResult.result = totalArea / 1000 / 1000 - holeSideArea - wallSideArea
        GetDedectionsCheckContent(curEle, colCheckID, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Layered floor area: the base area with optional hole, room, pole, special-wall, sump,
    ''' upper-recess, trench and pit deductions. The door/niche area is added back instead. The
    ''' total is scaled by the factor xs and reported in m².
    ''' </summary>
    Private Sub CalcLdmArea(area As Double, length As Double, width As Double, xs As Double,
                          arrRule As ArrayList,
                          ldmHole As Collection,
                          subArea As Double, holeFormula As String,
                          roomArea As Double, roomFormula As String,
                          poleArea As Double, poleFormula As String, colPole3DCheckId As Collection,
                          doorArea As Double, colMCDBC3DCheckId As Collection,
                          jsjArea As Double, colJSJ3DCheckId As Collection,
                          sbjcArea As Double, colsbjc3DCheckId As Collection,
                          trenchArea As Double, colTrench3DCheckId As Collection,
                          jbqArea As Double,
                          tqArea As Double,
                          colJBQ3DCheckId As Collection,
                          mcCondition As Double,
                          ByRef calcResult As CalcResult, countItem As String)
        Dim polePlus As Double = 0
        Dim holeMinus As Double = 0
        Dim holeFormula1 As String = String.Empty
        '''''小于扣减墙体
        Dim roomMinus As Double = 0
        Dim roomFormula1 As String = String.Empty
        Dim colHole As Collection = Nothing
        Dim colHoleFormula As String = String.Empty
        Dim lrzmjMinuse As Double = 0
        Dim dcplusjsjdkjzmj As Double = 0
        Dim minuseSbjoin As Double = 0
        Dim minuseTrench As Double = 0
        Dim minuseJbq As Double = 0
        Dim iTwallArea As Double = 0
        Dim colCheck3DID As New Collection
        ' Each rule switches on exactly one deduction. A missing rule leaves that amount at zero
        ' and leaves its element IDs out of the check list.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim colTwallRule As Collection = Nothing
            Dim colQwallRule As Collection = Nothing
            Dim colTotalRule As Collection = Nothing
            ' The hole and room deductions are used only as ready-made formula strings; their
            ' numbers are not printed again in the formula.
            If arrRule.Contains(CalRules.RoomHole) Then
                colHole = ldmHole
                holeMinus = subArea
                holeFormula1 = holeFormula
            End If

            If arrRule.Contains(CalRules.地面) Then
                polePlus = poleArea
                colHoleFormula = poleFormula
                For Each i As Integer In colPole3DCheckId
                    If Not colCheck3DID.Contains(i) Then
                        colCheck3DID.Add(i, i.ToString())
                    End If
                Next
            End If
            If arrRule.Contains(CalRules.特墙) Then
                colTwallRule = colTwall
                iTwallArea = tqArea
            End If
            If arrRule.Contains(CalRules.Qwall) Then
                colQwallRule = colQwall
            End If
            If arrRule.Contains(CalRules.RoomArea) Then
                roomMinus = roomArea
                roomFormula1 = roomFormula
            End If
            '将类型为1或3的288 和 25合并
            AddTwoCollection(colTwallRule, colQwallRule, colTotalRule)
            ' Either door-related rule adds the door area to the result rather than subtracting
            ' it. This matches the "+" in the formula string.
            If arrRule.Contains(CalRules.门廓凹龛) OrElse arrRule.Contains(CalRules.门窗) Then
                lrzmjMinuse = doorArea
                For Each i As Integer In colMCDBC3DCheckId
                    If Not colCheck3DID.Contains(i) Then
                        colCheck3DID.Add(i, i.ToString())
                    End If
                Next
            End If
            If arrRule.Contains(CalRules.集水坑) Then
                dcplusjsjdkjzmj = jsjArea
                For Each i As Integer In colJSJ3DCheckId
                    If Not colCheck3DID.Contains(i) Then
                        colCheck3DID.Add(i, i.ToString())
                    End If
                Next
            End If
            If arrRule.Contains(CalRules.上部降槽) Then
                minuseSbjoin = sbjcArea
                For Each i As Integer In colsbjc3DCheckId
                    If Not colCheck3DID.Contains(i) Then
                        colCheck3DID.Add(i, i.ToString())
                    End If
                Next
            End If
            If arrRule.Contains(CalRules.LocalMinues) Then
                minuseTrench = trenchArea
                For Each i As Integer In colTrench3DCheckId
                    If Not colCheck3DID.Contains(i) Then
                        colCheck3DID.Add(i, i.ToString())
                    End If
                Next
            End If
            If arrRule.Contains(CalRules.集水井凹槽) Then
                minuseJbq = jbqArea
                For Each i As Integer In colJBQ3DCheckId
                    If Not colCheck3DID.Contains(i) Then
                        colCheck3DID.Add(i, i.ToString())
                    End If
                Next
            End If
        End If
        Dim formulaStr As String = ""
        ' mcCondition is multiplied by 1,000,000, the same factor that turns mm² into m². This
        ' passes it in the mm² units of area alongside the hole collection, length and width.
        GetLDMAreaFormula(colHole, length, width, area, formulaStr, mcCondition * 1000 * 1000)
        ' An xs within 0.00001 of 1 is treated as no scaling, so the formula gets no trailing
        ' multiplier.
        If Math.Abs(xs - 1) < 0.00001 Then
            calcResult.formula = "" & formulaStr & holeFormula1 & roomFormula1 & colHoleFormula & "-" & CTDbl(dcplusjsjdkjzmj / 1000 / 1000) & "+" & CTDbl(lrzmjMinuse / 1000 / 1000) & "-" & CTDbl(minuseSbjoin / 1000 / 1000) & "-" & CTDbl(minuseTrench / 1000 / 1000) & "-" & CTDbl(minuseJbq / 1000 / 1000) & "-" & CTDbl(iTwallArea / 1000 / 1000)
        Else
            calcResult.formula = "" & formulaStr & holeFormula1 & roomFormula1 & colHoleFormula & "-" & CTDbl(dcplusjsjdkjzmj / 1000 / 1000) & "+" & CTDbl(lrzmjMinuse / 1000 / 1000) & "-" & CTDbl(minuseSbjoin / 1000 / 1000) & "-" & CTDbl(minuseTrench / 1000 / 1000) & "-" & CTDbl(minuseJbq / 1000 / 1000) & "-" & CTDbl(iTwallArea / 1000 / 1000) & "*" & CTDbl(xs)
        End If
        ' For example, area 20,000,000 with pole 500,000, door 1,000,000, no other deductions and
        ' xs 1.2 gives (20,000,000 − 500,000 + 1,000,000) × 1.2 / 1,000,000 = 24.6.
        calcResult.result = (area - holeMinus - roomMinus - polePlus - iTwallArea - dcplusjsjdkjzmj + lrzmjMinuse - minuseSbjoin - minuseTrench - minuseJbq) * xs / 1000 / 1000
        ' The check list holds the de-duplicated IDs from every active rule that supplied an ID
        ' collection. It is attached after the result so both describe the same calculation.
        GetDedectionsCheckContent(curEle, colCheck3DID, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

#End Region


End Class
