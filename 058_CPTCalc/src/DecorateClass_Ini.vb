' Computes an area as wall length plus pole length, times wall height, less deductions, and writes
' both a formula string and a numeric result into calcResult. The rule list arrRule decides which
' deductions apply. Each rule it contains sets a flag, may point a local collection at one of the
' class's element collections, and merges ids from QM3DCheckIdClass into colCheckId. Girder-end,
' QQ and TJX deductions are then gathered, and GetDECSubArea adds further sub-areas. A
' non-rectangular face replaces the whole result with polygonNQMArea less the GetDECSubArea
' deductions.
Imports System.Math
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports CptLib
Imports ComponentLib
Imports Lorvalor.Data
Imports CadLib
Imports CadLib.GraphicsBlock
Imports GraphicsMathLib.GraphicsMath
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


#Region "全局变量"

#Region "柱"

    '数据结构：识别号，边号，柱宽，柱左边的宽度


#End Region

#Region "阳台，装配式带肋楼板"
#End Region

#Region "梁"
#End Region

#Region "楼梯"
#End Region

#End Region

    ''' <summary>
    ''' Lengths and heights are divided by 1000 for each formula term, and areas by 1000*1000 for
    ''' the result. polygonNQMArea and the dedArea values from GetDECSubArea are used with no such
    ''' scaling.
    ''' </summary>
    Private Sub CalcNqmToCeilingArea(ByVal ddHeightAddVaule As Double, ByVal ddHeight As Double, ByVal decSolid As Solid, ByVal face As Face, ByVal IntOutParam As Collection, ByVal wlist As List(Of Autodesk.Revit.DB.Wall), ByVal len As Double, ByVal polygonNQMArea As Double, ByVal isRect As Boolean, ByVal isNum As Boolean, ByVal arrRule As ArrayList, ByVal girderCondition As Double, ByVal polePartLen As Double, ByVal DD_DoorWindowArea As Double, ByVal DD_DoorWindowFormula As String, ByVal baywindowsArea As Double, ByVal baywindowsFormula As String, ByVal stairArea As Double, ByVal QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim poleLen As Double = 0
        Dim isPole As Boolean = False
        Dim isDoorWindow As Boolean = False
        Dim doorWindowFormula As String = String.Empty
        Dim doorWindowArea As Double = 0
        Dim isGirder As Boolean = False
        Dim isQQ As Boolean = False
        Dim isTJX As Boolean = False
        Dim isGirderEnd As Boolean = False
        Dim colCheckId As New Collection
        Dim qqDedArea As Double = 0
        Dim tjxTotalArea As Double = 0
        Dim girderEndArea As Double = 0
        Dim stairCol As Collection = Nothing
        Dim girderCol As Collection = Nothing
        ' wallHeight is the height used in both formula and result. With isNum, for example,
        ' ddHeight 2800 plus ddHeightAddVaule 100 gives 2900.
        Dim wallHeight As Double = ddHeight
        Dim floorCol As Collection = Nothing
        Dim mcdCol As Collection = Nothing
        Dim otherCol1 As Collection = Nothing
        Dim otherCol2 As Collection = Nothing
        If isNum Then
            wallHeight += ddHeightAddVaule
        End If

        ' When ddHeight is zero or negative, no rule is read and every flag stays False. Pole
        ' length, door and window, QQ, TJX and girder-end deductions then all stay 0, and only the
        ' GetDECSubArea deduction dedArea7 still reduces the result.
        If ddHeight > 0 Then
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5272)) Then
                    poleLen = polePartLen
                    isPole = True
                    For Each checkId As Integer In QM3DCheckIdClass.colPoleSide
                        ' The Collection is keyed by the id's text. Adding an existing key raises
                        ' an error, so this check keeps each id once. This matters because girder
                        ' ids can be merged by two separate rules.
                        If Not colCheckId.Contains(CStr(checkId)) Then
                            colCheckId.Add(checkId, checkId.ToString())
                        End If
                    Next
                End If
                ' Either of these two rule entries enables the board deduction and points floorCol
                ' at colFloor.
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4670)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                    floorCol = colFloor
                    For Each checkId As Integer In QM3DCheckIdClass.colBoard
                        If Not colCheckId.Contains(CStr(checkId)) Then
                            colCheckId.Add(checkId, checkId.ToString())
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4690)) Then
                    mcdCol = colMCD
                    ' The door/window rule joins the passed-in door/window formula and area with
                    ' the bay-window ones. The joined text is appended and the joined area
                    ' subtracted near the end.
                    doorWindowFormula = DD_DoorWindowFormula + baywindowsFormula
                    doorWindowArea = DD_DoorWindowArea + baywindowsArea
                    isDoorWindow = True
                    For Each checkId As Integer In QM3DCheckIdClass.colMCD
                        If Not colCheckId.Contains(CStr(checkId)) Then
                            colCheckId.Add(checkId, checkId.ToString())
                        End If
                    Next
                End If
                ' Either entry sets isGirder. Only isGirder triggers GetNQMDedGirderEndArea below,
                ' while the girder-end rule at 130 only sets isGirderEnd and girderCol.
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14926)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702)) Then
                    isGirder = True
                    girderCol = colGirder
                    For Each checkId As Integer In QM3DCheckIdClass.colgirder
                        If Not colCheckId.Contains(CStr(checkId)) Then
                            colCheckId.Add(checkId, checkId.ToString())
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14938)) Then
                    isQQ = True
                    For Each checkId As Integer In QM3DCheckIdClass.colQQ
                        If Not colCheckId.Contains(CStr(checkId)) Then
                            colCheckId.Add(checkId, checkId.ToString())
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12908)) Then
                    stairCol = colStair
                    For Each checkId As Integer In QM3DCheckIdClass.colLT
                        If Not colCheckId.Contains(CStr(checkId)) Then
                            colCheckId.Add(checkId, checkId.ToString())
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14948)) Then
                    isTJX = True
                    For Each checkId As Integer In QM3DCheckIdClass.colTJX
                        If Not colCheckId.Contains(CStr(checkId)) Then
                            colCheckId.Add(checkId, checkId.ToString())
                        End If
                    Next
                End If
                If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14960)) Then
                    isGirderEnd = True
                    For Each checkId As Integer In QM3DCheckIdClass.colgirder
                        If Not colCheckId.Contains(CStr(checkId)) Then
                            colCheckId.Add(checkId, checkId.ToString())
                        End If
                    Next
                    girderCol = colGirder
                End If
            End If
            If isGirder Then
                ' This is the only call that receives the colCheckId gathered above, because the
                ' collection is replaced before GetDECSubArea. Its girderEndArea argument is the
                ' value later deducted as the girder-end term.
                GetNQMDedGirderEndArea(curEle, wlist, CurGraphy, 0, colPole, colFloor, isGirder, girderCondition, isGirderEnd, colGirder, False, True, wallHeight, girderEndArea, colCheckId)
            End If
            If isQQ OrElse isTJX Then
                Dim qqOut As Collection = Nothing
                Dim tjxOut As Collection = Nothing
                ' IntOutParam is read as a flat 1-based Collection of 17-item records. From each
                ' record start i, item i+14 holds the QQ data and item i+15 the TJX data.
                For i As Integer = 1 To IntOutParam.Count Step 17
                    Dim qqArea As Integer = 0
                    Dim tjxArea As Integer = 0
                    Dim tjxHeight As Double = 0
                    Dim qqHeight As Double = 0
                    If isQQ Then
                        ' Inside the QQ data, item 1 is a length, item 3 a door/window area and
                        ' item 4 a height. The door/window area is used only when the door/window
                        ' rule is active.
                        qqOut = CType(IntOutParam(i + 14), Collection)
                        If qqOut IsNot Nothing AndAlso qqOut.Count <> 0 Then
                            Dim qqLen As Double = CDbl(qqOut(1))
                            Dim qqPoleLen As Double = 0
                            Dim qqMcdArea As Double = 0
                            qqHeight = CDbl(qqOut(4))
                            If isPole Then
                                qqPoleLen = poleLen
                            End If
                            If isDoorWindow Then
                                qqMcdArea = CDbl(qqOut(3))
                            End If
                            ' For example, length 3000 plus pole length 200, times height 1000,
                            ' less 0, adds 3,200,000 to qqArea.
                            qqArea += (qqLen + qqPoleLen) * qqHeight - qqMcdArea
                        End If
                    End If
                    If isTJX Then
                        tjxOut = CType(IntOutParam(i + 15), Collection)
                        If tjxOut IsNot Nothing AndAlso tjxOut.Count <> 0 Then
                            Dim tjxLen As Double = CDbl(tjxOut(1))
                            Dim tjxPoleLen As Double = 0
                            Dim tjxMcdArea As Double = 0
                            tjxHeight = CDbl(tjxOut(4))
                            If isPole Then
                                tjxPoleLen = poleLen
                            End If
                            If isDoorWindow Then
                                tjxMcdArea = CDbl(tjxOut(3))
                            End If
                            tjxArea += (tjxLen + tjxPoleLen) * tjxHeight - tjxMcdArea
                        End If
                    End If
                    ' Both stair areas are requested on every record, using a height of 0 when
                    ' that kind is disabled or its data is empty. stairCol is Nothing unless the
                    ' stair rule was present.
                    Dim qqStairArea As Double = CDbl(GetTJQOrQQDedStairArea(face, decSolid, qqHeight, stairCol))
                    Dim tjxStairArea As Double = CDbl(GetTJQOrQQDedStairArea(face, decSolid, tjxHeight, stairCol))
                    tjxArea -= tjxStairArea
                    ' A record adds to qqDedArea only when its QQ area exceeds its TJX area. For
                    ' example, QQ 5,000,000, TJX 1,000,000 and QQ stair 500,000 add 3,500,000.
                    If qqArea - tjxArea > 0 Then
                        qqDedArea += qqArea - qqStairArea - tjxArea
                    End If
                    ' Every record's TJX area, already reduced by its stair area, is summed
                    ' whether or not the QQ branch added anything.
                    tjxTotalArea += tjxArea
                Next
            End If
        End If

        Dim dedArea1 As Double = 0
        Dim dedArea2 As Double = 0
        Dim dedArea3 As Double = 0
        Dim dedArea4 As Double = 0
        Dim dedArea5 As Double = 0
        Dim dedArea6 As Double = 0
        Dim dedArea7 As Double = 0
        ' A fresh collection is passed, so GetDECSubArea does not see the ids gathered from the
        ' rules above.
        colCheckId = New Collection
        GetDECSubArea(curEle, decSolid, CurGraphy, isGirder, isGirderEnd, face, Nothing, girderCol, floorCol, mcdCol, otherCol1, otherCol2, stairCol, 0, dedArea6, dedArea2, dedArea3, dedArea4, dedArea5, dedArea7, colCheckId)

        ' The formula text is assembled from string-table pieces with length, pole length and
        ' height each divided by 1000. The result follows the same terms: length 3000, pole length
        ' 200 and height 2900 give 3200*2900/1000/1000 = 9.28.
        calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4750) & CTDbl(len / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5312) & CTDbl(poleLen / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15068) & CTDbl(wallHeight / 1000)
        calcResult.result = (len + poleLen) * wallHeight / 1000 / 1000
        calcResult.formula = calcResult.formula & doorWindowFormula
        calcResult.result -= doorWindowArea / 1000 / 1000
        calcResult.formula = calcResult.formula & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15038) & CTDbl(qqDedArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15014) & CTDbl(tjxTotalArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14438) & CTDbl(dedArea7) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15052) & CTDbl(girderEndArea / 1000 / 1000)
        ' dedArea7 is subtracted without the /1000/1000 scaling applied to the QQ, TJX and
        ' girder-end sums.
        calcResult.result -= (qqDedArea + tjxTotalArea + girderEndArea) / 1000 / 1000 + dedArea7
        ' For a non-rectangular face, both formula and result are overwritten. The rectangle,
        ' door/window, QQ, TJX and girder-end terms computed above are discarded in favour of
        ' polygonNQMArea less the sub-area deductions.
        If Not isRect Then
            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4952) & CTDbl(polygonNQMArea) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) & CTDbl(dedArea1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(dedArea2) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4980) & CTDbl(dedArea3) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5016) & CTDbl(dedArea4) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5034) & CTDbl(dedArea5) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5000) & CTDbl(dedArea6) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5054) & CTDbl(dedArea7)
            calcResult.result = polygonNQMArea - dedArea1 - dedArea2 - dedArea3 - dedArea4 - dedArea5 - dedArea6 - dedArea7
        End If
    End Sub

End Class
