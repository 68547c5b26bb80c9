' Computes one wall-decoration area for a room in square metres: the net wall length times the net
' height, minus the deductions switched on by rule strings, and stores both a formula text and the
' number in a CptLib.CalcResult. Calc is the entry point: it first replaces every shared component
' collection with an empty one, then reads the tolerance and hole conditions, then calls CalcRoom.
' CalcNqmToBoardBottomArea reads those shared collections (colPole, colFloor, colMCD, colGirder,
' colStair) together with the arguments it is given. Lengths and heights are in millimetres, and
' areas are in square millimetres until the final division by 1000 twice.
Imports System.Windows
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Architecture
Imports System.Data.SqlClient
Imports CPTCalc.GlobalClass
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports CPTCalc.ClsTree
Imports ComponentProper
Imports System.Windows.Forms.PropertyGrid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports TJReportData
Imports System.Data.SqlServerCe
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports CadLib
Imports ElevationLib
Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算扣除踢脚线侧壁的踢脚线所面面积
    ''' </summary>
    ''' <param name="girderOutFormula"></param>
    ''' <param name="calcResult"></param>
    ''' <remarks></remarks>
    Private Sub CalcNqmToBoardBottomArea(ByVal IntOutParam As Collection,
                ByVal wlist As Dictionary(Of CadLib.GraphicsBlock, Collection), ByVal len As Double,
                ByVal WallHeight As Double, ByVal arrRule As ArrayList,
                ByVal colCrossQQ As Collection, ByVal colCrossTJX As Collection,
                ByVal PolePartLen As Double, ByVal boardPly As Double,
                ByVal girderArea As Double, ByVal girderOutFormula As String, ByVal DoorArea As Double, ByVal DoorAreaFormula As String,
                baywindowsArea As Double, baywindowsFormula As String,
                ByVal QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CptLib.CalcResult,
                ByVal countItem As String, Optional ByVal istq As Boolean = False)
        ' Each rule string found in arrRule turns on one deduction below. If arrRule is Nothing or
        ' empty, every flag stays False and every optional collection stays Nothing, so the result
        ' is just length times WallHeight, less jbSubArea.
        Dim QMBoardBottomOutLen As Double = 0
        Dim isQMBoardBottom As Boolean = False
        Dim boardPly1 As Double = 0
        Dim MCDArea As Double = 0
        Dim MCDAreaFormula As String = ""
        Dim isMCD As Boolean = False
        Dim isGirder As Boolean = False
        Dim isQQ As Boolean = False
        Dim isTJX As Boolean = False
        Dim dedGirderArea As Double = 0
        Dim GirderFormula As String = ""
        Dim isGirder2 As Boolean = False
        Dim colFloor1 As Collection = Nothing
        Dim colMCD1 As Collection = Nothing
        Dim colGirder1 As Collection = Nothing
        Dim colCrossQQ1 As Collection = Nothing
        Dim colPole1 As Collection = Nothing
        Dim colCrossTJX1 As Collection = Nothing
        Dim colStair1 As Collection = Nothing
        ' Check IDs are keyed by id.ToString, so the Contains test skips an ID that an earlier
        ' rule already added. This applies, for example, to the girder IDs, which three different
        ' rules may add.
        Dim colCheckID As New Collection
        If IsNothing(arrRule) = False AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("去墙面积至踢脚线底面") Then
                ' This extra length is added to calcLen in both result expressions. It is also
                ' added, once only, to the first QQ record and the first TJX record that have
                ' data.
                QMBoardBottomOutLen = PolePartLen
                isQMBoardBottom = True
                For Each id As Integer In QM3DCheckIdClass.colPoleSide
                    If colCheckID.Contains(id) = False Then
                        colCheckID.Add(id, id.ToString)
                    End If
                Next
            End If

            ' boardPly1 is subtracted from the height only in the Else branch of the final result.
            ' colFloor1 is set only here, and it alone lets paraTotalGirderBoardPly survive past
            ' the averaging step.
            If arrRule.Contains("踢脚线板厚") OrElse arrRule.Contains("板厚(踢脚线扣减)") Then
                boardPly1 = boardPly
                For Each id As Integer In QM3DCheckIdClass.colBoard
                    If colCheckID.Contains(id) = False Then
                        colCheckID.Add(id, id.ToString)
                    End If
                Next
                colFloor1 = colFloor
            End If


            ' MCDArea is subtracted in square millimetres before the final scaling. Its two
            ' formula strings are joined as text, not added as numbers.
            If arrRule.Contains("去除墙面孔洞") Then
                '墙面积 去多边形 
                MCDArea = DoorArea + baywindowsArea
                MCDAreaFormula = DoorAreaFormula + baywindowsFormula
                isMCD = True
                For Each id As Integer In QM3DCheckIdClass.colMCD
                    If colCheckID.Contains(id) = False Then
                        colCheckID.Add(id, id.ToString)
                    End If
                Next

                colMCD1 = colMCD
            End If
            ' ArrayList.Contains needs an exact element match, so the rule "板厚" is separate from
            ' "踢脚线板厚". Either girder flag keeps the averaged girder ply (ret) after the averaging
            ' step.
            If arrRule.Contains("跳梁宽度") OrElse arrRule.Contains("板厚") Then
                isGirder = True
                For Each id As Integer In QM3DCheckIdClass.colgirder
                    If colCheckID.Contains(id) = False Then
                        colCheckID.Add(id, id.ToString)
                    End If
                Next

                colGirder1 = colGirder
            End If
            ' isQQ enables the per-record QQ collection read from IntOutParam. colCrossQQ1 is
            ' passed on to GetDECSubArea.
            If arrRule.Contains("扣除墙面折线前三角面积") Then
                colCrossQQ1 = colCrossQQ
                isQQ = True
                For Each id As Integer In QM3DCheckIdClass.colQQ
                    If colCheckID.Contains(id) = False Then
                        colCheckID.Add(id, id.ToString)
                    End If
                Next

            End If

            ' colPole1 only decides whether the pole loop runs. The loop itself walks the shared
            ' colPole.
            If arrRule.Contains("标高差侧面积") Then
                colPole1 = colPole
                For Each id As Integer In QM3DCheckIdClass.colPole
                    If colCheckID.Contains(id) = False Then
                        colCheckID.Add(id, id.ToString)
                    End If
                Next
            End If
            ' Unless this rule is present, colStair1 stays Nothing for both GetTJQOrQQDedStairArea
            ' and GetDECSubArea.
            If arrRule.Contains("计入楼梯休息平台板水平投影面积") Then

                For Each id As Integer In QM3DCheckIdClass.colLT
                    If colCheckID.Contains(id) = False Then
                        colCheckID.Add(id, id.ToString)
                    End If
                Next

                colStair1 = colStair
            End If


            If arrRule.Contains("扣除墙面台阶梁体外露部分") Then
                colCrossTJX1 = colCrossTJX
                isTJX = True
                For Each id As Integer In QM3DCheckIdClass.colTJX
                    If colCheckID.Contains(id) = False Then
                        colCheckID.Add(id, id.ToString)
                    End If
                Next

            End If

            ' dedGirderArea enters both result expressions with a plus sign. It adds back area
            ' that was already deducted elsewhere.
            If arrRule.Contains("扣除天棚项相交面积") Then
                dedGirderArea = girderArea
                GirderFormula = girderOutFormula
                For Each id As Integer In QM3DCheckIdClass.colgirder
                    If colCheckID.Contains(id) = False Then
                        colCheckID.Add(id, id.ToString)
                    End If
                Next

            End If

            ' This sets the same colGirder1 as the "跳梁宽度"/"板厚" rule, but it raises its own flag,
            ' isGirder2.
            If arrRule.Contains("跳梁宽度与天棚装饰同样处理") Then
                isGirder2 = True
                For Each id As Integer In QM3DCheckIdClass.colgirder
                    If colCheckID.Contains(id) = False Then
                        colCheckID.Add(id, id.ToString)
                    End If
                Next

                colGirder1 = colGirder
            End If
        End If
        Dim paraTotalGirderBoardPly As Double = 0
        Dim ret As Double = 0
        Dim StairDedArea As Double = 0
        Dim boolOut As Boolean
        Dim areaObjList() As GraphicsBlock = Nothing
        Dim areaObjList1() As GraphicsBlock = Nothing
        ' Each non-empty wall block is intersected with the room area object into areaObjList.
        ' From the second wall on, the blocks already in areaObjList are also intersected with the
        ' new wall into areaObjList1, which collects the stretches shared by two walls.
        For Each kv In wlist
            If kv.Value.Count = 0 Then Continue For
            If IsNothing(areaObjList) = False Then
                For Each obj In areaObjList
                    GetOverObj1Graphy1(GraphicsMathLib.PubModule.CadObj, obj, kv.Key, areaObjList1)
                Next
            End If
            GetOverObj1Graphy1(GraphicsMathLib.PubModule.CadObj, kv.Key, roomAreaObj.areaObj, areaObjList)
        Next
        ' Gross length is the sum of the wall pieces. The shared stretches are then taken off
        ' once, so overlaps are not counted twice.
        Dim calcLen As Double = 0
        If IsNothing(areaObjList) = False Then
            For Each obj As GraphicsBlock In areaObjList
                calcLen += obj.CalcLen
            Next
        End If
        ' dedWallLen keeps the gross length and is the denominator of the length weighting below.
        ' For example, pieces of 3000 and 2000 with a 200 overlap give dedWallLen 5000 and calcLen
        ' 4800.
        Dim dedWallLen As Double = calcLen
        If IsNothing(areaObjList1) = False Then
            For Each obj As GraphicsBlock In areaObjList1
                calcLen -= obj.CalcLen
            Next
        End If
        Dim colIntPolePart1 As New Collection
        Dim colIntPolePart1Graphics(), collost1Graphics() As GraphicsBlock
        Dim collost1GL, collost1GH, PolePartGL1, PolePartGH1 As Double
        '计算标高差侧面积
        collost1GL = 0 : collost1GH = 0
        ' The wall's absolute lower and upper heights form the range against which each pole base
        ' is tested.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(Func.PubModule.doc, RoomCurEle, collost1GL, collost1GH)
        ' With istq True the loop runs even when no pole rule is set.
        If istq = True OrElse (IsNothing(colPole1) = False AndAlso colPole1.Count > 0) Then
            For Each ele1 As Object In colPole
                ' Only elements whose "类型" parameter reads exactly "柱脚" and that have a resolvable
                ' elevation are used.
                Dim para1 As List(Of Parameter) = ele1.GetParameters("类型")
                If IsNothing(para1) = False AndAlso para1.Count > 0 AndAlso
                para1.Item(0).AsValueString = "柱脚" AndAlso IsNothing(Elevation.GetElementElevation(PubModule.m_doc, ele1, PubModule.listProjectLevel)) = False Then
                    Dim PolePartGarph As GraphicsBlock = Nothing
                    MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, ele1, PolePartGarph)
                    PolePartGL1 = 0 : PolePartGH1 = 0
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, ele1, PolePartGL1, PolePartGH1)
                    ' Assigning Double to Integer rounds to the nearest whole millimetre, with
                    ' halves going to even, before the ranges are compared.
                    Dim collostaa As Integer = PolePartGL1
                    Dim collostbb As Integer = PolePartGH1
                    Dim collostcc As Integer = collost1GL
                    Dim collostdd As Integer = collost1GH
                    Dim m As Integer = 0
                    ' The pole piece is used only when BaseGraphy.IsCross returns True for the
                    ' pole range against the wall range.
                    If BaseGraphy.IsCross(collostaa, collostbb, collostcc,
                            collostdd, m) = True Then
                        If IsNothing(PolePartGarph) = False Then
                            If IsNothing(areaObjList) = False Then
                                For Each obj In areaObjList
                                    GetOverObj1Graphy1(GraphicsMathLib.PubModule.CadObj, obj, PolePartGarph, _
                                        collost1Graphics)
                                Next
                            End If
                            ' Adding the pole piece to areaObjList lets later poles in this loop
                            ' be matched against it. calcLen has already been summed, so this does
                            ' not change it.
                            GetOverObj1Graphy1(GraphicsMathLib.PubModule.CadObj, PolePartGarph, roomAreaObj.areaObj, areaObjList)
                            GetOverObj1Graphy1(GraphicsMathLib.PubModule.CadObj, PolePartGarph, roomAreaObj.areaObj, colIntPolePart1Graphics)
                        End If
                    End If
                End If
            Next
        End If

        '记录高出板面的柱侧面积
        If IsNothing(colIntPolePart1Graphics) = False Then
            ' Pole pieces add length only when istq is True. Their overlaps with existing pieces,
            ' gathered in collost1Graphics, are subtracted in every case.
            If istq = True Then
                For Each obj As GraphicsBlock In colIntPolePart1Graphics
                    calcLen += obj.CalcLen
                    dedWallLen += obj.CalcLen
                    colIntPolePart1.Add(obj)
                Next
            End If
        End If
        If IsNothing(collost1Graphics) = False Then
            For Each obj As GraphicsBlock In collost1Graphics
                calcLen -= obj.CalcLen
            Next
        End If
        ' An exact zero length leaves calcResult untouched and skips the check content too.
        If calcLen = 0 Then Exit Sub
        ' AndAlso binds tighter than OrElse, so this block runs when colFloor1 has items or when
        ' either girder rule is set.
        If (IsNothing(colFloor1) = False AndAlso colFloor1.Count > 0 OrElse (isGirder2 = True OrElse
                            isGirder = True)) Then
            If IsNothing(colIntPolePart1) = False AndAlso colIntPolePart1.Count > 0 Then
                If istq Then
                    For Each gra In colIntPolePart1
                        Dim ret11 As Double = 0
                        Dim AvergirderBoardPly As Double = 0
                        ' For each pole piece, the returned total ply and the ByRef average ply
                        ' are weighted by the piece's share of dedWallLen.
                        ret11 += GetDecorateAverGirderBoardPly(Nothing, gra,
                                    colGirder,
                                    isGirder2,
                                    isGirder,
                                    colFloor, Nothing, Nothing,
                                    lineDecoUpHeight, lineDecoDownHeight, colCheckID, boolOut, AvergirderBoardPly)
                        ' For example, a piece of length 1000 with dedWallLen 5000 and a ply of
                        ' 120 contributes 24.
                        ret11 = ret11 * gra.Length / dedWallLen
                        AvergirderBoardPly = AvergirderBoardPly * gra.Length / dedWallLen
                        paraTotalGirderBoardPly += ret11
                        ret += AvergirderBoardPly
                    Next
                End If
            End If
            For Each kv In wlist
                If kv.Value.Count <= 0 Then Continue For
                Dim PolePartTotalGirderBoardPly As Double = 0
                Dim AvergirderBoardPly As Double = 0
                ' kv.Value(1) is the first item of the wall's 1-based Collection. Each wall's
                ' plies are weighted by CalcLen/dedWallLen, so the sums become length-weighted
                ' averages.
                PolePartTotalGirderBoardPly +=
                        GetDecorateAverGirderBoardPly(kv.Value(1), kv.Key,
                                    colGirder,
                                    isGirder2,
                                    isGirder,
                                    colFloor, Nothing, Nothing,
                                    lineDecoUpHeight, lineDecoDownHeight, colCheckID, boolOut, AvergirderBoardPly)
                PolePartTotalGirderBoardPly = PolePartTotalGirderBoardPly * kv.Key.CalcLen / dedWallLen
                AvergirderBoardPly = AvergirderBoardPly * kv.Key.CalcLen / dedWallLen
                paraTotalGirderBoardPly += PolePartTotalGirderBoardPly
                ret += AvergirderBoardPly
            Next

            ' The averaged girder ply counts only under a girder rule. The total ply counts only
            ' when the board-thickness rule supplied floors.
            If isGirder = False AndAlso isGirder2 = False Then ret = 0
            If IsNothing(colFloor1) OrElse colFloor1.Count = 0 Then paraTotalGirderBoardPly = 0
        End If

        Dim DeductionWallQQArea As Double = 0
        Dim DeductionWallArea, DeductionWallTJXArea As Double
        Dim IsAddPolePartLen As Boolean = True
        Dim IsAddTJXPolePartLen As Boolean = True
        If isQQ = True OrElse isTJX = True Then '扣除墙面折线区域面积计算
            Dim colIntPolePart1A As Collection = Nothing
            Dim colIntPolePart2A As Collection = Nothing

            ' IntOutParam is flat, with 17 items per record. Item 15 of a record holds the QQ data
            ' and item 16 holds the TJX data, each as length, …, subtracted value, area factor.
            For sb As Integer = 1 To IntOutParam.Count Step 17
                ' Sl1 and Sl2 are Integer, so each product is rounded to a whole square millimetre
                ' when it is stored.
                Dim Sl1 As Integer = 0, Sl2 As Integer = 0
                Dim qqArea As Double = 0
                Dim tjxArea As Double = 0
                If isQQ = True Then
                    colIntPolePart1A = IntOutParam.Item(sb + 14)
                    If IsNothing(colIntPolePart1A) = False AndAlso colIntPolePart1A.Count <> 0 Then
                        Dim ArcLen As Double = colIntPolePart1A.Item(1)
                        Dim PolePartLen1 As Double = 0
                        Dim PolePartHeight1 As Double = 0
                        qqArea = colIntPolePart1A.Item(4)
                        If isQMBoardBottom = True Then
                            ' The flag makes QMBoardBottomOutLen lengthen only the first QQ record
                            ' that has data. The TJX side has its own flag.
                            If IsAddPolePartLen = True Then
                                PolePartLen1 = QMBoardBottomOutLen
                                IsAddPolePartLen = False
                            End If
                        End If
                        If isMCD = True Then
                            PolePartHeight1 = colIntPolePart1A.Item(3)
                        End If
                        ' The record's length, plus any one-time extension, is multiplied by item
                        ' 4. Item 3 is subtracted only when the opening rule is set.
                        Sl1 += (ArcLen + PolePartLen1) * qqArea - PolePartHeight1
                    End If
                End If

                If isTJX = True Then
                    colIntPolePart2A = IntOutParam.Item(sb + 15)
                    If IsNothing(colIntPolePart2A) = False AndAlso colIntPolePart2A.Count <> 0 Then
                        Dim ArcLen As Double = colIntPolePart2A.Item(1)
                        Dim PolePartLen1 As Double = 0
                        Dim PolePartHeight1 As Double = 0
                        tjxArea = colIntPolePart2A.Item(4)
                        If isQMBoardBottom = True Then
                            If IsAddTJXPolePartLen = True Then
                                PolePartLen1 = QMBoardBottomOutLen
                                IsAddTJXPolePartLen = False
                            End If
                        End If
                        If isMCD = True Then
                            PolePartHeight1 = colIntPolePart2A.Item(3)
                        End If
                        Sl2 += (ArcLen + PolePartLen1) * tjxArea - PolePartHeight1
                    End If
                End If

                ' The QQ amount counts only where it exceeds the TJX amount of the same record.
                ' The TJX amount always counts.
                If (Sl1 - Sl2) > 0 Then
                    DeductionWallQQArea += Sl1
                End If
                DeductionWallArea += Sl2
            Next

            ' Stair shares at the QQ and TJX heights are removed. With colStair1 Nothing, the
            ' stairs rule is off.
            Dim DeductionWallQQStairArea As Double = GetTJQOrQQDedStairArea(wlist, qqHeight, colStair1)

            DeductionWallTJXArea = GetTJQOrQQDedStairArea(wlist, tjxHeight, colStair1)
            DeductionWallArea -= DeductionWallTJXArea
            ' Worked example: QQ 500000, TJX 200000, QQ stair 50000, TJX stair 20000 gives
            ' DeductionWallArea 180000 and DeductionWallQQArea 500000-50000-180000 = 270000. The
            ' two together deduct 450000.
            DeductionWallQQArea -= DeductionWallQQStairArea + DeductionWallArea
        End If

        Dim zmSubArea, zmSubWallArea, zmSubSkirtArea, zmSubOtherArea, zmSubFloorArea, jbSubArea As Double
        zmSubArea = 0
        zmSubWallArea = 0
        zmSubSkirtArea = 0
        zmSubOtherArea = 0
        zmSubFloorArea = 0
        jbSubArea = 0
        ' A fresh collection goes to GetDECSubArea and then to GetDedectionsCheckContent. The IDs
        ' gathered above reach only the ply-averaging calls.
        colCheckID = New Collection
        GetDECSubArea(wlist, isGirder, isGirder2, Nothing, colGirder1, colFloor1,
                      colMCD1, colCrossQQ1, colCrossTJX1, colStair1, 0, zmSubFloorArea, zmSubArea, zmSubWallArea, zmSubSkirtArea, zmSubOtherArea, jbSubArea, colCheckID)
        ' A non-zero total ply, beyond PRECISION, takes over the height reduction. Otherwise the
        ' plain board thickness boardPly1 is used.
        If Math.Abs(paraTotalGirderBoardPly - 0) > PRECISION Then
            ' The formula text is assembled separately from the same values, converted to metres,
            ' for display.
            calcResult.formula = "标高差计算公式" & _
                                CTDbl(calcLen / 1000) & "X" &
                                CTDbl(QMBoardBottomOutLen / 1000) & "-" &
                                CTDbl(WallHeight / 1000) & "X" &
                               CTDbl(ret / 1000) & "-" &
                               CTDbl((paraTotalGirderBoardPly - ret) / 1000) & "X" &
                               GirderFormula & MCDAreaFormula & "-" &
                               CTDbl(DeductionWallQQArea / 1000 / 1000) &
                               "-" &
                               CTDbl(DeductionWallArea / 1000 / 1000) &
                               "-扣除降板面积" & CTDbl(jbSubArea)


            ' CLng rounds the length and height before multiplying. For example, calcLen 4800 and
            ' height 2800-120 give 4800×2680 = 12864000 mm², which is 12.864 m² before the
            ' deductions and jbSubArea.
            calcResult.result = (CLng(calcLen + QMBoardBottomOutLen) * CLng(WallHeight - paraTotalGirderBoardPly) - MCDArea -
                                DeductionWallQQArea - DeductionWallArea + dedGirderArea) / 1000 / 1000 - jbSubArea


        Else

            calcResult.formula = "标高差计算公式" &
                            CTDbl(calcLen / 1000) & "X" &
                            CTDbl(QMBoardBottomOutLen / 1000) & "-" &
                            CTDbl(WallHeight / 1000) & "-" &
                           CTDbl(boardPly1 / 1000) & "-" &
                           GirderFormula & MCDAreaFormula & "-" &
                           CTDbl(DeductionWallQQArea / 1000 / 1000) &
                           "-" &
                           CTDbl(DeductionWallArea / 1000 / 1000) & "-" &
                           CTDbl(StairDedArea / 1000 / 1000) &
                           "-扣除降板面积" & CTDbl(jbSubArea)


            ' StairDedArea stays 0 here, so in this branch stairs affect the result only through
            ' the QQ/TJX stair shares.
            calcResult.result = (CLng(calcLen + QMBoardBottomOutLen) * CLng(WallHeight - boardPly1) - MCDArea - DeductionWallQQArea - DeductionWallArea - StairDedArea + dedGirderArea) / 1000 / 1000 - jbSubArea

        End If
        ' The IDs gathered for the sub-area deductions are attached to calcResult as check content
        ' for countItem.
        GetDedectionsCheckContent(curEle, colCheckID, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' 计算
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Calc()
        ' Every shared collection is replaced first, so nothing gathered in a previous Calc
        ' carries into this one.
        InitIntersectComponent()

        GetAllDecorateInterElems(curEle.Document, curEle)

        Dim Condition_key As String = "检查装饰相交的条件"
        ' DedMcmPRECISION and DedMcmPRECISIONQD are read under the key "检查装饰相交的条件" before any area
        ' work.
        GetConditionValue(Condition_key, DedMcmPRECISION, DedMcmPRECISIONQD)
        '获取孔洞上下偏移的值
        GetLinearDecoHoleCondition(linearDecoHoleCondition, linearDecoHoleConditionQD)

        ' CalcRoom runs last, after the collections, conditions and hole offsets are in place.
        CalcRoom()


    End Sub

    ''' <summary>
    ''' 初始化装饰相交的构件
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub InitIntersectComponent()
        ' These fields are shared across the partial class. CalcNqmToBoardBottomArea reads
        ' colPole, colFloor, colMCD, colGirder and colStair from here, so each Calc starts them
        ' empty.
        colPole = New Collection
        colKPole = New Collection
        colGPole = New Collection
        colQPole = New Collection
        colLDMJSJ = New Collection '获取狼档命名集合,分开赋值,防止窗狼档被误以为主墙
        colWall = New Collection
        colWallLB = New Collection
        colMCD = New Collection '  获取门窗洞命名集合
        colWindow = New Collection '初始化窗百扇
        colDoor = New Collection '获取门
        colLineDecorate = New Collection
        colKTB = New Collection
        colCT = New Collection
        colFloor = New Collection
        colGirder = New Collection '梁
        colAllGirder = New Collection '梁
        colWMQJ = New Collection
        colSBJC = New Collection
        colJBQ = New Collection
        colFL = New Collection
        colGL = New Collection
        colTrench = New Collection

        colTp = New Collection
        colLDMQJ = New Collection
        colStep = New Collection '获取台阶命名集合
        colRampway = New Collection '获取坡道命名集合
        colYP = New Collection
        colTYTG = New Collection
        colYX = New Collection
        colLB = New Collection
        colTwall = New Collection
        colQwall = New Collection
        colQL = New Collection
        colStair = New Collection
        colRoom = New Collection
        colBayWindow = New Collection
        colQQ = New Collection
        colTJX = New Collection
        colZM = New Collection
        colYD = New Collection

    End Sub

    ''' <summary>
    ''' 获取线装修检查孔洞的值
    ''' </summary>
    ''' <param name="holeCondition"></param>
    ''' <param name="holeConditionQD"></param>
    ''' <remarks></remarks>
    Private Sub GetLinearDecoHoleCondition(ByRef holeCondition As Double, ByRef holeConditionQD As Double)
        Dim Condition_key As String = "线装修检查孔洞"
        GetConditionValue(Condition_key, holeCondition, holeConditionQD)
        ' Both values are multiplied by 1000^2, which VB evaluates as the Double 1000000. This
        ' matches the square-millimetre areas used above: for example, 0.04 becomes 40000.
        holeCondition = holeCondition * 1000 ^ 2
        holeConditionQD = holeConditionQD * 1000 ^ 2
    End Sub

End Class
