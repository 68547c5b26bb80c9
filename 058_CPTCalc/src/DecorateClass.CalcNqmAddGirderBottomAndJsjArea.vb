' Computes plastered-area quantities for an interior wall face in three variants, each driven by a
' list of rule strings. Each recognised rule switches on a deduction or addition, selects the
' class-level element collection that GetDECSubArea should subtract, and gathers matching element
' ids from QM3DCheckIdClass. Rectangular faces are computed from length times height in
' millimetres and converted to square metres. Non-rectangular faces start from a precomputed
' polygon area and subtract the parts returned by GetDECSubArea. Where girder rules apply,
' GetDecorateAverGirderBoardPly supplies an average girder/slab depth that replaces the slab
' thickness in the height term. Each method first clears the formula and result of calcResult and
' ends by passing ids and result to GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports CommonLib
Imports ComponentLib
Imports CadLib
Imports GraphicsMathLib
Imports ElevationLib
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI
Imports CptLib
Imports ComponentProper
Imports ReportCommonLib
Imports CPTDatabase
Imports SqlDBOperate
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports RevitGeometryLib
Imports CPTCalc.Worksets

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Builds the area and a readable formula into calcResult. The rules in arrRule decide which
    ''' deductions take part (door and bay-window openings, slab depth, girders, cross-wall pier
    ''' corners, stairs) and which additions apply (net depth, projecting bands). IntOutParam is
    ''' read as consecutive 17-item records whose 15th and 16th items hold the pier corner data.
    ''' </summary>
    Private Sub CalcNqmAddGirderBottomArea(decSolid As Solid, face As Face, IntOutParam As Collection, ByVal wlist As List(Of Autodesk.Revit.DB.Wall), ByVal len As Double, ByVal WallHeight As Double,
                               ByVal polygonNQMArea As Double, ByVal isRect As Boolean,
                               ByVal arrRule As ArrayList, ByVal colCrossQQ As Collection,
                               ByVal colCrossTJX As Collection,
                               PolePartLen As Double,
                               ByVal boardPly As Double, ByVal girderArea As Double, ByVal girderOutFormula As String,
                               ByVal stairArea As Double, ByVal DoorArea As Double, ByVal DoorAreaFormula As String,
                               ByVal baywindowsArea As Double, ByVal baywindowsFormula As String,
                               ByVal QM3DCheckIdClass As QM3DCheckIdClass,
                               ByRef calcResult As CalcResult, countItem As String)
        ' jinshen stays 0 unless the net-depth rule is present, so by default the length and
        ' height terms are unaffected.
        Dim jinshen As Double = 0
        Dim calcJingshen As Boolean = False
        Dim boardPlyArea As Double = 0
        Dim doorBaywindowArea As Double = 0
        Dim doorBaywindowAreaFormula As String = String.Empty
        Dim caclDoorBaywindow As Boolean = False
        Dim calcDoorBaywindowSeparate As Boolean = False
        Dim calcGirder As Boolean = False
        Dim girderOutArea As Double = 0
        Dim girderOutAreaFormula As String = String.Empty
        Dim haveCrossQQ As Boolean = False
        Dim haveCrossTJX As Boolean = False

        Dim board As Collection = Nothing
        Dim doorWindow As Collection = Nothing
        Dim girder As Collection = Nothing
        Dim crossQQ As Collection = Nothing
        Dim crossTJX As Collection = Nothing
        Dim stair As Collection = Nothing
        ' Keys are the id text, so an id already added by an earlier rule is skipped instead of
        ' raising a duplicate-key error.
        Dim curIdCollector As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Net-depth rule: PolePartLen is later added to the wall length on rectangles, or
            ' multiplied by wall height and added on polygons.
            If arrRule.Contains("按净深计算的阳台或飘窗平角部分砖墙压顶") Then
                jinshen = PolePartLen
                calcJingshen = True
                For Each sideId As Integer In QM3DCheckIdClass.colPoleSide
                    If Not curIdCollector.Contains(sideId) Then
                        curIdCollector.Add(sideId, sideId.ToString, Nothing, Nothing)
                    End If
                Next
            End If
            ' Either slab-top wording takes the slab thickness off the wall height on rectangular
            ' faces and hands the floor collection to GetDECSubArea.
            If arrRule.Contains("算至楼板顶面以上") OrElse arrRule.Contains("算至楼板顶面") Then
                board = colFloor
                boardPlyArea = boardPly
                For Each boardId As Integer In QM3DCheckIdClass.colBoard
                    If Not curIdCollector.Contains(boardId) Then
                        curIdCollector.Add(boardId, boardId.ToString, Nothing, Nothing)
                    End If
                Next
            End If
            ' Door and bay-window areas are summed here, and their formula texts are joined
            ' directly into the final formula with no separator added.
            If arrRule.Contains("门、窗及各洞口空圈部分抹灰按展开面积减除") Then
                doorWindow = colMCD
                doorBaywindowArea = DoorArea + baywindowsArea
                doorBaywindowAreaFormula = DoorAreaFormula + baywindowsFormula
                caclDoorBaywindow = True
                For Each mcdId As Integer In QM3DCheckIdClass.colMCD
                    If Not curIdCollector.Contains(mcdId) Then
                        curIdCollector.Add(mcdId, mcdId.ToString, Nothing, Nothing)
                    End If
                Next
            End If
            ' Only this rule sets calcGirder, which is what triggers the average girder/slab depth
            ' calculation below.
            If arrRule.Contains("大梁顶面以上部分不抹灰") OrElse arrRule.Contains("算至梁顶面") Then
                girder = colGirder
                calcGirder = True
                For Each girderId As Integer In QM3DCheckIdClass.colgirder
                    If Not curIdCollector.Contains(girderId) Then
                        curIdCollector.Add(girderId, girderId.ToString, Nothing, Nothing)
                    End If
                Next
            End If
            ' The same rule string enables both the QQ corner data here and the TJX data further
            ' down.
            If arrRule.Contains("十字相交墙垛的阳角抹灰面积的计算调整") Then
                crossQQ = colCrossQQ
                haveCrossQQ = True
                For Each qqId As Integer In QM3DCheckIdClass.colQQ
                    If Not curIdCollector.Contains(qqId) Then
                        curIdCollector.Add(qqId, qqId.ToString, Nothing, Nothing)
                    End If
                Next
            End If
            ' Projecting band areas are added back to the rectangular result rather than
            ' subtracted.
            If arrRule.Contains("凸出墙面的腰线、扶壁、门口及窗台等处抹灰面积") Then
                girderOutArea = girderArea
                girderOutAreaFormula = girderOutFormula
                For Each girderoutId As Integer In QM3DCheckIdClass.colgirder
                    If Not curIdCollector.Contains(girderoutId) Then
                        curIdCollector.Add(girderoutId, girderoutId.ToString, Nothing, Nothing)
                    End If
                Next
            End If
            If arrRule.Contains("内墙面楼梯底抹灰") Then
                stair = colStair
                For Each lttitle As Integer In QM3DCheckIdClass.colLT
                    If Not curIdCollector.Contains(lttitle) Then
                        curIdCollector.Add(lttitle, lttitle.ToString, Nothing, Nothing)
                    End If
                Next
            End If
            If arrRule.Contains("十字相交墙垛的阳角抹灰面积的计算调整") Then
                crossTJX = colCrossTJX
                haveCrossTJX = True
                For Each tjxid As Integer In QM3DCheckIdClass.colTJX
                    If Not curIdCollector.Contains(tjxid) Then
                        curIdCollector.Add(tjxid, tjxid.ToString, Nothing, Nothing)
                    End If
                Next
            End If
            ' This rule hands the girder collection to GetDECSubArea and sets the separate flag,
            ' but leaves calcGirder False, so on its own it computes no average depth.
            If arrRule.Contains("不抹灰的墙面不计算梁头的抹灰面积") Then
                calcDoorBaywindowSeparate = True
                For Each gtid As Integer In QM3DCheckIdClass.colgirder
                    If Not curIdCollector.Contains(gtid) Then
                        curIdCollector.Add(gtid, gtid.ToString, Nothing, Nothing)
                    End If
                Next
                girder = colGirder
            End If
        End If

        Dim minusAverGirderBoardPly As Double = 0
        Dim averGirderBoardPly As Double = 0
        ' nWall is Nothing when wlist is empty, and only the first wall is passed. A non-zero
        ' averGirderBoardPly later replaces boardPlyArea in the height term;
        ' minusAverGirderBoardPly is the part of it shown as a separate term in the formula.
        If calcGirder Then
            Dim nWall As Element = Nothing
            If wlist IsNot Nothing AndAlso wlist.Count > 0 Then nWall = wlist(0)
            Dim IncludeRuneMaterial As Boolean = False
            averGirderBoardPly = GetDecorateAverGirderBoardPly(nWall, CurGraphy, colGirder, calcDoorBaywindowSeparate, calcGirder, colFloor, Nothing, Nothing,
                                                               lineDecoUpHeight, lineDecoDownHeight, curIdCollector, IncludeRuneMaterial, minusAverGirderBoardPly)
        End If
        ' Both totals are in square millimetres and are converted when the formula and result are
        ' built.
        Dim CrossQQAreaTJXAreaDiff As Double = 0  '十字相交墙垛阳角面积=十字相交墙垛的阳角周长*墙高-天地线上X类面积
        Dim crossQQAreaTJXAreaSum As Double = 0 '十字相交墙垛的阳角面积合计

        If haveCrossQQ OrElse haveCrossTJX Then  '十字相交墙垛的阳角有时才减
            Dim crosQQArrangeCol As Collection = Nothing
            Dim crosTJXArrangeCol As Collection = Nothing
            ' Records are 17 items wide, so i visits 1, 18, 35 and so on; IntOutParam.Count is
            ' expected to be a multiple of 17 so that i + 15 stays in range.
            For i As Integer = 1 To IntOutParam.Count Step 17
                Dim qqMj As Integer = 0
                Dim tjxMj As Integer = 0
                If haveCrossQQ Then
                    crosQQArrangeCol = IntOutParam(i + 14)
                    If crosQQArrangeCol IsNot Nothing AndAlso crosQQArrangeCol.Count <> 0 Then
                        ' In each corner collection, item 1 is a bottom dimension, item 3 the
                        ' opening deduction and item 4 the wall length, all used in millimetres.
                        Dim qqBottomSPly As Double = crosQQArrangeCol(1)
                        Dim qqJs As Double = 0
                        Dim qqMp As Double = 0
                        Dim qqWallLen As Double = crosQQArrangeCol(4)
                        If calcJingshen Then
                            qqJs = jinshen
                        End If
                        If caclDoorBaywindow Then
                            qqMp = crosQQArrangeCol(3)
                        End If
                        ' The area is stored in an Integer, so it is rounded; for example (100 +
                        ' 0) × 500 − 0 gives 50000 mm².
                        qqMj = (qqBottomSPly + qqJs) * qqWallLen - qqMp
                    End If
                End If
                If haveCrossTJX Then
                    crosTJXArrangeCol = IntOutParam(i + 15)
                    If crosTJXArrangeCol IsNot Nothing AndAlso crosTJXArrangeCol.Count <> 0 Then
                        Dim tjxBottom As Double = crosTJXArrangeCol(1)
                        Dim tjxJs As Double = 0
                        Dim tjxMp As Double = 0
                        Dim tjxWallLen As Double = crosTJXArrangeCol(4)
                        If calcJingshen Then
                            tjxJs = jinshen
                        End If
                        If caclDoorBaywindow Then
                            tjxMp = crosTJXArrangeCol(3)
                        End If
                        tjxMj = (tjxBottom + tjxJs) * tjxWallLen - tjxMp
                    End If
                End If
                ' Only a positive QQ-over-TJX excess is accumulated, while every TJX area is
                ' summed. For example, QQ 50000 and TJX 25000 add 25000 to each total, but QQ
                ' 20000 and TJX 25000 add nothing to the difference and 25000 to the sum.
                Dim qqTJXMj As Integer = qqMj - tjxMj
                If qqTJXMj > 0 Then crossQQAreaTJXAreaDiff += qqTJXMj
                crossQQAreaTJXAreaSum += tjxMj
            Next
        End If

        ' Formula and result are reset here, so earlier content in them is dropped; remark is
        ' kept.
        calcResult.formula = ""
        calcResult.result = 0
        ' qmhg is never passed to GetDECSubArea, so it stays 0 and appears only as a zero term in
        ' the polygon formula.
        Dim qmhg As Double = 0
        Dim ddl As Double = 0
        Dim ck As Double = 0
        Dim gt As Double = 0
        Dim lt As Double = 0
        Dim ly As Double = 0
        Dim xaj As Double = 0

        ' The collector is replaced before GetDECSubArea, so the ids gathered from the rules above
        ' do not reach GetDedectionsCheckContent; only the ids GetDECSubArea adds do.
        curIdCollector = New Collection
        GetDECSubArea(curEle, decSolid, CurGraphy, calcGirder, calcDoorBaywindowSeparate, face, Nothing, girder, board, doorWindow, crossQQ, crossTJX, stair, 0, ly, ddl, ck, gt, lt, xaj, curIdCollector)

        If Not isRect Then
            calcResult.formula = "" & CTDbl(polygonNQMArea) & "-" & CTDbl(qmhg) & "-" & CTDbl(ddl) & "-" & CTDbl(ck) & "-" & CTDbl(gt) & "-" & CTDbl(lt) & "-" & CTDbl(ly) & "-" & CTDbl(xaj) & "+" & CTDbl(jinshen * WallHeight / 1000 / 1000)
            ' polygonNQMArea and the sub-areas are subtracted as they are, while jinshen ×
            ' WallHeight is converted from mm² to m²; for example 600 × 3000 adds 1.8.
            calcResult.result = polygonNQMArea - qmhg - ddl - ck - gt - lt - ly - xaj + jinshen * WallHeight / 1000 / 1000
        Else
            If averGirderBoardPly = 0 Then
                calcResult.formula = "" & CTDbl(len / 1000) & "+" &
                    CTDbl(jinshen / 1000) & "×(" & CTDbl(WallHeight / 1000) & "-" &
                    CTDbl(boardPlyArea / 1000) & ")" & doorBaywindowAreaFormula & "+" & CTDbl(crossQQAreaTJXAreaDiff / 1000 / 1000) & "+" & CTDbl(crossQQAreaTJXAreaSum / 1000 / 1000) & girderOutAreaFormula & "-" & CTDbl(xaj)
                ' Length and height are rounded to Long before multiplying. For example, len 4000,
                ' jinshen 0, WallHeight 3000 and boardPlyArea 120 give 4000 × 2880 = 11,520,000
                ' mm², which is 11.52 m² before the other deductions; xaj is subtracted after the
                ' conversion.
                calcResult.result += (CLng(len + jinshen) * CLng(WallHeight - boardPlyArea) - doorBaywindowArea - crossQQAreaTJXAreaDiff - crossQQAreaTJXAreaSum + girderOutArea) / 1000 / 1000 - xaj
            Else
                calcResult.formula = "" & CTDbl(len / 1000) & "+" &
                    CTDbl(jinshen / 1000) & "×(" & CTDbl(WallHeight / 1000) & "-" & CTDbl(minusAverGirderBoardPly / 1000) & "-" &
                    CTDbl((averGirderBoardPly - minusAverGirderBoardPly) / 1000) & doorBaywindowAreaFormula & "+" & CTDbl(crossQQAreaTJXAreaDiff / 1000 / 1000) & "+" & CTDbl(crossQQAreaTJXAreaSum / 1000 / 1000) & girderOutAreaFormula & "-" & CTDbl(xaj)
                ' Works like the branch above, except that the average girder/slab depth replaces
                ' the slab thickness in the height term.
                calcResult.result += (CLng(len + jinshen) * CLng(WallHeight - averGirderBoardPly) - doorBaywindowArea - crossQQAreaTJXAreaDiff - crossQQAreaTJXAreaSum + girderOutArea) / 1000 / 1000 - xaj
            End If
            If calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(0, 1) = "" Then
                calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
            End If
        End If
        ' Runs on every path, including when no rule applied.
        GetDedectionsCheckContent(curEle, curIdCollector, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub


    ''' <summary>
    ''' 凈深墻面加噴建築面積
    ''' </summary>
    ''' <param name="decSolid"></param>
    ''' <param name="face"></param>
    ''' <param name="wlist"></param>
    ''' <param name="polygonNQMArea"></param>
    ''' <param name="len"></param>
    ''' <param name="WallHeight">建築高度按需求都是最高高度</param>
    ''' <param name="boardPly">楼板高度</param>
    ''' <param name="isRect"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="QM3DCheckIdClass"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    Private Sub CalcNqmJsjArea(decSolid As Solid, face As Face, wlist As List(Of Autodesk.Revit.DB.Wall), ByVal polygonNQMArea As Double, ByVal len As Double, ByVal WallHeight As Double, ByVal isRect As Boolean,
                           ByVal arrRule As ArrayList, ByVal boardPly As Double,
                           QM3DCheckIdClass As QM3DCheckIdClass,
                           ByRef calcResult As CalcResult, countItem As String)

        ' Here jinshen holds the slab thickness taken off the wall height, not a net depth added
        ' to the length.
        Dim jinshen As Double = 0
        Dim curIdCollector As New Collection
        Dim board As Collection = Nothing
        Dim girder As Collection = Nothing
        Dim calcGirder As Boolean = False
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("算至楼板顶面以上") OrElse arrRule.Contains("算至楼板顶面") Then
                jinshen = boardPly

                For Each boardId As Integer In QM3DCheckIdClass.colBoard
                    If Not curIdCollector.Contains(boardId) Then
                        curIdCollector.Add(boardId, boardId.ToString, Nothing, Nothing)
                    End If
                Next
                board = colFloor

            End If
            ' Girder rule: it enables the average girder/slab depth and hands the girder
            ' collection to GetDECSubArea.
            If arrRule.Contains("算至梁底抹灰") Then

                calcGirder = True
                For Each mcdId As Integer In QM3DCheckIdClass.colgirder
                    If Not curIdCollector.Contains(mcdId) Then
                        curIdCollector.Add(mcdId, mcdId.ToString, Nothing, Nothing)
                    End If
                Next
                girder = colGirder
            End If
        End If


        Dim averGirderBoardPly As Double = 0
        Dim minusAverGirderBoardPly As Double = 0
        ' The separate flag that the first method can set is passed as False here.
        If calcGirder Then
            Dim nWall As Element = Nothing
            If wlist IsNot Nothing AndAlso wlist.Count > 0 Then nWall = wlist(0)
            Dim IncludeRuneMaterial As Boolean = False
            averGirderBoardPly = GetDecorateAverGirderBoardPly(nWall, CurGraphy, colGirder, False, calcGirder, colFloor, Nothing, Nothing,
                                                               lineDecoUpHeight, lineDecoDownHeight, curIdCollector, IncludeRuneMaterial, minusAverGirderBoardPly)
        End If


        ' These values stay empty and 0 unless the height left after jinshen is over 3600 mm; for
        ' example WallHeight 3600 with no slab rule leaves exactly 3600, which does not pass.
        calcResult.formula = ""
        calcResult.result = 0

        '算至楼板顶面以上
        If WallHeight - jinshen > 3600 Then
            If Not isRect Then

                Dim qmhg As Double = 0
                Dim ddl As Double = 0
                curIdCollector = New Collection
                ' Only the two values GetDECSubArea writes into ddl and qmhg are deducted from the
                ' polygon area; the door, corner and stair slots receive Nothing or 0.
                GetDECSubArea(curEle, decSolid, CurGraphy, False, calcGirder, face, Nothing, girder, board, Nothing, Nothing, Nothing, Nothing, 0, ddl, qmhg, 0, 0, 0, 0, curIdCollector)

                calcResult.formula = "" & CTDbl(polygonNQMArea) & "-" & CTDbl(qmhg) & "-" & CTDbl(ddl)
                calcResult.result = polygonNQMArea - qmhg - ddl
            Else     '矩形
                If averGirderBoardPly = 0 Then
                    calcResult.formula = "" & CTDbl(len / 1000) & "×(" & CTDbl(WallHeight / 1000) & "-" & CTDbl(jinshen / 1000) & ")"
                    ' For example, len 5000, WallHeight 4200 and jinshen 120 give 5000 × 4080 =
                    ' 20,400,000 mm², which is 20.4 m².
                    calcResult.result += CLng(len) * CLng(WallHeight - jinshen) / 1000 / 1000
                Else
                    calcResult.formula = "" & CTDbl(len / 1000) & "×(" & CTDbl(WallHeight / 1000) & "-" & CTDbl(minusAverGirderBoardPly / 1000) & "-" & CTDbl((averGirderBoardPly - minusAverGirderBoardPly) / 1000) & ")"
                    ' The average depth replaces the slab thickness; the formula splits it into
                    ' the separately shown part and the remainder.
                    calcResult.result += CLng(len) * CLng(WallHeight - averGirderBoardPly) / 1000 / 1000
                End If
            End If
        End If

        ' On the rectangular path the collector still holds the rule ids, but on the polygon path
        ' it was replaced before GetDECSubArea.
        GetDedectionsCheckContent(curEle, curIdCollector, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Computes the extra-height plaster area of a face without any geometry lookup. Only the
    ''' slab-top rule is read, and non-rectangular faces always yield 0.
    ''' </summary>
    Private Sub CalcNqmJsjCGArea(ByVal len As Double, ByVal WallHeight As Double, ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal boardPly As Double,
                           QM3DCheckIdClass As QM3DCheckIdClass,
                           ByRef calcResult As CalcResult, countItem As String)
        Dim jinshen As Double = 0
        Dim curIdCollector As New Collection

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("算至楼板顶面以上") OrElse arrRule.Contains("算至楼板顶面") Then
                ' jinshen is set only when the rule is present, but the 4500 mm threshold below
                ' uses boardPly either way.
                jinshen = boardPly

                For Each boardId As Integer In QM3DCheckIdClass.colBoard
                    If Not curIdCollector.Contains(boardId) Then
                        curIdCollector.Add(boardId, boardId.ToString, Nothing, Nothing)
                    End If
                Next
            End If
        End If

        calcResult.formula = ""
        calcResult.result = 0
        ' For example, len 3000, WallHeight 5000 and boardPly 120 with the rule give 4880 > 4500
        ' and a result of 3000 × 4880 / 10^6 = 14.64 m². Without the rule the check still passes,
        ' but jinshen is 0, giving 15 m².
        If WallHeight - boardPly > 4500 Then
            If Not isRect Then
                calcResult.formula = ""
                calcResult.result = 0
            Else     '矩形
                ' remark is appended to with &= rather than reset, and the extra-layer text comes
                ' from GetAddfloor with the 4500 mm step.
                calcResult.remark &= GetAddfloor(WallHeight, 4500) & "增加超出4.5米的加层抹灰"
                calcResult.formula = "" & CTDbl(len / 1000) & "×" & CTDbl(WallHeight / 1000) & "-" & CTDbl(jinshen / 1000) & ""
                calcResult.result = CLng(len) * CLng(WallHeight - jinshen) / 1000 / 1000
            End If
        End If

        ' Runs even when the threshold fails, and carries the board ids only if the slab rule was
        ' present.
        GetDedectionsCheckContent(curEle, curIdCollector, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


End Class
