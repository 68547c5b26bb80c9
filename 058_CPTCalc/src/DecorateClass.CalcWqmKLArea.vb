' Computes the finish area of one wall-face decoration element, curEle, and writes a number and a
' text formula into calcResult. On the rectangular path it adds to calcResult.result; on the other
' path it overwrites it. Keys found in arrRule become isCalc flags and fill the collections held
' by inter. For a rectangular face GetWQMParam returns a flat colParam with 23 values per wall
' segment, plus id lists in em; for any other face GetWQMSubArea returns every deduction at once.
' Deducted element ids collect in colKd, which GetDedectionsCheckContent receives last on both
' paths.
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports ComponentLib
Imports ComponentProper
Imports Func
Imports LockClass
Imports RevitLib
Imports TJReportData.ReportData
Imports Func.FuncClass
Imports System.Windows.Forms


Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算墙面面层面积
    ''' </summary>
    ''' <param name="decSolid">装饰体</param>
    ''' <param name="face">装饰面</param>
    ''' <param name="polygonWQMArea">房间围合面积</param>
    ''' <param name="wlist">识别的墙</param>
    ''' <param name="isRect">是否矩形</param>
    ''' <param name="arrRule">选取的扣减规则</param>
    ''' <param name="baywindowsArea">飘窗面积</param>
    ''' <param name="baywindowsFormula">飘窗公式</param>
    ''' <param name="colCrossQQ">交接可见门窗图元集合</param>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Private Sub CalcWqmKLArea(ByVal decSolid As Solid, ByVal face As Face, ByVal polygonWQMArea As Double, ByVal wlist As List(Of Autodesk.Revit.DB.Wall), _
                        ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal baywindowsArea As Double, _
                        ByVal baywindowsFormula As String, _
                        ByVal colCrossQQ As Collection, ByVal colCrossTJX As Collection _
                        , ByVal DedMcmPRECISION As Double, ByRef calcResult As CptLib.CalcResult _
                        , ByVal countItem As String, ByVal isQDorDE As Boolean)
        ' Reads a property of curEle's element type by a key from the text table and converts it
        ' with CDbl, which throws if the value is not numeric. The result is the outward offset
        ' passed both to GetDecExtendObj and to CalcColumeSideLen1.
        Dim sideLenExWall As Double = CDbl(RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4548), PubModule.m_doc))

        '外扩的部分
        Dim comGraphy As CadLib.GraphicsBlock = GetDecExtendObj(curEle, sideLenExWall, DedMcmPRECISION, wlist, colWallLB, colLineDecorate)

        ' Running totals summed from colParam in the segment loop. When written into the result,
        ' lengths are divided by 1000 once and areas by 1000 twice.
        Dim wallLen As Double = 0
        Dim poleSideLen As Double = 0
        Dim wallHeight As Double = 0
        Dim mcdArea As Double = 0
        Dim ctArea As Double = 0
        Dim tgbArea As Double = 0
        Dim boardArea As Double = 0         '板面积
        Dim girderArea As Double = 0
        Dim stepArea As Double = 0
        Dim rampwayArea As Double = 0          '坡道面积
        Dim ypArea As Double = 0
        Dim tytgArea As Double = 0
        Dim yxArea As Double = 0
        Dim glArea As Double = 0
        ' Each flag turns True only when its key is found in arrRule. Several flags go on to
        ' GetWQMParam or GetWQMSubArea, and a flag left False clears its matching total after the
        ' segment loop.
        Dim isCalcGirder As Boolean = False  '是否计算梁
        Dim isCalcGirder2 As Boolean = False '是否计算层间区梁
        Dim isCalcBoard As Boolean = False  '是否计算板
        Dim isCalcMcd As Boolean = False
        Dim isCrossQQ As Boolean = False  '是否计算交接窗
        Dim isCrossTJX As Boolean = False  '是否计算交接天井
        Dim isCalcTGB As Boolean = False
        Dim isCalcColumn As Boolean = False  '是否计算柱侧面积
        Dim isCalcStep As Boolean = False
        Dim isCalcRampway As Boolean = False
        Dim isCalcTYTG As Boolean = False '是否计算脱榫头缝
        Dim isCalcYX As Boolean = False '是否计算锚固构造
        Dim isCalcYP As Boolean = False '是否计算嵌条挖槽
        Dim isCalcCT As Boolean = False '是否计算踢脚槽
        Dim isCalcGL As Boolean = False '是否计算挂镜槽
        Dim isBaywindows As Boolean = False
        ' Receives only the collections of the chosen deduction kinds; it is read solely by
        ' GetWQMSubArea on the non-rectangular path.
        Dim inter As New decInterElem '图元之间的角间总面积

        Dim colKd As New Collection '多剖面构件扣减中存放已扣减的构件ID的集合
        Dim isCalcKTB As Boolean = False
        Dim ydArea As Double = 0
        '获取选中规则的相应扣减类型
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' With a null or empty arrRule this whole block is skipped, so every flag stays False
            ' and inter gets no collections.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4690)) Then
                isCalcMcd = True
                inter.ColInterMcd = colMCD
            End If
            '交接窗
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14938)) Then
                isCrossQQ = True
                inter.ColInterQQ = colCrossQQ
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15598)) Then
                isCalcTGB = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5272)) Then
                isCalcColumn = True
            End If
            '梁
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14960)) Then
                isCalcGirder = True
                inter.ColInterGirder = colGirder
            End If
            '连续梁
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15230)) Then
                ' Both girder keys put the same colGirder into inter.ColInterGirder; the two flags
                ' differ only in what GetWQMParam and GetWQMSubArea are told.
                isCalcGirder2 = True
                inter.ColInterGirder = colGirder
            End If
            '板
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4670)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                ' Either of two keys turns on the board deduction.
                isCalcBoard = True
                inter.ColInterBoard = colFloor
            End If
            '梯步
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15610)) Then
                isCalcStep = True
                inter.ColInterStep = colStep
            End If
            '坡道
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15620)) Then
                isCalcRampway = True
                inter.ColInterRampway = colRampway
            End If
            '脱榫头缝
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12828)) Then
                isCalcTYTG = True
                inter.ColInterTYTG = colTYTG
            End If
            '锚固构造
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12992)) Then
                isCalcYX = True
                inter.ColInterYX = colYX
            End If
            '嵌条挖槽
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13002)) Then
                isCalcYP = True
                inter.ColInterYP = colYP
            End If
            '踢脚槽
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15630)) Then
                isCalcCT = True
                inter.ColInterCT = colCT
            End If
            '挂镜挖槽
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15640)) Then
                isCalcGL = True
                inter.ColInterGL = colGL
            End If
            '交接天井
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14948)) Then
                isCrossTJX = True
                inter.ColInterTJX = colCrossTJX
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4722)) Then
                ' The bay window key and the KTB key below only set flags; neither adds a
                ' collection to inter.
                isBaywindows = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5282)) Then
                isCalcKTB = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15650)) Then
                ' This key sets no flag; it is tested again by key when ydArea is cleared after
                ' the segment loop.
                inter.ColInterYD = colYD
            End If
        End If

        Dim area As Double = 0
        ' These start at 0, empty, or the same default table text that is restored when a category
        ' is switched off. On the rectangular path they are handed to GetWQMParam.
        Dim angleA As String = ""
        Dim areaTotal As Double = 0
        Dim angleTotal As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
        Dim Total_angleA As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
        Dim Total_areaB As Double = 0
        Dim angleB As String = ""

        ' Flat list read in groups of 23 per wall segment. Offsets 0 to 3 hold length, column side
        ' length, height and Mcd; offset 4 holds a count. Offsets 5 to 7 hold nested collections
        ' (other, doors, windows) and offset 9 the segment type. Offsets 10 to 19 hold the CT,
        ' TGB, board, girder, step, GL, TYTG, YX, YP and ramp values, with QQ length at 21 and YD
        ' at 22.
        Dim colParam As New Collection
        ' Receives one id list per deduction kind from GetWQMParam and CalcColumeSideLen1; it is
        ' only read on the rectangular path.
        Dim em As New QM3DCheckIdClass      'Em的调用
        ' Maps an element id to a length that the KTB pass subtracts from a door, window or KTG
        ' entry when isCrossQQ is set. Lookups go through ContainsKey, so ids missing from it
        ' subtract nothing.
        Dim dicWallQQTJXLen As New Dictionary(Of Integer, Double)
        ' Holds four values per entry: two sizes whose halved difference is a width, a length, and
        ' the element id.
        Dim colKTGEle As New Collection

        ' Only a rectangular face is split into segments. For any other face colParam stays empty,
        ' so the segment loop, the QQ/TJX step and the KTB pass add nothing there.
        If isRect Then
            Dim leng As Double = 0
            Dim additionWallHeight As Double = 0      '附加墙面高度
            Dim sybm As String = ""
            ' In VB, CInt of a Boolean gives -1 for True and 0 for False, so GetWQMParam receives
            ' -1 or 0 from isQDorDE.
            GetWQMParam(wlist, face, decSolid, comGraphy, isCalcGirder2, isCalcGirder, isCalcBoard, isCalcYP, isCalcTYTG, isCalcYX, _
                        colParam, leng, area, angleA, areaTotal, angleTotal, Total_angleA, sybm, additionWallHeight, _
                        colKTGEle, Total_areaB, angleB, dicWallQQTJXLen, em, CInt(isQDorDE))

            ' Second pass over the same keys. After GetWQMParam has filled em, the id lists of
            ' each chosen kind are merged into colKd so that the check step sees every deducted
            ' element.
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4690)) Then
                    isCalcMcd = True
                    For Each eleId As Integer In em.colMCD
                        ' Collection.Add throws an ArgumentException on a duplicate key, and one
                        ' id can sit in several em lists. Each add is therefore guarded by
                        ' Contains on the id's string form.
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14938)) Then
                    isCrossQQ = True
                    For Each eleId As Integer In em.colQQ
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15598)) Then
                    isCalcTGB = True
                    For Each eleId As Integer In em.colKTB
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5272)) Then
                    isCalcColumn = True
                    ' Column side length comes from a separate call made only when the column key
                    ' is chosen, and that call also fills em.colPoleSide, so it must run before
                    ' the list is read. The segment loop then adds each segment's own column side
                    ' length on top of this value.
                    poleSideLen = CalcColumeSideLen1(curEle, comGraphy, sideLenExWall, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, em)
                    For Each eleId As Integer In em.colPoleSide
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14960)) Then
                    isCalcGirder = True
                    For Each eleId As Integer In em.colgirder
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15230)) Then
                    isCalcGirder2 = True
                    For Each eleId As Integer In em.colgirder
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4670)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                    isCalcBoard = True
                    For Each eleId As Integer In em.colBoard
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15610)) Then
                    isCalcStep = True
                    For Each eleId As Integer In em.colStep
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15620)) Then
                    isCalcRampway = True
                    For Each eleId As Integer In em.colRampway
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12828)) Then
                    isCalcTYTG = True
                    For Each eleId As Integer In em.colTYTG
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12992)) Then
                    isCalcYX = True
                    For Each eleId As Integer In em.colYX
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13002)) Then
                    isCalcYP = True
                    For Each eleId As Integer In em.colYP
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15630)) Then
                    isCalcCT = True
                    For Each eleId As Integer In em.colCT
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15640)) Then
                    isCalcGL = True
                    For Each eleId As Integer In em.colGL
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14948)) Then
                    isCrossTJX = True
                    For Each eleId As Integer In em.colTJX
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4722)) Then
                    isBaywindows = True
                    For Each eleId As Integer In em.colgirder
                        If Not colKd.Contains(CStr(eleId)) Then
                            colKd.Add(eleId, eleId.ToString)
                        End If
                    Next
                End If
            End If
        End If

        ' The bay window area and its text from GetWQMParam survive only when that key is chosen;
        ' otherwise they add nothing to the result or to the formula.
        If Not isBaywindows Then
            Total_areaB = 0
            angleB = ""
        End If
        ' Each iteration consumes one 23-value segment group starting at index i, so colParam must
        ' hold whole groups. An empty colParam skips the loop.
        For i As Integer = 1 To colParam.Count Step 23
            Dim segLen As Double = CDbl(colParam(i))
            Dim segPoleLen As Double = CDbl(colParam(i + 1))
            Dim segHeight As Double = CInt(colParam(i + 2))
            Dim segMcd As Double = CDbl(colParam(i + 3))
            ' area is reused here to carry the segment's CT value into ctArea.
            area = CInt(colParam(i + 10))
            Dim segTgb As Double = CDbl(colParam(i + 11))
            Dim segBoard As Double = CDbl(colParam(i + 12))
            Dim segGirder As Double = CDbl(colParam(i + 13))
            Dim segStep As Double = CDbl(colParam(i + 14))
            Dim segGl As Double = CInt(colParam(i + 15))
            Dim segTytg As Double = CDbl(colParam(i + 16))
            Dim segYx As Double = CDbl(colParam(i + 17))
            Dim segYp As Double = CDbl(colParam(i + 18))
            Dim segRampway As Double = CDbl(colParam(i + 19))
            Dim segYd As Double = CDbl(colParam(i + 22))
            ' wallHeight is still 0 only on the first segment, so only that segment adds the TGB,
            ' step, ramp and YD areas, which GetWQMParam measures on the whole decoration again for
            ' each wall. Every segment adds length, column side, Mcd, CT, GL and its own board,
            ' girder, TYTG, YX and YP areas.
            If wallHeight = 0 Then
                wallLen += segLen
                poleSideLen += segPoleLen
                wallHeight = segHeight
                mcdArea += segMcd
                ctArea += area
                tgbArea += segTgb
                boardArea += segBoard
                girderArea += segGirder
                stepArea += segStep
                rampwayArea += segRampway
                glArea += segGl
                tytgArea += segTytg
                yxArea += segYx
                ypArea += segYp
                ydArea += segYd
            Else
                wallLen += segLen
                poleSideLen += segPoleLen
                wallHeight = segHeight
                mcdArea += segMcd
                ctArea += area
                glArea += segGl
                boardArea += segBoard
                girderArea += segGirder
                tytgArea += segTytg
                yxArea += segYx
                ypArea += segYp
            End If
        Next

        ' Totals for categories whose key is absent are zeroed, so they drop out of both formula
        ' and result. Board, girder, TYTG and YX are not cleared here; their flags were passed to
        ' GetWQMParam instead.
        If Not isCalcMcd Then
            angleA = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
            areaTotal = 0
            mcdArea = 0
        End If
        If Not isCalcTGB Then
            tgbArea = 0
        End If
        If Not isCalcStep Then
            stepArea = 0
        End If
        If Not isCalcRampway Then
            rampwayArea = 0
        End If
        If Not isCalcYP Then
            ypArea = 0
        End If
        If Not isCalcCT Then
            ctArea = 0
            angleTotal = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
        End If
        If Not isCalcGL Then
            glArea = 0
            Total_angleA = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
        End If
        ' The YD key is tested directly, and a null arrRule also clears ydArea.
        If arrRule Is Nothing OrElse Not arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15650)) Then
            ydArea = 0
        End If

        ' The loop's sums of length and height are replaced here. Length becomes the outline
        ' length of the extended graphic comGraphy and height becomes curEle's wall height, while
        ' poleSideLen keeps its loop total.
        wallLen = comGraphy.CalcLen()
        wallHeight = GetWallHeight(PubModule.m_doc, curEle)
        Dim qqArea As Double = 0
        Dim tjxArea As Double = 0
        ' The QQ and TJX crossing areas are derived only from segment data, so with an empty
        ' colParam both stay 0.
        If isCrossQQ OrElse isCrossTJX Then
            If colParam IsNot Nothing AndAlso colParam.Count > 0 Then
                GetOutWallQQAndTJX(colParam, wallLen, poleSideLen, isCrossQQ, isCrossTJX, isCalcColumn, isCalcMcd, qqArea, tjxArea)
            End If
        End If

        If Not isRect Then
            ' colKd is replaced by a fresh collection, so any ids gathered earlier are dropped.
            ' The check step sees only what GetWQMSubArea puts there.
            colKd = New Collection
            Dim subArea As decSubAreaInfo
            Dim subLen As Double = 0
            Dim subHeight As Double = 0
            subArea = GetWQMSubArea(curEle, decSolid, face, CurGraphy, isCalcGirder2, isCalcGirder, inter, colKd, countItem, subLen, subHeight)
            ' On this path formula is assigned rather than appended. It shows the polygon area
            ' followed by every sub-area that is subtracted in the result below.
            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4952) & CTDbl(polygonWQMArea) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) & CTDbl(subArea.InterPoleArea) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(subArea.InterBoardArea) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4980) & CTDbl(subArea.InterMcdArea) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5000) & CTDbl(subArea.InterGirderArea) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5016) & CTDbl(subArea.InterQQArea) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5034) & CTDbl(subArea.InterTJXArea) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5054) & CTDbl(subArea.InterStairArea) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5072) & CTDbl(subArea.InterStepArea) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5090) & CTDbl(subArea.InterRampwayArea) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) & CTDbl(subArea.InterTYTGArea) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5130) & CTDbl(subArea.InterYXArea) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15660) & CTDbl(subArea.InterYDArea) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5148) & CTDbl(subArea.InterYPArea) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5166) & CTDbl(subArea.InterCTArea) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5184) & CTDbl(subArea.InterGLArea) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5202) & CTDbl(subArea.InterKTBArea)
            ' Overwrites the result, and the sub-areas are used without the 1000 scaling of the
            ' rectangular path. For example, a polygon area of 20.5 minus a column area of 0.3 and
            ' a board area of 0.2, with all else 0, gives 20.0.
            calcResult.result = polygonWQMArea - subArea.InterPoleArea - subArea.InterBoardArea - subArea.InterMcdArea - _
                    subArea.InterGirderArea - subArea.InterQQArea - subArea.InterYDArea - subArea.InterTJXArea - _
                    subArea.InterStairArea - subArea.InterStepArea - subArea.InterRampwayArea - subArea.InterTYTGArea - _
                    subArea.InterYXArea - subArea.InterYPArea - subArea.InterCTArea - subArea.InterGLArea - subArea.InterKTBArea
        Else
            ' Appends to any text already in calcResult.formula. Length and height are divided by
            ' 1000 once and each area by 1000 twice before being written.
            calcResult.formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5600) & CTDbl(wallLen / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5312) & CTDbl(poleSideLen / 1000) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15678) & CTDbl(wallHeight / 1000) & angleB & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15696) & angleTotal & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15696) & Total_angleA & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15706) & CTDbl(tgbArea / 1000 / 1000) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(boardArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5000) & CTDbl(girderArea / 1000 / 1000) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) & CTDbl(tytgArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5148) & CTDbl(ypArea / 1000 / 1000) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5130) & CTDbl(yxArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5072) & CTDbl(stepArea / 1000 / 1000) & _
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5090) & CTDbl(rampwayArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15660) & CTDbl(ydArea / 1000 / 1000)
            ' Adds to the existing result: (length + column side length) × height, plus bay window
            ' area, minus every active deduction. For example, length 3600, column side 400 and
            ' height 2800 give 4 × 2.8 = 11.2; minus a ctArea of 200000, which becomes 0.2, the
            ' result is 11.0.
            calcResult.result += (wallLen + poleSideLen) / 1000 * wallHeight / 1000 + Total_areaB / 1000 / 1000 - ctArea / 1000 / 1000 - glArea / 1000 / 1000 - _
                    tgbArea / 1000 / 1000 - boardArea / 1000 / 1000 - girderArea / 1000 / 1000 - ypArea / 1000 / 1000 - _
                    tytgArea / 1000 / 1000 - yxArea / 1000 / 1000 - stepArea / 1000 / 1000 - rampwayArea / 1000 / 1000 - ydArea / 1000 / 1000
            ' If the first character of the formula equals this table text, it is dropped so the
            ' formula does not open with it.
            If calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(0, 1) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908) Then
                calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
            End If

            ' The Mcd corner total areaTotal is written and subtracted here; it is 0 whenever Mcd
            ' is not chosen.
            calcResult.formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15722) & angleA & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
            calcResult.result -= areaTotal / 1000 / 1000
            ' The bay window deduction passed in by the caller is applied only when isCalcMcd is
            ' set, and baywindowsFormula is appended as given.
            If isCalcMcd Then
                calcResult.formula &= baywindowsFormula
                calcResult.result -= baywindowsArea / 1000 / 1000
            End If
            ' QQ and TJX areas are written and subtracted even when both are 0.
            calcResult.formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15038) & CTDbl(qqArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15014) & CTDbl(tjxArea / 1000 / 1000)
            calcResult.result -= (qqArea + tjxArea) / 1000 / 1000

            ' The KTB pass adds area back around openings. For every door and window on a segment
            ' of type 1, and for every colKTGEle entry, it takes half the difference of two sizes
            ' as a width. It multiplies that width by a height or length, minus any crossing
            ' length from dicWallQQTJXLen.
            If isCalcKTB Then
                Dim doorFormula As String = String.Empty
                Dim windowFormula As String = String.Empty
                Dim ktgFormula As String = String.Empty
                Dim allFormula As String = String.Empty
                Dim halfWidth As Double = 0
                Dim qqLenTotal As Double = 0
                ' Reads the same 23-value groups as the earlier loop, this time taking the nested
                ' door and window collections and the segment type.
                For j As Integer = 1 To colParam.Count Step 23
                    Dim segLen As Double = CDbl(colParam(j))
                    Dim segPoleLen As Double = CDbl(colParam(j + 1))
                    Dim segHeight As Double = CInt(colParam(j + 2))
                    Dim segMcd As Double = CDbl(colParam(j + 3))
                    Dim segCount As Double = CInt(colParam(j + 4))
                    Dim colSegOther As Collection = CType(colParam(j + 5), Collection)
                    Dim colDoor As Collection = CType(colParam(j + 6), Collection)
                    Dim colWindow As Collection = CType(colParam(j + 7), Collection)
                    Dim segType As Integer = CInt(colParam(j + 9))
                    If isCrossQQ Then
                        ' Summed only when isCrossQQ is set.
                        qqLenTotal += CDbl(colParam(j + 21))
                    End If
                    ' Only segments of type 1 contribute doors and windows.
                    If segType = 1 Then
                        If colDoor IsNot Nothing Then
                            ' Doors are read in groups of 7: the halved difference of values 1 and
                            ' 3 gives the width, value 2 the height, value 5 the formula text
                            ' argument and value 7 the id. A negative halved difference is clamped
                            ' to 0.
                            For k As Integer = 1 To colDoor.Count Step 7
                                halfWidth = CDbl((colDoor(k) - colDoor(k + 2)) / 2)
                                If halfWidth < 0 Then
                                    halfWidth = 0
                                End If
                                Dim doorId As Integer = CInt(colDoor(k + 6))
                                Dim doorQQLen As Double = 0
                                If isCrossQQ AndAlso dicWallQQTJXLen.ContainsKey(doorId) Then
                                    doorQQLen = dicWallQQTJXLen(doorId)
                                End If
                                ' CallByName reads a property of this instance whose name comes
                                ' from the text table, passing the scaled value as its argument.
                                ' Its result is joined into the formula with +, which concatenates
                                ' strings.
                                doorFormula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15090) + CallByName(Me, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5420), CallType.Get, colDoor(k + 4) / 1000) + _
                                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15262) + CTDbl(CInt(colDoor(k + 1)) / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15038) + CTDbl(doorQQLen / 1000) + _
                                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5434) + CTDbl(CInt(halfWidth) / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
                                ' CInt rounds halfWidth for both the formula and the result. For
                                ' example, values 240 and 100 give a width of 70; with height 2100
                                ' and a crossing length of 300, this adds 0.07 × 1.8 = 0.126.
                                calcResult.result += CInt(halfWidth) / 1000 * (CInt(colDoor(k + 1)) - doorQQLen) / 1000
                            Next
                        End If
                        If colWindow IsNot Nothing Then
                            ' Windows are read in groups of 6: the halved difference of values 1
                            ' and 3 gives the width, value 5 is subtracted from value 2, and value
                            ' 6 is the id.
                            For k As Integer = 1 To colWindow.Count Step 6
                                halfWidth = CDbl((colWindow(k) - colWindow(k + 2)) / 2)
                                If halfWidth < 0 Then
                                    halfWidth = 0
                                End If
                                Dim windowId As Integer = CInt(colWindow(k + 5))
                                Dim windowQQLen As Double = 0
                                If isCrossQQ AndAlso dicWallQQTJXLen.ContainsKey(windowId) Then
                                    windowQQLen = dicWallQQTJXLen(windowId)
                                End If
                                windowFormula = windowFormula & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15120) & CTDbl(CInt(colWindow(k + 1)) / 1000) & _
                                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15136) & CTDbl(CInt(colWindow(k + 4)) / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15038) & CTDbl(windowQQLen / 1000) & _
                                        btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15150) & CTDbl(CInt(halfWidth) / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
                                ' For example, a width of 70, value 2 of 1500, value 5 of 900 and
                                ' no crossing length add 0.07 × (1.5 − 0.9) = 0.042.
                                calcResult.result += CInt(halfWidth) / 1000 * (CInt(colWindow(k + 1)) / 1000 - CInt(colWindow(k + 4)) / 1000 - windowQQLen / 1000)
                            Next
                        End If
                    End If
                Next
                If colKTGEle IsNot Nothing Then
                    ' KTG entries are read in groups of 4. Values 1 and 2 give the halved width,
                    ' value 3 is the length and value 4 the id.
                    For k As Integer = 1 To colKTGEle.Count Step 4
                        halfWidth = CDbl((colKTGEle(k) - colKTGEle(k + 1)) / 2)
                        If halfWidth < 0 Then
                            halfWidth = 0
                        End If
                        Dim ktgId As Integer = CInt(colKTGEle(k + 3))
                        Dim ktgQQLen As Double = 0
                        If isCrossQQ AndAlso dicWallQQTJXLen.ContainsKey(ktgId) Then
                            ktgQQLen = dicWallQQTJXLen(ktgId)
                        End If
                        ktgFormula += btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15168) + CallByName(Me, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5420), CallType.Get, colKTGEle(k + 2) / 1000) + _
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15038) + CTDbl(ktgQQLen / 1000) + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344) + _
                                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5434) + CTDbl(CInt(halfWidth) / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
                        ' For example, values 300 and 200 give a width of 50; a length of 2400
                        ' with no crossing length adds 2.4 × 0.05 = 0.12.
                        calcResult.result += (colKTGEle(k + 2) / 1000 - ktgQQLen / 1000) * halfWidth / 1000
                    Next
                End If
                If windowFormula.Length > 0 Then
                    ' Removes the last character of the accumulated terms, which is the table text
                    ' appended after each term, and wraps the rest between two table texts. Empty
                    ' lists stay empty and add nothing.
                    windowFormula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15186) & windowFormula.Substring(0, windowFormula.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                End If
                If doorFormula.Length > 0 Then
                    doorFormula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15186) & doorFormula.Substring(0, doorFormula.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                End If
                If ktgFormula.Length > 0 Then
                    ktgFormula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15186) & ktgFormula.Substring(0, ktgFormula.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                End If
                ' Window terms come first, then door terms, then KTG terms.
                allFormula = windowFormula & doorFormula & ktgFormula
                calcResult.formula &= allFormula
            End If
        End If
        ' Runs on both paths. It gets the ids merged from em on the rectangular path, or the fresh
        ' collection from GetWQMSubArea otherwise.
        GetDedectionsCheckContent(curEle, colKd, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
