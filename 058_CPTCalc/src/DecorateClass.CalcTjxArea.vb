' Computes the decorative-line area for one ceiling molding piece and fills calcResult with both a
' readable formula string and a numeric result, while recording which element ids were checked.
' The rule list decides which parts apply: deducting an intersecting area, adding a pole length,
' and adding the down-hanging strips beside crossing pieces. TJXParam is read as flat records of
' ten items, each holding a nested collection of six-item side entries, and both optional passes
' walk it the same way. When the shape is not rectangular the whole result is replaced by a
' polygon area minus a sub-area from GetWQMSubArea, and in every case the collected ids go to
' GetDedectionsCheckContent last.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CADLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase




#Region "计算天花造型面积"
    ''' <summary>
    ''' Linear inputs are divided by 1000 and products by 1000 twice, turning millimetre values into
    ''' metres and square metres; calcResult is ByRef and is first overwritten, then added to or
    ''' subtracted from by the blocks below in order.
    ''' </summary>
    Private Sub CalcTjxArea(ByVal decSolid As Solid, ByVal face As Autodesk.Revit.DB.Face, ByVal wlist As List(Of Wall), ByVal TJXParam As Collection, ByVal len As Double, ByVal footLineHeight As Double, ByVal polygonTJXArea As Double, ByVal isRect As Boolean,
                            ByVal arrRule As ArrayList, ByVal mlcArea As Double, ByVal mlcFormula As String, ByVal polePartLen As Double,
                            ByVal QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim objInterElem As New decInterElem()
        Dim polePartArea As Double = 0
        Dim isCalMCD = False
        Dim mcdArea As Double = 0
        Dim isCalPole = False
        Dim isCalOutDownHeight = False
        Dim mcdFormula = String.Empty
        Dim calOutDownHeight = False
        ' Ids are keyed by their text, so an id found in both colMCD and colPoleSide is added only
        ' once; Collection.Add with an existing key would throw.
        Dim colCheckIds As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Rule ReadString(4690) switches on the deduction of mlcArea and its formula text, and
            ' hands the class-level colMCD to objInterElem.
            If arrRule.Contains(ReadString(4690)) Then
                isCalMCD = True
                mcdArea = mlcArea
                mcdFormula = mlcFormula
                objInterElem.ColInterMcd = colMCD
                For Each mcdId As Integer In QM3DCheckIdClass.colMCD
                    If Not colCheckIds.Contains(CStr(mcdId)) Then
                        colCheckIds.Add(mcdId, mcdId.ToString())
                    End If
                Next
            End If
            ' This rule sets two flags: calOutDownHeight runs the strip pass below, and
            ' isCalOutDownHeight is passed on to GetWQMSubArea.
            If arrRule.Contains(ReadString(16294)) Then
                calOutDownHeight = True
                isCalOutDownHeight = True
            End If
            ' Rule ReadString(5272) adds polePartLen to the run length; despite its name,
            ' polePartArea holds a length here and is multiplied by the height below.
            If arrRule.Contains(ReadString(5272)) Then
                isCalPole = True
                polePartArea = polePartLen
                For Each mcdId As Integer In QM3DCheckIdClass.colPoleSide
                    If Not colCheckIds.Contains(CStr(mcdId)) Then
                        colCheckIds.Add(mcdId, mcdId.ToString())
                    End If
                Next
            End If
        End If
        ' Each value in the formula text is shown divided by 1000, and mcdFormula stays empty
        ' unless the deduction rule matched.
        calcResult.formula = ReadString(4750) & CTDbl(len / 1000) & ReadString(5312) & CTDbl(polePartArea / 1000) & ReadString(16306) & CTDbl(footLineHeight / 1000) & mcdFormula
        ' Example: len 3000, polePartArea 0, footLineHeight 100 and mcdArea 20000 give
        ' 3000*100/1e6 - 20000/1e6 = 0.3 - 0.02 = 0.28.
        calcResult.result = (len + polePartArea) * footLineHeight / 1000 / 1000 - mcdArea / 1000 / 1000
        If isCalMCD Then
            Dim sbTjxdm = String.Empty
            Dim sbTjxxm = String.Empty
            ' TJXParam is 1-based with ten items per record, so i steps 1, 11, 21 and item i+4 is
            ' that record's side collection; the count must be a multiple of ten for item i+9 to
            ' exist.
            For i As Integer = 1 To TJXParam.Count Step 10
                Dim colTjxSide As Collection = TJXParam(i + 4)
                If colTjxSide.Count >= 1 Then
                    Dim arrXM As Double() = Nothing
                    Dim arrXMArea As Double() = Nothing
                    Dim arrDM As Double() = Nothing
                    Dim arrDMArea As Double() = Nothing
                    ' Each side entry spans six items: j+2 is used as its length, j+4 as its type
                    ' text and j+5 as a width.
                    For j As Integer = 1 To colTjxSide.Count Step 6
                        Dim mcdHalfWidth As Integer = 0
                        '判断跨墙龙骨是否在墙内的情况
                        If BaseGraphy.IsCross(TJXParam(i + 6) + TJXParam(i + 3), CType(TJXParam(i + 6), Integer), colTjxSide(j), colTjxSide(j + 1), mcdHalfWidth) Then
                            ' Two type texts go to the XM arrays and a third to the DM arrays;
                            ' entries of any other type still reach the deduction below but appear
                            ' in neither formula part.
                            If colTjxSide(j + 4) = ReadString(6718) OrElse colTjxSide(j + 4) = ReadString(6724) Then
                                If arrXM Is Nothing Then
                                    ReDim arrXM(0)
                                    ReDim arrXMArea(0)
                                Else
                                    ' Each match grows both arrays of the pair by one slot with
                                    ' ReDim Preserve, so lengths and widths stay index-aligned for
                                    ' ReturnFormula.
                                    ReDim Preserve arrXM(arrXM.Length)
                                    ReDim Preserve arrXMArea(arrXMArea.Length)
                                End If
                                arrXM(arrXM.Length - 1) = CInt(colTjxSide(j + 2))
                                arrXMArea(arrXMArea.Length - 1) = mcdHalfWidth
                            ElseIf colTjxSide(j + 4) = ReadString(6828) Then
                                If arrDM Is Nothing Then
                                    ReDim arrDM(0)
                                    ReDim arrDMArea(0)
                                Else
                                    ReDim Preserve arrDM(arrDM.Length)
                                    ReDim Preserve arrDMArea(arrDMArea.Length)
                                End If
                                arrDM(arrDM.Length - 1) = CInt(colTjxSide(j + 2))
                                arrDMArea(arrDMArea.Length - 1) = mcdHalfWidth
                            End If
                            ' Example: a crossing entry 600 long with mcdHalfWidth 40 removes
                            ' 40/1000*600/1000 = 0.024.
                            calcResult.result -= mcdHalfWidth / 1000 * (colTjxSide(j + 2) / 1000)
                        End If
                    Next
                    sbTjxxm &= ReturnFormula(arrXM, arrXMArea)
                    sbTjxdm &= ReturnFormula(arrDM, arrDMArea)
                End If
            Next
            ' Substring drops the last character of the joined text before the prefix and closing
            ' text are wrapped around it.
            If sbTjxxm.Length > 0 Then
                sbTjxxm = ReadString(5996) & sbTjxxm.Substring(0, sbTjxxm.Length - 1) & ReadString(5344)
            End If
            If sbTjxdm.Length > 0 Then
                sbTjxdm = ReadString(5982) & sbTjxdm.Substring(0, sbTjxdm.Length - 1) & ReadString(5344)
            End If
            calcResult.formula &= sbTjxxm & sbTjxdm
        End If
        If calOutDownHeight Then
            Dim sbTjxdmLeft = String.Empty
            Dim sbTjxdmRight = String.Empty
            Dim sbTjxdmHeight = String.Empty
            ' sbTjxBZX and the other builders are reset at the top of each record, so each record
            ' gets its own formula part.
            Dim sbTjxBZX As String = ReadString(13518)
            Dim strCLOSE = String.Empty
            For i As Integer = 1 To TJXParam.Count Step 10
                sbTjxdmLeft = String.Empty
                sbTjxdmRight = String.Empty
                sbTjxdmHeight = String.Empty
                sbTjxBZX = ReadString(13518)
                strCLOSE = String.Empty
                Dim tjxBackHeight As Double = CDbl(TJXParam(i + 5))
                Dim colTjxSide As Collection = TJXParam(i + 4)
                strCLOSE = strCLOSE + TJXParam(i + 9)
                ' Item i+8 is an area added whole for every record before any side entry is looked
                ' at; item i+9 is text appended as the record's closing part.
                calcResult.result += TJXParam(i + 8) / 1000 / 1000
                ' This loop stops at Count-1 rather than Count, but since j steps by six from 1,
                ' every start it reaches still leaves j+5 inside a full six-item entry.
                For j As Integer = 1 To colTjxSide.Count - 1 Step 6
                    ' intOutDownHeight is a class field cleared for each entry; nothing in this
                    ' method reads it afterwards.
                    intOutDownHeight = 0
                    Dim mcdHalfWidth As Integer = 0
                    Dim tjxMCDWidth = CType(colTjxSide(j + 5), Double)
                    ' The gap is half the difference between the record's back height and the
                    ' entry width, clamped at zero: back height 100 with width 60 gives 20, with
                    ' width 120 gives 0.
                    Dim gap As Double = (tjxBackHeight - tjxMCDWidth) / 2
                    If gap < 0 Then
                        gap = 0
                    End If
                    '判断跨墙龙骨是否在墙内的情况
                    If BaseGraphy.IsCross(TJXParam(i + 6) + TJXParam(i + 3), CType(TJXParam(i + 6), Integer), CType(colTjxSide(j + 1), Integer) + CType(colTjxSide(j + 3), Integer), CType(colTjxSide(j + 1), Integer), mcdHalfWidth) Then
                        ' Entries of these three types contribute no strip.
                        If colTjxSide(j + 4) = ReadString(6840) OrElse colTjxSide(j + 4) = ReadString(6884) OrElse colTjxSide(j + 4) = ReadString(6876) Then
                            Continue For
                        End If
                        If colTjxSide(j + 4) = ReadString(6828) Then
                            '判断跨墙龙骨是否在墙内的情况
                            If TJXParam(i + 6) + TJXParam(i + 3) > CType(colTjxSide(j + 1), Integer) + CType(colTjxSide(j + 3), Integer) Then
                                ' When the record ends past the entry's end, the strip covers the
                                ' length plus both half widths: length 500, half width 30 and gap
                                ' 20 add (500+60)*20/1e6 = 0.0112; otherwise only the two half
                                ' widths count, 60*20/1e6 = 0.0012.
                                sbTjxdmLeft &= ReadString(6744) & Me.CTDbl(colTjxSide(j + 2) / 1000) & ReadString(16322) & CTDbl(mcdHalfWidth / 1000) & ReadString(15150) & CTDbl(gap / 1000) & ReadString(4908)
                                calcResult.result += (colTjxSide(j + 2) + mcdHalfWidth * 2) * gap / 1000 / 1000
                            Else
                                sbTjxdmLeft &= ReadString(16336) & CTDbl(mcdHalfWidth / 1000) & ReadString(15150) & CTDbl(gap / 1000) & ReadString(4908)
                                calcResult.result += mcdHalfWidth * 2 * gap / 1000 / 1000
                            End If
                        ElseIf colTjxSide(j + 4) = ReadString(6718) Then
                            '判断跨墙龙骨是否在墙内的情况
                            If TJXParam(i + 6) + TJXParam(i + 3) > CType(colTjxSide(j + 1), Integer) + CType(colTjxSide(j + 3), Integer) Then
                                ' On this side the length plus one half width is doubled: 500, 30
                                ' and gap 20 add (500+30)*2*20/1e6 = 0.0212.
                                sbTjxdmRight &= ReadString(6744) & CTDbl(colTjxSide(j + 2) / 1000) & ReadString(4908) & CTDbl(mcdHalfWidth / 1000) & ReadString(16348) & CTDbl(gap / 1000) & ReadString(4908)
                                calcResult.result += (colTjxSide(j + 2) + mcdHalfWidth) * 2 * gap / 1000 / 1000
                            Else
                                ' Otherwise this side uses the same length-plus-both-half-widths
                                ' sum as the first branch of the previous type.
                                sbTjxdmRight &= ReadString(6744) & CTDbl(colTjxSide(j + 2) / 1000) & ReadString(16322) & CTDbl(mcdHalfWidth / 1000) & ReadString(15150) & CTDbl(gap / 1000) & ReadString(4908)
                                calcResult.result += (colTjxSide(j + 2) + mcdHalfWidth * 2) * gap / 1000 / 1000
                            End If
                        ElseIf colTjxSide(j + 4) = ReadString(6724) Then
                            ' The area is added once, using the first wall in the list, so an empty
                            ' list adds nothing for this piece type.
                            For Each decHostElem As Wall In wlist
                                Dim wallBottomHeight = 0.0
                                ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(decHostElem.Document, decHostElem, 0, wallBottomHeight)
                                ' colTjxSide(j) is compared with the first wall's absolute bottom
                                ' height; above it, the two formulas of the previous type apply,
                                ' and at or below it, the two formulas of the first type.
                                If colTjxSide(j) > wallBottomHeight Then
                                    '判断跨墙龙骨是否在墙内的情况
                                    If TJXParam(i + 6) + TJXParam(i + 3) > CType(colTjxSide(j + 1), Integer) + CType(colTjxSide(j + 3), Integer) Then
                                        sbTjxdmHeight &= ReadString(6744) & Me.CTDbl(colTjxSide(j + 2) / 1000) & ReadString(4908) & CTDbl(mcdHalfWidth / 1000) & ReadString(16348) & CTDbl(gap / 1000) & ReadString(4908)
                                        calcResult.result += (colTjxSide(j + 2) + mcdHalfWidth) * 2 * gap / 1000 / 1000
                                    Else
                                        sbTjxdmHeight &= ReadString(6744) & CTDbl(colTjxSide(j + 2) / 1000) & ReadString(16322) & CTDbl(mcdHalfWidth / 1000) & ReadString(15150) & CTDbl(gap / 1000) & ReadString(4908)
                                        calcResult.result += (colTjxSide(j + 2) + mcdHalfWidth * 2) * gap / 1000 / 1000
                                    End If
                                Else
                                    '判断跨墙龙骨是否在墙内的情况
                                    If TJXParam(i + 6) + TJXParam(i + 3) > CType(colTjxSide(j + 1), Integer) + CType(colTjxSide(j + 3), Integer) Then
                                        sbTjxdmHeight &= ReadString(6744) & CTDbl(colTjxSide(j + 2) / 1000) & ReadString(16322) & CTDbl(mcdHalfWidth / 1000) & ReadString(15150) & CTDbl(gap / 1000) & ReadString(4908)
                                        calcResult.result += (colTjxSide(j + 2) + mcdHalfWidth * 2) * gap / 1000 / 1000
                                    Else
                                        sbTjxdmHeight &= ReadString(16336) & CTDbl(mcdHalfWidth / 1000) & ReadString(15150) & CTDbl(gap / 1000) & ReadString(4908)
                                        calcResult.result += mcdHalfWidth * 2 * gap / 1000 / 1000
                                    End If
                                End If
                                Exit For
                            Next
                        End If
                    End If
                Next
                ' Each non-empty side part loses its last character and is wrapped with its own
                ' prefix, in the order right, left, height.
                If sbTjxdmRight.Length > 0 Then
                    sbTjxBZX &= ReadString(16370) & sbTjxdmRight.Substring(0, sbTjxdmRight.Length - 1) & ReadString(5344)
                End If
                If sbTjxdmLeft.Length > 0 Then
                    sbTjxBZX &= ReadString(16384) & sbTjxdmLeft.Substring(0, sbTjxdmLeft.Length - 1) & ReadString(5344)
                End If
                If sbTjxdmHeight.Length > 0 Then
                    sbTjxBZX &= ReadString(16398) & sbTjxdmHeight.Substring(0, sbTjxdmHeight.Length - 1) & ReadString(5344)
                End If
                ' The record's part is appended even when all three side parts are empty, so it
                ' always carries at least the starting text and item i+9.
                calcResult.formula &= ReadString(14792) & sbTjxBZX & strCLOSE & ReadString(5344)
            Next
        End If
        ' For non-rectangular shapes the formula and result from every block above are discarded
        ' and replaced, so the rule flags take effect here only through GetWQMSubArea.
        If Not isRect Then
            ' The check list is rebuilt here, so ids gathered from the rule checks above are
            ' dropped and only what GetWQMSubArea records is reported. Both flags passed here follow
            ' the rules above.
            colCheckIds = New Collection
            Dim subArea = GetWQMSubArea(curEle, decSolid, face, CurGraphy, isCalOutDownHeight, isCalPole, objInterElem, colCheckIds, countItem, 0, 0)
            calcResult.formula = ReadString(4952) & CTDbl(polygonTJXArea) & ReadString(4980) & subArea.InterMcdArea
            ' polygonTJXArea is used without the divisions by 1000 applied elsewhere, and the
            ' sub-area's InterMcdArea is subtracted as is.
            calcResult.result = polygonTJXArea - subArea.InterMcdArea
        End If
        ' Runs in every case, after the result is final, with whichever id collection is current.
        GetDedectionsCheckContent(curEle, colCheckIds, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#End Region
End Class
