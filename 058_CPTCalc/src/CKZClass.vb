' Computes, for one Revit element, a list of quantity results, one per item name configured for
' the current type. Each result carries formula text and a number in metres, built from the
' element's solids, its pocket sizes and a depth property, less the volume of intersecting
' elements where the rules call for it. Calc is the entry point: it resets colZJ, fills it with
' intersecting elements of selected classes in GetAllCKZInterElems, then runs CalcCKZ, which reads
' colZJ for its deductions. CalcCKZ fills two keyed collections, one of quantities and one of
' remarks, and passes both to the inherited result methods when isQDDERule is set.
Imports System.Windows.Forms.TreeListView.TreeListView
Imports Autodesk.Revit.DB
Imports CptLib
Imports Autodesk.Revit.UI
Imports RevitLib
''' <summary>
''' The members not declared here (curEle, curValue, colZJ, colSlabEdge, IsUserDefineRule,
''' isQDDERule and the helper methods) carry the element being measured and the rule switches; this
''' class supplies only the calculation for one kind of element.
''' </summary>
Public Class CKZClass
    Inherits BasicClass
    Public Shared MFno As Integer = 931
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The order matters: colZJ is replaced with an empty Collection before GetAllCKZInterElems
    ''' appends to it, so elements from an earlier call are not deducted again, and CalcCKZ must run
    ''' last because its deductions filter colZJ.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)
        colZJ = New Collection
        GetAllCKZInterElems(curEle.Document, curEle)
        CalcCKZ()
    End Sub
    ''' <summary>
    ''' Builds one quantity entry in resDic and one remark entry in resRemarkDic per item name,
    ''' keyed by that name. Every Case below adds exactly one entry to each collection, which
    ''' matters because Collection.Add throws on a repeated key. Sizes read from the element are
    ''' divided by 1000 to give metres, areas by 1000 twice and volumes by 1000 three times.
    ''' </summary>
    Private Sub CalcCKZ()
        '构件的实体
        Dim ecSolid() As Solid = CalcGeometry3D.GetSolids(Me.curEle, False, Autodesk.Revit.DB.ViewDetailLevel.Fine)
        '构件的体积
        Dim eleVolume As Double = 0
        If ecSolid IsNot Nothing AndAlso ecSolid.Length > 0 Then
            For Each sd As Solid In ecSolid
                ' Solid.Volume is in Revit's internal cubic feet, and multiplying by 304.8 three
                ' times gives cubic millimetres. For example, 1 ft³ becomes about 28,316,847 mm³,
                ' which the later /1000/1000/1000 turns into about 0.0283 m³. With no solids,
                ' eleVolume stays 0.
                eleVolume += sd.Volume * 304.8 * 304.8 * 304.8
            Next
        End If

        Dim TDvolumeAll As Double = 0
        Dim TD_1_2_Volume As Double = 0
        Dim colSkipTDSolid As Collection = Nothing
        Dim colInbetweenTDSolid As Collection = Nothing
        ' The four output variables start as 0 or Nothing and are read afterwards as results of
        ' GetHBAndZSVol. TD_1_2_Volume and TDvolumeAll feed the FJ and MJ branches, and the counts
        ' of the two collections decide whether those branches use them.
        GetHBAndZSVol(ecSolid, TD_1_2_Volume, TDvolumeAll, colSkipTDSolid, colInbetweenTDSolid)


        Dim TDlength As Double = 0
        Dim tdHeight As Double = 0
        Dim TDthick As Double = 0
        ' TDthick becomes the depth factor in most TD, FJ and SD formulas, and it also appears in
        ' the characteristic text.
        GetYZZLength(curEle, TDlength, tdHeight, TDthick)
        '获取预制梁窝的尺寸
        Dim YZL_THick As Double = 0
        Dim YZL_Length As Double = 0
        Dim YZL_Width As Double = 0
        Dim YZL_WorpArea As Double = 0
        ' When YZL_THick is non-zero and YZL_Length is positive, the formulas below use thickness
        ' times length. Otherwise they fall back to YZL_WorpArea, so a pocket without usable sizes
        ' still gets a quantity from its area.
        GetYZZWidthLengthArea(curEle, YZL_THick, YZL_Length, YZL_Width, YZL_WorpArea)
        '获取梯段的类别和位置等信息
        Dim _R_Begin As Integer = -1, _R_End As Integer = -1
        Dim _FamType As String = String.Empty, _FamName = ""
        ' _R_Begin and _R_End stay -1 unless GetTQD sets them. They, _isWSD and _FamName are only
        ' passed on to the characteristic and remark helpers.
        GetTQD(curEle, cptClassName.CPT_CKZ_NAME, _R_Begin, _R_End, _FamType, _FamName)
        '判断是否墙身段
        Dim _isWSD As Boolean = IsMs(_FamType)
        ' Each string in this collection is one item name, and each is handled by exactly one Case
        ' of the Select below.
        Dim dCptClassNames As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim resDic As New Collection
        Dim resRemarkDic As New Collection
        ' The same CurType value is used as the classification key when GetUserDefineRule looks up
        ' deduction rules per item.
        Dim _classfyName As String = ElevationLib.MemoryProperDataClass.CurType
        Dim className As String = String.Empty '输出的构件名称
        Dim charcteristic As String = ""
        ' The characteristic text is built once and shared by every result of this element, and
        ' the order of these calls sets the order in the text. The width is doubled before
        ' conversion, so YZL_Width 100 becomes 0.2.
        AddCharacteristic(curEle, charcteristic)
        AddCharacteristic(cptSysPath.SysPath.KJSS, CTDbl(TDthick / 1000), charcteristic)
        AddCharacteristic(cptSysPath.SysPath.KJKD, CTDbl(YZL_Width * 2 / 1000), charcteristic)
        AddTQDCharacteristic(_R_Begin, _R_End, _isWSD, _FamName, charcteristic)
        AddAnnotation(curEle, charcteristic)
        For Each itemName As String In dCptClassNames
            ' result and result_VolZero start identical. In TD, FJ and SD, result takes the
            ' Uncertain-rule deduction and the Mz extra values and goes to resRemarkDic, while
            ' result_VolZero takes the Often-rule deduction and the Td extra values and goes to
            ' resDic.
            Dim result As New CalcResult With {.characteristic = charcteristic,
                                               .remark = GetRemark(Me.curEle, Me.curValue.cptClass, itemName)}
            Dim result_VolZero As New CalcResult With {.characteristic = charcteristic,
                                                       .remark = GetRemark(Me.curEle, Me.curValue.cptClass, itemName)}

            Select Case itemName
                Case cptSysPath.SysPath.YZL
                    ' The depth comes from the element's CKzd property as text and is scaled by
                    ' 1000 so it divides back like the other sizes: "0.15" becomes 150, then 0.15
                    ' in the formula. A non-numeric or empty value leaves the depth at 0, making
                    ' the result 0.
                    Dim Yzlcount As String = RevitDBOClass.GetProperValue(Me.curEle, PubModule.m_doc, cptSysPath.SysPath.CKzd)
                    Dim ckzd As Double = 0
                    If IsNumeric(Yzlcount) Then ckzd = CDbl(Yzlcount) * 1000
                    If YZL_THick <> 0 AndAlso YZL_Length > 0 Then
                        result.formula = cptSysPath.SysPath.KJKD & CTDbl(YZL_THick / 1000) & cptSysPath.SysPath.KJCD & CTDbl(YZL_Length / 1000) & cptSysPath.SysPath.KZD & CTDbl(ckzd / 1000) & cptSysPath.SysPath.EndStr
                        ' For example, YZL_THick 200, YZL_Length 300 and depth 0.15 give 0.2 × 0.3
                        ' × 0.15 = 0.009.
                        result.result = YZL_THick / 1000 * YZL_Length / 1000 * (ckzd / 1000)
                    Else
                        result.formula = cptSysPath.SysPath.WORPAREA & CTDbl(YZL_WorpArea / 1000 / 1000) & cptSysPath.SysPath.KZD & CTDbl(ckzd / 1000) & cptSysPath.SysPath.EndStr
                        result.result = YZL_WorpArea / 1000 / 1000 * (ckzd / 1000)
                    End If
                    resDic.Add(result, itemName)
                    resRemarkDic.Add(result, itemName)
                    ' The same result object is stored in both collections, so this item has
                    ' identical quantity and remark entries.
                    Continue For
                Case cptSysPath.SysPath.TD
                    AddTQDRemark(_R_Begin, _R_End, _isWSD, _FamName, result, result_VolZero)
                    Dim resDic_Mz As New Collection
                    Dim resDic_TD As New Collection
                    Dim MzVolume As Double = 0
                    Dim colMzVolume As Collection = Nothing
                    Dim TdVolume As Double = 0
                    Dim colTdVolume As Collection = Nothing

                    ' colTdVolume and colMzVolume come back as flat lists of pairs: each odd
                    ' position holds a number, and the even position after it holds the key that
                    ' number's result is stored under. They are read at the end of this Case even
                    ' when IsUserDefineRule is False.
                    GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, itemName, cPropertyName.addStrName, colTdVolume, colMzVolume)
                    ' The solids are fetched again and unioned so deductions are measured against
                    ' one solid. unionSolid stays Nothing when the element has no solids.
                    Dim ecSolid_Cal() As Solid = CalcGeometry3D.GetSolids(Me.curEle, False, Autodesk.Revit.DB.ViewDetailLevel.Fine)
                    Dim unionSolid As Solid = Nothing
                    If ecSolid_Cal IsNot Nothing AndAlso ecSolid_Cal.Length > 0 Then
                        unionSolid = Intersect.GetUnionSolid(ecSolid_Cal)
                    End If

                    Dim allSubtract As Solid = unionSolid
                    Dim col As New Collection
                    Dim colFinal As New Collection
                    '获取对应构建的扣减规则
                    Dim lsRules_Often As ArrayList = Nothing
                    Dim lsRules_Uncertain As ArrayList = Nothing
                    ' Checking each rule list for SDYMW decides whether intersecting elements from
                    ' colZJ are deducted under that rule set. When a list lacks it, its removal
                    ' collection stays empty.
                    GetUserDefineRule(_classfyName, itemName, lsRules_Often, lsRules_Uncertain)
                    Dim removeItems_Often As New Collection
                    Dim removeItems_Uncertain As New Collection
                    If lsRules_Often.Contains(cptSysPath.SysPath.SDYMW) Then
                        '扣除相交的水电预埋物
                        removeItems_Often = FilterIntersectElement(Me.curEle, colZJ, True)
                    End If
                    If lsRules_Uncertain.Contains(cptSysPath.SysPath.SDYMW) Then
                        '扣除相交的水电预埋物
                        removeItems_Uncertain = FilterIntersectElement(Me.curEle, colZJ, True)
                    End If
                    '体积等于起始计算体积减去扣除体积
                    Dim eleVol_Often As Double = GetIntersectVolume(removeItems_Often, allSubtract, col, colFinal, False) / 1000 / 1000 / 1000
                    ' allSubtract is reset so the Uncertain deduction starts from the same union
                    ' solid as the Often one. col and colFinal are not reset between the two
                    ' calls.
                    allSubtract = unionSolid
                    Dim eleVol_Uncertain As Double = GetIntersectVolume(removeItems_Uncertain, allSubtract, col, colFinal, False) / 1000 / 1000 / 1000
                    If IsUserDefineRule Then
                        ' With more than one solid, the measured volume is used instead of the
                        ' pocket formula. For example, eleVolume 30,000,000 mm³ less a 0.002 m³
                        ' deduction gives 0.03 − 0.002 = 0.028. The shared result goes to both
                        ' collections, and result_VolZero is not used.
                        If ecSolid.Length > 1 Then
                            result.formula = cptSysPath.SysPath.Vol & CTDbl(eleVolume / 1000 / 1000 / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Uncertain)
                            result.result = eleVolume / 1000 / 1000 / 1000 - eleVol_Uncertain
                            resDic.Add(result, itemName)
                            resRemarkDic.Add(result, itemName)
                            Continue For
                        Else
                            If colMzVolume.Count > 0 Then
                                ' Step 2 walks the pairs, with the key at num + 1. Each pair's
                                ' number is added to the thickness: TDthick 200 and MzVolume 20
                                ' give a depth of 0.2 + 0.02 = 0.22, times the pocket area, minus
                                ' eleVol_Uncertain. result is reused, and adding a Copy keeps each
                                ' stored entry from changing with the next pair.
                                For num As Integer = 1 To colMzVolume.Count Step 2
                                    MzVolume = CDbl(colMzVolume.Item(num))
                                    result.formula = ""
                                    result.result = 0
                                    If YZL_THick <> 0 AndAlso YZL_Length > 0 Then
                                        result.formula = cptSysPath.SysPath.KJKD & CTDbl(YZL_THick / 1000) & cptSysPath.SysPath.KJCD & CTDbl(YZL_Length / 1000) & cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000) & cptSysPath.SysPath.AddNum & CTDbl(MzVolume / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Uncertain)
                                        result.result = YZL_THick / 1000 * YZL_Length / 1000 * (TDthick / 1000 + MzVolume / 1000) - eleVol_Uncertain
                                    Else
                                        result.formula = cptSysPath.SysPath.WORPAREA & CTDbl(YZL_WorpArea / 1000 / 1000) & cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000) & cptSysPath.SysPath.AddNum & CTDbl(MzVolume / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Uncertain)
                                        result.result = YZL_WorpArea / 1000 / 1000 * (TDthick / 1000 + MzVolume / 1000) - eleVol_Uncertain
                                    End If
                                    resDic_Mz.Add(result.Copy, colMzVolume.Item(num + 1))
                                Next
                            Else
                                ' Without extra values, the pocket size is multiplied by the plain
                                ' thickness, e.g. 0.2 × 0.3 × 0.2 = 0.012, less eleVol_Uncertain.
                                If YZL_THick <> 0 AndAlso YZL_Length > 0 Then
                                    result.formula = cptSysPath.SysPath.KJKD & CTDbl(YZL_THick / 1000) & cptSysPath.SysPath.KJCD & CTDbl(YZL_Length / 1000) & cptSysPath.SysPath.MUL & CTDbl(TDthick / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Uncertain)
                                    result.result = YZL_THick / 1000 * YZL_Length / 1000 * TDthick / 1000 - eleVol_Uncertain
                                Else
                                    result.formula = cptSysPath.SysPath.WORPAREA & CTDbl(YZL_WorpArea / 1000 / 1000) & cptSysPath.SysPath.MUL & CTDbl(TDthick / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Uncertain)
                                    result.result = YZL_WorpArea / 1000 / 1000 * TDthick / 1000 - eleVol_Uncertain
                                End If
                            End If
                            ' This mirrors the Mz block above, but for the Td pairs: it fills
                            ' result_VolZero and deducts eleVol_Often instead of eleVol_Uncertain.
                            If colTdVolume.Count > 0 Then
                                For num As Integer = 1 To colTdVolume.Count Step 2
                                    TdVolume = CDbl(colTdVolume.Item(num))
                                    result_VolZero.formula = ""
                                    result_VolZero.result = 0
                                    If YZL_THick <> 0 AndAlso YZL_Length > 0 Then
                                        result_VolZero.formula = cptSysPath.SysPath.KJKD & CTDbl(YZL_THick / 1000) & cptSysPath.SysPath.KJCD & CTDbl(YZL_Length / 1000) & cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000) & cptSysPath.SysPath.AddNum & CTDbl(TdVolume / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Often)
                                        result_VolZero.result = YZL_THick / 1000 * YZL_Length / 1000 * (TDthick / 1000 + TdVolume / 1000) - eleVol_Often
                                    Else
                                        result_VolZero.formula = cptSysPath.SysPath.WORPAREA & CTDbl(YZL_WorpArea / 1000 / 1000) & cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000) & cptSysPath.SysPath.AddNum & CTDbl(TdVolume / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Often)
                                        result_VolZero.result = YZL_WorpArea / 1000 / 1000 * (TDthick / 1000 + TdVolume / 1000) - eleVol_Often
                                    End If
                                    resDic_TD.Add(result_VolZero.Copy, colTdVolume.Item(num + 1))
                                Next
                            Else
                                If YZL_THick <> 0 AndAlso YZL_Length > 0 Then
                                    result_VolZero.formula = cptSysPath.SysPath.KJKD & CTDbl(YZL_THick / 1000) & cptSysPath.SysPath.KJCD & CTDbl(YZL_Length / 1000) & cptSysPath.SysPath.MUL & CTDbl(TDthick / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Often)
                                    result_VolZero.result = YZL_THick / 1000 * YZL_Length / 1000 * TDthick / 1000 - eleVol_Often
                                Else
                                    result_VolZero.formula = cptSysPath.SysPath.WORPAREA & CTDbl(YZL_WorpArea / 1000 / 1000) & cptSysPath.SysPath.MUL & CTDbl(TDthick / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Often)
                                    result_VolZero.result = YZL_WorpArea / 1000 / 1000 * TDthick / 1000 - eleVol_Often
                                End If
                            End If
                        End If
                    End If
                    ' resDic gets the keyed sub-collection when Td pairs produced entries,
                    ' otherwise the single result_VolZero. With IsUserDefineRule off,
                    ' result_VolZero carries only the characteristic and the remark set by
                    ' AddTQDRemark.
                    If resDic_TD.Count > 0 Then
                        resDic.Add(resDic_TD, itemName)
                    Else
                        resDic.Add(result_VolZero, itemName)
                    End If
                    ' resRemarkDic makes the same choice, driven by whether colMzVolume had any
                    ' pairs.
                    If colMzVolume.Count > 0 Then
                        resRemarkDic.Add(resDic_Mz, itemName)
                    Else
                        resRemarkDic.Add(result, itemName)
                    End If

                    Continue For
                ' The deduction setup matches TD. FJ differs in which volume it starts from,
                ' chosen by the two collections from GetHBAndZSVol, and it joins deductions with
                ' TDVol text in the measured and plain-thickness forms.
                Case cptSysPath.SysPath.FJ
                    AddTQDRemark(_R_Begin, _R_End, _isWSD, _FamName, result, result_VolZero)
                    Dim resDic_Mz As New Collection
                    Dim resDic_TD As New Collection
                    Dim MzVolume As Double = 0
                    Dim colMzVolume As Collection = Nothing
                    Dim TdVolume As Double = 0
                    Dim colTdVolume As Collection = Nothing

                    GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, itemName, cPropertyName.addStrName, colTdVolume, colMzVolume)
                    Dim ecSolid_Cal() As Solid = CalcGeometry3D.GetSolids(Me.curEle, False, Autodesk.Revit.DB.ViewDetailLevel.Fine)
                    Dim unionSolid As Solid = Nothing
                    If ecSolid_Cal IsNot Nothing AndAlso ecSolid_Cal.Length > 0 Then
                        unionSolid = Intersect.GetUnionSolid(ecSolid_Cal)
                    End If

                    Dim allSubtract As Solid = unionSolid
                    Dim col As New Collection
                    Dim colFinal As New Collection
                    '获取对应构建的扣减规则
                    Dim lsRules_Often As ArrayList = Nothing
                    Dim lsRules_Uncertain As ArrayList = Nothing
                    GetUserDefineRule(_classfyName, itemName, lsRules_Often, lsRules_Uncertain)
                    Dim removeItems_Often As New Collection
                    Dim removeItems_Uncertain As New Collection
                    If lsRules_Often.Contains(cptSysPath.SysPath.SDYMW) Then
                        '扣除相交的水电预埋物
                        removeItems_Often = FilterIntersectElement(Me.curEle, colZJ, True)
                    End If
                    If lsRules_Uncertain.Contains(cptSysPath.SysPath.SDYMW) Then
                        '扣除相交的水电预埋物
                        removeItems_Uncertain = FilterIntersectElement(Me.curEle, colZJ, True)
                    End If
                    '体积等于起始计算体积减去扣除体积
                    Dim eleVol_Often As Double = GetIntersectVolume(removeItems_Often, allSubtract, col, colFinal, False) / 1000 / 1000 / 1000
                    allSubtract = unionSolid
                    Dim eleVol_Uncertain As Double = GetIntersectVolume(removeItems_Uncertain, allSubtract, col, colFinal, False) / 1000 / 1000 / 1000
                    If IsUserDefineRule Then
                        ' The measured volume is used only when there are several solids and
                        ' colInbetweenTDSolid is empty. Otherwise the checks below pick the
                        ' volume.
                        If ecSolid.Length > 1 AndAlso colInbetweenTDSolid.Count = 0 Then
                            result.formula = cptSysPath.SysPath.Vol & CTDbl(eleVolume / 1000 / 1000 / 1000) & cptSysPath.SysPath.TDVol & CTDbl(eleVol_Uncertain)
                            result.result = eleVolume / 1000 / 1000 / 1000 - eleVol_Uncertain
                            resDic.Add(result, itemName)
                            resRemarkDic.Add(result, itemName)
                            Continue For
                        End If
                        If colInbetweenTDSolid.Count = 0 Then
                            If YZL_THick <> 0 AndAlso YZL_Length > 0 Then
                                result.formula = cptSysPath.SysPath.KJKD & CTDbl(YZL_THick / 1000) & cptSysPath.SysPath.KJCD & CTDbl(YZL_Length / 1000) & cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000) & cptSysPath.SysPath.EndStr
                                result.result = YZL_THick / 1000 * YZL_Length / 1000 * (TDthick / 1000)
                            Else
                                result.formula = cptSysPath.SysPath.WORPAREA & CTDbl(YZL_WorpArea / 1000 / 1000) & cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000) & cptSysPath.SysPath.EndStr
                                result.result = YZL_WorpArea / 1000 / 1000 * (TDthick / 1000)
                            End If
                        End If
                        ' When both the skip and in-between collections have entries,
                        ' TD_1_2_Volume from GetHBAndZSVol is used instead. For example,
                        ' 50,000,000 mm³ gives 0.05 − eleVol_Uncertain, and that single result
                        ' goes to both collections.
                        If colSkipTDSolid.Count <> 0 AndAlso colInbetweenTDSolid.Count <> 0 Then
                            result.formula = cptSysPath.SysPath.Vol & CTDbl(TD_1_2_Volume / 1000 / 1000 / 1000) & cptSysPath.SysPath.TDVol & CTDbl(eleVol_Uncertain)
                            result.result = TD_1_2_Volume / 1000 / 1000 / 1000 - eleVol_Uncertain
                            resDic.Add(result, itemName)
                            resRemarkDic.Add(result, itemName)
                            Continue For
                        End If
                        ' In the remaining cases, the pocket formulas work as in TD: each Mz
                        ' pair's number is added to the thickness, and eleVol_Uncertain is
                        ' deducted.
                        If colMzVolume.Count > 0 Then
                            For num As Integer = 1 To colMzVolume.Count Step 2
                                MzVolume = CDbl(colMzVolume.Item(num))
                                result.formula = ""
                                result.result = 0
                                If YZL_THick <> 0 AndAlso YZL_Length > 0 Then
                                    result.formula = cptSysPath.SysPath.KJKD & CTDbl(YZL_THick / 1000) & cptSysPath.SysPath.KJCD & CTDbl(YZL_Length / 1000) & cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000) & cptSysPath.SysPath.AddNum & CTDbl(MzVolume / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Uncertain)
                                    result.result = YZL_THick / 1000 * YZL_Length / 1000 * (TDthick / 1000 + MzVolume / 1000) - eleVol_Uncertain
                                Else
                                    result.formula = cptSysPath.SysPath.WORPAREA & CTDbl(YZL_WorpArea / 1000 / 1000) & cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000) & cptSysPath.SysPath.AddNum & CTDbl(MzVolume / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Uncertain)
                                    result.result = YZL_WorpArea / 1000 / 1000 * (TDthick / 1000 + MzVolume / 1000) - eleVol_Uncertain
                                End If
                                resDic_Mz.Add(result.Copy, colMzVolume.Item(num + 1))
                            Next
                        Else
                            If YZL_THick <> 0 AndAlso YZL_Length > 0 Then
                                result.formula = cptSysPath.SysPath.KJKD & CTDbl(YZL_THick / 1000) & cptSysPath.SysPath.KJCD & CTDbl(YZL_Length / 1000) & cptSysPath.SysPath.MUL & CTDbl(TDthick / 1000) & cptSysPath.SysPath.TDVol & CTDbl(eleVol_Uncertain)
                                result.result = YZL_THick / 1000 * YZL_Length / 1000 * TDthick / 1000 - eleVol_Uncertain
                            Else
                                result.formula = cptSysPath.SysPath.WORPAREA & CTDbl(YZL_WorpArea / 1000 / 1000) & cptSysPath.SysPath.MUL & CTDbl(TDthick / 1000) & cptSysPath.SysPath.TDVol & CTDbl(eleVol_Uncertain)
                                result.result = YZL_WorpArea / 1000 / 1000 * TDthick / 1000 - eleVol_Uncertain
                            End If
                        End If
                        ' The Td pairs fill result_VolZero in the same way, with eleVol_Often
                        ' deducted, and the results end up in resDic.
                        If colTdVolume.Count > 0 Then
                            For num As Integer = 1 To colTdVolume.Count Step 2
                                TdVolume = CDbl(colTdVolume.Item(num))
                                result_VolZero.formula = ""
                                result_VolZero.result = 0
                                If YZL_THick <> 0 AndAlso YZL_Length > 0 Then
                                    result_VolZero.formula = cptSysPath.SysPath.KJKD & CTDbl(YZL_THick / 1000) & cptSysPath.SysPath.KJCD & CTDbl(YZL_Length / 1000) & cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000) & cptSysPath.SysPath.AddNum & CTDbl(TdVolume / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Often)
                                    result_VolZero.result = YZL_THick / 1000 * YZL_Length / 1000 * (TDthick / 1000 + TdVolume / 1000) - eleVol_Often
                                Else
                                    result_VolZero.formula = cptSysPath.SysPath.WORPAREA & CTDbl(YZL_WorpArea / 1000 / 1000) & cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000) & cptSysPath.SysPath.AddNum & CTDbl(TdVolume / 1000) & cptSysPath.SysPath.Subtract & CTDbl(eleVol_Often)
                                    result_VolZero.result = YZL_WorpArea / 1000 / 1000 * (TDthick / 1000 + TdVolume / 1000) - eleVol_Often
                                End If
                                resDic_TD.Add(result_VolZero.Copy, colTdVolume.Item(num + 1))
                            Next
                        Else
                            If YZL_THick <> 0 AndAlso YZL_Length > 0 Then
                                result_VolZero.formula = cptSysPath.SysPath.KJKD & CTDbl(YZL_THick / 1000) & cptSysPath.SysPath.KJCD & CTDbl(YZL_Length / 1000) & cptSysPath.SysPath.MUL & CTDbl(TDthick / 1000) & cptSysPath.SysPath.TDVol & CTDbl(eleVol_Often)
                                result_VolZero.result = YZL_THick / 1000 * YZL_Length / 1000 * TDthick / 1000 - eleVol_Often
                            Else
                                result_VolZero.formula = cptSysPath.SysPath.WORPAREA & CTDbl(YZL_WorpArea / 1000 / 1000) & cptSysPath.SysPath.MUL & CTDbl(TDthick / 1000) & cptSysPath.SysPath.TDVol & CTDbl(eleVol_Often)
                                result_VolZero.result = YZL_WorpArea / 1000 / 1000 * TDthick / 1000 - eleVol_Often
                            End If
                        End If
                    End If
                    If resDic_TD.Count > 0 Then
                        resDic.Add(resDic_TD, itemName)
                    Else
                        resDic.Add(result_VolZero, itemName)
                    End If
                    If colMzVolume.Count > 0 Then
                        resRemarkDic.Add(resDic_Mz, itemName)
                    Else
                        resRemarkDic.Add(result, itemName)
                    End If
                    Continue For
                ' SD uses no geometry and no deductions; its result is the thickness plus any
                ' extra value in metres, so TDthick 200 and 50 give 0.25. With IsUserDefineRule
                ' off, both entries carry only the characteristic and the remark.
                Case cptSysPath.SysPath.SD_CPT_ItemName
                    Dim resDic_Mz As New Collection
                    Dim resDic_TD As New Collection
                    Dim MzVolume As Double = 0
                    Dim colMzVolume As Collection = Nothing
                    Dim TdVolume As Double = 0
                    Dim colTdVolume As Collection = Nothing

                    GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, itemName, cPropertyName.addStrName, colTdVolume, colMzVolume)

                    If IsUserDefineRule Then
                        If colMzVolume.Count > 0 Then
                            For num As Integer = 1 To colMzVolume.Count Step 2
                                MzVolume = CDbl(colMzVolume.Item(num))
                                result.formula = ""
                                result.result = 0
                                result.formula = cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000) & cptSysPath.SysPath.AddNum & CTDbl(MzVolume / 1000)
                                result.result = TDthick / 1000 + MzVolume / 1000
                                resDic_Mz.Add(result.Copy, colMzVolume.Item(num + 1))
                            Next
                        Else
                            result.formula = cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000)
                            result.result = TDthick / 1000
                        End If

                        If colTdVolume.Count > 0 Then
                            For num As Integer = 1 To colTdVolume.Count Step 2
                                TdVolume = CDbl(colTdVolume.Item(num))
                                result_VolZero.formula = ""
                                result_VolZero.result = 0
                                result_VolZero.formula = cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000) & cptSysPath.SysPath.AddNum & CTDbl(TdVolume / 1000)
                                result_VolZero.result = TDthick / 1000 + TdVolume / 1000
                                resDic_TD.Add(result_VolZero.Copy, colTdVolume.Item(num + 1))
                            Next
                        Else
                            result_VolZero.formula = cptSysPath.SysPath.KZD & CTDbl(TDthick / 1000)
                            result_VolZero.result = TDthick / 1000
                        End If
                    End If

                    If resDic_TD.Count > 0 Then
                        resDic.Add(resDic_TD, itemName)
                    Else
                        resDic.Add(result_VolZero, itemName)
                    End If
                    If colMzVolume.Count > 0 Then
                        resRemarkDic.Add(resDic_Mz, itemName)
                    Else
                        resRemarkDic.Add(result, itemName)
                    End If
                    Continue For
                ' The volume is filled in only when IsUserDefineRule is on and both collections
                ' from GetHBAndZSVol have entries, as TDvolumeAll in cubic metres. Otherwise the
                ' entry is stored with no formula or number set here.
                Case cptSysPath.SysPath.MJ_CPT_ItemName
                    If IsUserDefineRule Then
                        If colSkipTDSolid.Count <> 0 AndAlso colInbetweenTDSolid.Count <> 0 Then
                            result.formula = cptSysPath.SysPath.Vol & CTDbl(TDvolumeAll / 1000 / 1000 / 1000)
                            result.result = TDvolumeAll / 1000 / 1000 / 1000
                        End If
                    End If
                    resDic.Add(result, itemName)
                    resRemarkDic.Add(result, itemName)
                ' This item is a fixed count of 1, whatever the element's geometry.
                Case cptSysPath.SysPath.ZM_CPT_ItemName
                    result.formula = ElevationLib.SysPath.AreaString & ElevationLib.SysPath.MUL & 1
                    result.result = 1
                    resDic.Add(result, itemName)
                    resRemarkDic.Add(result, itemName)
                ' For any other item name, the remark entry is an empty zero result, and resDic
                ' gets result_VolZero, which holds only the characteristic and the remark.
                Case Else
                    result.formula = ""
                    result.result = 0
                    resDic.Add(result_VolZero, itemName)
                    resRemarkDic.Add(result, itemName)
            End Select
        Next
        ' The two collections are first evaluated in the ZDYDE and ZDYQD modes, then combined by
        ' GetQDResult, after which resRemarkDic goes to GetEnterpriseResult. When isQDDERule is
        ' False, nothing further is done with them here.
        If isQDDERule Then
            GetItemResult(resDic, BaseGraphy.Mode.ZDYDE)
            GetItemResult(resRemarkDic, BaseGraphy.Mode.ZDYQD)
            GetQDResult(resDic, resRemarkDic)
            GetEnterpriseResult(resRemarkDic)
        End If
    End Sub
    '收集所有相交的插座面板构件
    Private Sub GetAllCKZInterElems(doc As Document, dlct As Element)
        ' The candidates are the elements whose boxes intersect dlct, with the three flags passed
        ' as False. If the call returns Nothing, the method exits and colZJ stays as Calc left it.
        Dim listEle As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, dlct, False, False, False)
        If listEle Is Nothing Then Exit Sub
        For Each ele In listEle
            ' The element being measured also falls inside its own box, so it is skipped by
            ' comparing ids.
            If ele.Id.IntegerValue = dlct.Id.IntegerValue Then Continue For
            ' A SlabEdge is kept only if its property value equals one of the two names in the
            ' condition. Kept ones go into colSlabEdge and then fall through to the class check
            ' below, so one can also land in colZJ. Slab edges with no value or another value are
            ' skipped entirely.
            If TypeOf (ele) Is SlabEdge Then
                Dim _slabName As String = RevitDBOClass.GetProperValue(ele, doc, "")
                If _slabName Is Nothing Then
                    Continue For
                ElseIf _slabName = "土方类" OrElse _slabName = "降板" Then
                    colSlabEdge.Add(ele)
                Else
                    Continue For
                End If
            End If
            ' Only elements of the four listed classes are added to colZJ, which CalcCKZ passes to
            ' FilterIntersectElement when a rule list asks for SDYMW deductions.
            Dim clName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(ele, ele.Document, "")
            If clName = cptClassName.CPT_CKMB_NAME OrElse
          clName = cptClassName.CPT_CGMB_NAME OrElse
         clName = cptClassName.CPT_JSDMB_NAME OrElse
        clName = cptClassName.CPT_CKZ_NAME Then
                ' Only recesses with a smaller id than the current element are kept. When two of
                ' these recesses overlap, only the one with the larger id deducts the other, so
                ' the overlap is not counted in both.
                If clName = cptClassName.CPT_CKZ_NAME AndAlso ele.Id.IntegerValue > curEle.Id.IntegerValue Then Continue For
                colZJ.Add(ele)
            End If
        Next
    End Sub
End Class
