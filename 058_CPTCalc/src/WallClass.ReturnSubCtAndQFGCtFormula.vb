' Builds the text formulas and numeric volumes of wall cost items, and tests whether horizontal
' members rest on or cross a wall. The three formula builders read box dimensions in millimetres
' and cross volumes in cubic millimetres. They merge boxes of equal size into one "(L*W*H)*n"
' term, subtract the deductions, and add the cubic-metre total into the caller's ByRef result.
' They also zero the entries they consume in the caller's list or arrays, so those objects change
' and nothing is counted twice. The array overload uses a ByRef offset that moves forward after
' each call, so successive calls read consecutive slices of the shared deduction arrays.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADLib
Imports GraphicsMathLib
Imports ComponentLib
Imports ElevationLib
Imports System.Math


Partial Public Class WallClass
    Inherits BaoWenDecorateBase
#Region "腰线 梁下侧 板下侧 高差"
#End Region
#Region "墙面造价"


    ''' <summary>
    ''' Returns a "+"-joined volume formula for ctParams and adds the same volume, in cubic metres,
    ''' to result. Boxes without any cross volume are grouped by size. Boxes with cross volumes are
    ''' written one by one as "L*W*H-cross-pole-mcd" and placed after all grouped terms.
    ''' </summary>
    Private Function ReturnSubCtFormula(ctParams As List(Of QFGParam), ByRef result As Double) As String
        ' An empty or missing list gives an empty formula and leaves result unchanged.
        If ctParams Is Nothing OrElse ctParams.Count = 0 Then Return ""
        Dim sPreFormula As String = ""
        If sPreFormula Is Nothing Then Return ""
        Dim sAdd As String = ""
        ' cnt counts the current box plus every later duplicate found for it, and it is reset
        ' after each outer item.
        Dim cnt As Integer = 1
        For tmpIndex As Integer = 0 To ctParams.Count - 1
            ' Only boxes with all three cross volumes at zero can head a group or join one.
            If ctParams(tmpIndex).CrossVol = 0 AndAlso ctParams(tmpIndex).PoleCrossVol = 0 AndAlso ctParams(tmpIndex).MCDCrossVol = 0 Then
                Dim tmplen As Integer = ctParams(tmpIndex).Lenght
                Dim tmpwid As Integer = ctParams(tmpIndex).Width
                Dim tmphei As Integer = ctParams(tmpIndex).Height
                For k = tmpIndex + 1 To ctParams.Count - 1
                    ' This checks the outer item, not k. Once the outer item has been consumed
                    ' earlier, its dimensions are zero and every inner step is skipped, so a
                    ' consumed item adds nothing.
                    If ctParams(tmpIndex).Lenght = 0 OrElse ctParams(tmpIndex).Width = 0 OrElse ctParams(tmpIndex).Height = 0 Then Continue For
                    If ctParams(k).CrossVol = 0 AndAlso ctParams(k).PoleCrossVol = 0 AndAlso ctParams(k).MCDCrossVol = 0 Then
                        ' The dimensions are Integers, so a difference under 1 means exact
                        ' equality.
                        If Math.Abs(tmplen - ctParams(k).Lenght) < 1 AndAlso Math.Abs(tmpwid - ctParams(k).Width) < 1 AndAlso Math.Abs(tmphei - ctParams(k).Height) < 1 Then
                            cnt += 1
                            ' Zeroing the duplicate makes its own later outer pass skip it. Its
                            ' count is already held in cnt.
                            ctParams(k).Lenght = 0
                            ctParams(k).Width = 0
                            ctParams(k).Height = 0
                        End If
                    Else
                        ' A later box that carries cross volumes is emitted here, during the inner
                        ' scan of a pure box, and then zeroed so the outer loop skips it.
                        If ctParams(k).Lenght <> 0 AndAlso ctParams(k).Width <> 0 AndAlso ctParams(k).Height <> 0 Then
                            sAdd &= CTDbl(ctParams(k).Lenght / 1000) & "*" & CTDbl(ctParams(k).Width / 1000) & "*" & CTDbl(ctParams(k).Height / 1000) & "-" & CTDbl(System.Math.Round(ctParams(k).CrossVol / 1000 / 1000 / 1000, 5), 5) & "-" & CTDbl(System.Math.Round(ctParams(k).PoleCrossVol / 1000 / 1000 / 1000, 5), 5) & "-" & CTDbl(System.Math.Round(ctParams(k).MCDCrossVol / 1000 / 1000 / 1000, 5), 5) & "+"
                            ' Multiplying the raw millimetre dimensions gives cubic millimetres;
                            ' the cross volumes are subtracted and the whole is divided by 1e9 to
                            ' get cubic metres.
                            result += (ctParams(k).Lenght * ctParams(k).Width * ctParams(k).Height - ctParams(k).CrossVol - ctParams(k).PoleCrossVol - ctParams(k).MCDCrossVol) / 1000 / 1000 / 1000
                            ctParams(k).Lenght = 0
                            ctParams(k).Width = 0
                            ctParams(k).Height = 0
                            ' Only the dimensions and CrossVol are cleared. That is enough,
                            ' because the outer Else branch needs nonzero dimensions to emit
                            ' again.
                            ctParams(k).CrossVol = 0
                        End If
                    End If
                Next
                ' Example: boxes A and B are both 2000x200x3000 and have no cross volume, so cnt
                ' is 2. The result gets 2*0.2*3*2 = 2.4, and the formula gets "(2*0.2*3)*2+" with
                ' numbers as CTDbl renders them.
                If cnt = 1 Then
                    If tmplen <> 0 Then
                        sPreFormula &= (CTDbl(tmplen / 1000) & "*" & CTDbl(tmpwid / 1000) & "*" & CTDbl(tmphei / 1000) & "+")
                        result += tmplen / 1000 * tmpwid / 1000 * tmphei / 1000
                    End If
                Else
                    If tmplen <> 0 Then
                        sPreFormula &= "(" & CTDbl(tmplen / 1000) & "*" & CTDbl(tmpwid / 1000) & "*" & CTDbl(tmphei / 1000) & ")*" & cnt & "+"
                        result += tmplen / 1000 * tmpwid / 1000 * tmphei / 1000 * cnt
                    End If
                End If
                ' The reset keeps the next group from inheriting this count.
                cnt = 1
            Else
                ' Here the outer item itself has cross volumes. It is emitted once with all six
                ' fields zeroed, unless an earlier inner scan has already emitted it.
                If ctParams(tmpIndex).Lenght <> 0 AndAlso ctParams(tmpIndex).Width <> 0 AndAlso ctParams(tmpIndex).Height <> 0 Then
                    sAdd &= CTDbl(ctParams(tmpIndex).Lenght / 1000) & "*" & CTDbl(ctParams(tmpIndex).Width / 1000) & "*" & CTDbl(ctParams(tmpIndex).Height / 1000) & "-" & CTDbl(System.Math.Round(ctParams(tmpIndex).CrossVol / 1000 / 1000 / 1000, 5), 5) & "-" & CTDbl(System.Math.Round(ctParams(tmpIndex).PoleCrossVol / 1000 / 1000 / 1000, 5), 5) & "-" & CTDbl(System.Math.Round(ctParams(tmpIndex).MCDCrossVol / 1000 / 1000 / 1000, 5), 5) & "+"
                    result += ctParams(tmpIndex).Lenght / 1000 * ctParams(tmpIndex).Width / 1000 * ctParams(tmpIndex).Height / 1000 - ctParams(tmpIndex).CrossVol / 1000 / 1000 / 1000 - ctParams(tmpIndex).PoleCrossVol / 1000 / 1000 / 1000 - ctParams(tmpIndex).MCDCrossVol / 1000 / 1000 / 1000
                    ctParams(tmpIndex).Lenght = 0
                    ctParams(tmpIndex).Width = 0
                    ctParams(tmpIndex).Height = 0
                    ctParams(tmpIndex).CrossVol = 0
                    ctParams(tmpIndex).PoleCrossVol = 0
                    ctParams(tmpIndex).MCDCrossVol = 0
                End If
            End If
        Next
        ' The terms with deductions always follow the grouped terms. Continuing the example with C
        ' = 1000x200x3000 and a CrossVol of 1e8 mm³, the formula ends
        ' "(2*0.2*3)*2+1*0.2*3-0.1-0-0" and the result totals 2.9.
        If Not sAdd Is Nothing AndAlso sAdd.Length > 0 Then
            sPreFormula &= sAdd.Substring(0, sAdd.Length - 1)
        End If
        ' The grouped terms each end with "+", so a formula without deduction terms would
        ' otherwise end with a dangling operator.
        If Not sPreFormula Is Nothing AndAlso sPreFormula.Length > 0 Then
            If sPreFormula.Substring(sPreFormula.Length - 1) = "+" Then
                sPreFormula = sPreFormula.Substring(0, sPreFormula.Length - 1)
            End If
        End If
        Return sPreFormula
    End Function
    ''' <summary>
    ''' 返回墙上门垛或窗垛造价
    ''' </summary>
    ''' <param name="qfgLens">门垛或窗垛长计算式</param>
    ''' <param name="qfgWidths">门垛或窗垛宽计算式</param>
    ''' <param name="qfgHeights">门垛或窗垛高计算式</param>
    Private Function ReturnSubQFGCtFormula(qfgLens As Integer(), qfgWidths As Integer(), qfgHeights As Integer(), qlSubVol As Double(), flSubVol As Double(), glSubVol As Double(), ctSubVol As Double(), griderSubVol As Double(), ByRef result As Double, ByRef offset As Integer) As String
        ' Dimensions come as parallel arrays. The deduction arrays are read at tmpIndex + offset,
        ' so they must hold at least offset + qfgLens.Length entries.
        If qfgLens Is Nothing OrElse qfgLens.Length = 0 Then Return ""
        Dim sPreFormula As String = ""
        If sPreFormula Is Nothing Then Return ""
        Dim sAdd As String = ""
        Dim cnt As Integer = 1
        For tmpIndex As Integer = 0 To qfgLens.Length - 1
            Dim tmpLen As Integer = qfgLens(tmpIndex)
            Dim tmpWid As Integer = qfgWidths(tmpIndex)
            Dim tmpHei As Integer = qfgHeights(tmpIndex)
            ' Entries that are all zero were either consumed as duplicates earlier or are empty.
            If tmpLen = 0 AndAlso tmpWid = 0 AndAlso tmpHei = 0 Then Continue For
            ' The group starts with this entry's own deductions. The deductions of matching later
            ' entries are summed in below.
            Dim subQlCrossVol As Double = qlSubVol(tmpIndex + offset)
            Dim subFlCrossVol As Double = flSubVol(tmpIndex + offset)
            Dim subGlCrossVol As Double = glSubVol(tmpIndex + offset)
            Dim subCtCrossVol As Double = ctSubVol(tmpIndex + offset)
            Dim subGriderCrossVol = griderSubVol(tmpIndex + offset)
            For k = tmpIndex + 1 To qfgLens.Length - 1
                ' Matching compares only the three dimensions. Entries with different deductions
                ' still merge, and their deductions are added together.
                If Math.Abs(tmpLen - qfgLens(k)) < 1 AndAlso Math.Abs(tmpWid - qfgWidths(k)) < 1 AndAlso Math.Abs(tmpHei - qfgHeights(k)) < 1 Then
                    cnt += 1
                    qfgLens(k) = 0
                    qfgWidths(k) = 0
                    qfgHeights(k) = 0
                    subQlCrossVol += qlSubVol(k + offset)
                    subFlCrossVol += flSubVol(k + offset)
                    subGlCrossVol += glSubVol(k + offset)
                    subCtCrossVol += ctSubVol(k + offset)
                    subGriderCrossVol += griderSubVol(k + offset)
                    ' The deductions moved into the group are cleared in the caller's arrays, so a
                    ' later call over the same slice cannot subtract them twice.
                    qlSubVol(k + offset) = 0
                    flSubVol(k + offset) = 0
                    glSubVol(k + offset) = 0
                    ctSubVol(k + offset) = 0
                    griderSubVol(k + offset) = 0
                End If
            Next
            If cnt = 1 Then
                ' A term is written only when the length is nonzero. An entry with zero length but
                ' other nonzero dimensions is still scanned and can absorb matches, yet it writes
                ' nothing.
                If tmpLen <> 0 Then
                    ' The formula shows each deduction rounded to five decimals of a cubic metre,
                    ' but result subtracts the unrounded values. The text can therefore differ
                    ' slightly from the total.
                    sPreFormula &= (CTDbl(tmpLen / 1000) & "*" & CTDbl(tmpWid / 1000) & "*" & CTDbl(tmpHei / 1000) & "-" & CTDbl(Math.Round(subGriderCrossVol / 1000 / 1000 / 1000, 5), 5) & "-" & CTDbl(Math.Round(subQlCrossVol / 1000 / 1000 / 1000, 5), 5) & "-" & CTDbl(Math.Round(subFlCrossVol / 1000 / 1000 / 1000, 5), 5) & "-" & CTDbl(Math.Round(subGlCrossVol / 1000 / 1000 / 1000, 5), 5) & "-" & CTDbl(Math.Round(subCtCrossVol / 1000 / 1000 / 1000, 5), 5) & "+")
                    result += (tmpLen / 1000 * tmpWid / 1000 * tmpHei / 1000 - subGriderCrossVol / 1000 / 1000 / 1000 - subQlCrossVol / 1000 / 1000 / 1000 - subFlCrossVol / 1000 / 1000 / 1000 - subGlCrossVol / 1000 / 1000 / 1000 - subCtCrossVol / 1000 / 1000 / 1000)
                End If
            Else
                If tmpLen <> 0 Then
                    sPreFormula &= "(" & CTDbl(tmpLen / 1000) & "*" & CTDbl(tmpWid / 1000) & "*" & CTDbl(tmpHei / 1000) & ")*" & cnt & "-" & CTDbl(Math.Round(subGriderCrossVol / 1000 / 1000 / 1000, 5), 5) & "-" & CTDbl(Math.Round(subQlCrossVol / 1000 / 1000 / 1000, 5), 5) & "-" & CTDbl(Math.Round(subFlCrossVol / 1000 / 1000 / 1000, 5), 5) & "-" & CTDbl(Math.Round(subGlCrossVol / 1000 / 1000 / 1000, 5), 5) & "-" & CTDbl(Math.Round(subCtCrossVol / 1000 / 1000 / 1000, 5), 5) & "+"
                    ' The box volume is multiplied by cnt, while each deduction is subtracted once
                    ' as a sum over the whole group.
                    result += (tmpLen / 1000 * tmpWid / 1000 * tmpHei / 1000 * cnt - subGriderCrossVol / 1000 / 1000 / 1000 - subQlCrossVol / 1000 / 1000 / 1000 - subFlCrossVol / 1000 / 1000 / 1000 - subGlCrossVol / 1000 / 1000 / 1000 - subCtCrossVol / 1000 / 1000 / 1000)
                End If
            End If
            cnt = 1
        Next
        If Not sAdd Is Nothing AndAlso sAdd.Length > 0 Then
            sPreFormula &= sAdd.Substring(0, sAdd.Length - 1)
        End If
        If Not sPreFormula Is Nothing AndAlso sPreFormula.Length > 0 Then
            If sPreFormula.Substring(sPreFormula.Length - 1) = "+" Then
                sPreFormula = sPreFormula.Substring(0, sPreFormula.Length - 1)
            End If
        End If
        ' The offset moves forward by the full array length, including entries that were skipped.
        ' Example: after calls with arrays of length 3 and then 2, the third call starts reading
        ' the deduction arrays at index 5.
        offset += qfgLens.Length
        Return sPreFormula
    End Function
    ''' <summary>
    ''' 返回墙上门垛或窗垛造价
    ''' </summary>
    ''' <param name="qfgParams">门垛或窗垛实体集合</param>
    Private Function ReturnSubQFGCtFormula(qfgParams As List(Of QFGParam), ByRef result As Double) As String
        ' This list overload works like the array version, but it takes seven deductions from each
        ' QFGParam and clears them on the merged items.
        If qfgParams Is Nothing OrElse qfgParams.Count = 0 Then Return ""
        Dim sPreFormula As String = ""
        If sPreFormula Is Nothing Then Return ""
        Dim sAdd As String = ""
        Dim cnt As Integer = 1
        For tmpIndex As Integer = 0 To qfgParams.Count - 1
            Dim tmpLen As Integer = qfgParams(tmpIndex).Lenght
            Dim tmpWid As Integer = qfgParams(tmpIndex).Width
            Dim tmpHei As Integer = qfgParams(tmpIndex).Height
            ' Items whose three dimensions are all zero have been consumed by an earlier group, or
            ' have none.
            If tmpLen = 0 AndAlso tmpWid = 0 AndAlso tmpHei = 0 Then Continue For
            Dim subQlCrossVol As Double = qfgParams(tmpIndex).QLCrossVol
            Dim subFlCrossVol As Double = qfgParams(tmpIndex).FLCrossVol
            Dim subGlCrossVol As Double = qfgParams(tmpIndex).GLCrossVol
            Dim subGriderCrossVol = qfgParams(tmpIndex).GriderCrossVol
            Dim subQwCrossVol = qfgParams(tmpIndex).QWallCrossVol
            Dim subPoleCrossVol As Double = qfgParams(tmpIndex).PoleCrossVol
            Dim subMCDCrossVol = qfgParams(tmpIndex).MCDCrossVol
            For k = tmpIndex + 1 To qfgParams.Count - 1
                ' The tolerance again means exact equality on the integer dimensions.
                If Math.Abs(tmpLen - qfgParams(k).Lenght) < 1 AndAlso Math.Abs(tmpWid - qfgParams(k).Width) < 1 AndAlso Math.Abs(tmpHei - qfgParams(k).Height) < 1 Then
                    cnt += 1
                    qfgParams(k).Lenght = 0
                    qfgParams(k).Width = 0
                    qfgParams(k).Height = 0
                    subQlCrossVol += qfgParams(k).QLCrossVol
                    subFlCrossVol += qfgParams(k).FLCrossVol
                    subGlCrossVol += qfgParams(k).GLCrossVol
                    subGriderCrossVol += qfgParams(k).GriderCrossVol
                    subQwCrossVol += qfgParams(k).QWallCrossVol
                    subPoleCrossVol += qfgParams(k).PoleCrossVol
                    subMCDCrossVol += qfgParams(k).MCDCrossVol
                    ' All seven deductions of the absorbed item are cleared, together with its
                    ' dimensions.
                    qfgParams(k).QLCrossVol = 0
                    qfgParams(k).QWallCrossVol = 0
                    qfgParams(k).FLCrossVol = 0
                    qfgParams(k).GLCrossVol = 0
                    qfgParams(k).GriderCrossVol = 0
                    qfgParams(k).PoleCrossVol = 0
                    qfgParams(k).MCDCrossVol = 0
                End If
            Next
            If cnt = 1 Then
                If tmpLen <> 0 Then
                    ' The net volume is the box volume minus the pole, wall, MCD, Grider, QL, FL
                    ' and GL deductions, each converted from mm³ to m³. The formula writes them in
                    ' that same order.
                    Dim tmpVol As Double = tmpLen / 1000 * tmpWid / 1000 * tmpHei / 1000 - subPoleCrossVol / 1000 / 1000 / 1000 - subQwCrossVol / 1000 / 1000 / 1000 - subMCDCrossVol / 1000 / 1000 / 1000 - subGriderCrossVol / 1000 / 1000 / 1000 - subQlCrossVol / 1000 / 1000 / 1000 - subFlCrossVol / 1000 / 1000 / 1000 - subGlCrossVol / 1000 / 1000 / 1000
                    ' Terms whose deductions use up the box, leaving 1e-6 m³ or less, are left out
                    ' of both the formula and result.
                    If tmpVol > 0.000001 Then
                        sPreFormula &= (CTDbl(tmpLen / 1000) & "*" & CTDbl(tmpWid / 1000) & "*" & CTDbl(tmpHei / 1000) & "-" & CTDbl(subPoleCrossVol / 1000 / 1000 / 1000, 5) & "-" & CTDbl(subQwCrossVol / 1000 / 1000 / 1000, 5) & "-" & CTDbl(subMCDCrossVol / 1000 / 1000 / 1000, 5) & "-" & CTDbl(subGriderCrossVol / 1000 / 1000 / 1000, 5) & "-" & CTDbl(subQlCrossVol / 1000 / 1000 / 1000, 5) & "-" & CTDbl(subFlCrossVol / 1000 / 1000 / 1000, 5) & "-" & CTDbl(subGlCrossVol / 1000 / 1000 / 1000, 5) & "+")
                        result += tmpVol
                    End If
                End If
            Else
                If tmpLen <> 0 Then
                    ' For a group, the box is counted cnt times and each summed deduction once.
                    ' For example, two 1000x1000x1000 boxes with 0.3 m³ of summed Grider deduction
                    ' give 1.7.
                    Dim tmpVol As Double = tmpLen / 1000 * tmpWid / 1000 * tmpHei / 1000 * cnt - subQwCrossVol / 1000 / 1000 / 1000 - subPoleCrossVol / 1000 / 1000 / 1000 - subMCDCrossVol / 1000 / 1000 / 1000 - subGriderCrossVol / 1000 / 1000 / 1000 - subQlCrossVol / 1000 / 1000 / 1000 - subFlCrossVol / 1000 / 1000 / 1000 - subGlCrossVol / 1000 / 1000 / 1000
                    If tmpVol > 0.000001 Then
                        sPreFormula &= "(" & CTDbl(tmpLen / 1000) & "*" & CTDbl(tmpWid / 1000) & "*" & CTDbl(tmpHei / 1000) & ")*" & cnt & "-" & CTDbl(subPoleCrossVol / 1000 / 1000 / 1000, 5) & "-" & CTDbl(subQwCrossVol / 1000 / 1000 / 1000, 5) & "-" & CTDbl(subMCDCrossVol / 1000 / 1000 / 1000, 5) & "-" & CTDbl(subGriderCrossVol / 1000 / 1000 / 1000, 5) & "-" & CTDbl(subQlCrossVol / 1000 / 1000 / 1000, 5) & "-" & CTDbl(subFlCrossVol / 1000 / 1000 / 1000, 5) & "-" & CTDbl(subGlCrossVol / 1000 / 1000 / 1000, 5) & "+"
                        result += tmpVol
                    End If

                End If
            End If
            cnt = 1
        Next
        If Not sAdd Is Nothing AndAlso sAdd.Length > 0 Then
            sPreFormula &= sAdd.Substring(0, sAdd.Length - 1)
        End If
        If Not sPreFormula Is Nothing AndAlso sPreFormula.Length > 0 Then
            If sPreFormula.Substring(sPreFormula.Length - 1) = "+" Then
                sPreFormula = sPreFormula.Substring(0, sPreFormula.Length - 1)
            End If
        End If
        Return sPreFormula
    End Function
    ''' <summary>
    ''' Prefixes "=" and drops the last character, which the caller is expected to leave as a
    ''' trailing operator. Example: "a+b+" becomes "=a+b", and Nothing or an empty string gives "".
    ''' </summary>
    Private Function SimplifyFormula(formula As String) As String
        If formula Is Nothing OrElse formula.Length = 0 Then Return ""
        Return "=" & formula.Substring(0, formula.Length - 1) & ""
    End Function
#End Region
#Region "墙上有横向楼板或者梁等横向构件"
    ''' <summary>
    ''' Returns True as soon as one crossing girder, or one board of class "ATBoard", sits at the
    ''' wall's height band and overlaps the wall's base outline in plan. Otherwise it returns False.
    ''' </summary>
    Private Function WallUpHaveLB1(colCrossGirder As Collection, colCrossFloor As Collection, wallLineGraphy As GraphicsBlock, poleObjs As GraphicsBlock()) As Boolean
        ' The wall's base outline is computed once and reused for every overlap test below.
        Dim wallBottomObj As GraphicsBlock = BaseGraphy.GetWallGraphy(curEle)
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each objGirder As Element In colCrossGirder
                Dim girderLineGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, objGirder)
                If Not girderLineGraphy Is Nothing Then
                    Dim updowHeight As Integer = 0
                    Dim logDownHeight As Integer = 0
                    ' This call fills the two height values for the girder.
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, objGirder, logDownHeight, updowHeight)
                    ' The girder passes if its height range crosses the wall's downHeight to
                    ' upheight range, or if its lower value equals the wall's top, meaning it
                    ' rests on the wall.
                    If BaseGraphy.IsCross(Me.upheight, Me.downHeight, updowHeight, logDownHeight, 0) OrElse Math.Abs(logDownHeight - Me.upheight) < 1 Then
                        ' Only girders parallel to the wall line are tested for overlap.
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(girderLineGraphy, wallLineGraphy) Then
                            ' The girder's footprint must overlap the wall's base outline for it
                            ' to count as lying on the wall.
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(BaseGraphy.ConstructGirderAreaObj(objGirder), wallBottomObj) Then Return True
                        End If
                    End If
                End If
            Next
        End If
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each objFloor As Element In colCrossFloor
                ' Only floors whose class name, looked up in "MC_ROOMS", is "ATBoard" are
                ' considered.
                If ElevationLib.MemoryProperDataClass.GetComponentClassName(objFloor, m_doc, "MC_ROOMS") = "ATBoard" Then
                    Dim boardUpHeight As Integer = 0
                    Dim boardDownHeight As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, objFloor, boardUpHeight, boardDownHeight)
                    ' This is the same height test as for girders: the ranges cross, or the
                    ' board's bottom equals the wall's top.
                    If BaseGraphy.IsCross(Me.upheight, Me.downHeight, boardUpHeight, boardDownHeight, 0) OrElse Math.Abs(boardDownHeight - Me.upheight) < 1 Then
                        ' A board without a bottom outline cannot be tested, so it is skipped and
                        ' the scan moves on.
                        Dim tmpGraphy As GraphicsBlock = GetBoardBottomAreaObj(objFloor)
                        If tmpGraphy Is Nothing Then
                            Continue For
                        Else
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(tmpGraphy, wallBottomObj) Then Return True
                        End If
                    End If
                End If
            Next
        End If
        ' No girder or board passed the height, direction and overlap tests.
        Return False
    End Function
#End Region
End Class
