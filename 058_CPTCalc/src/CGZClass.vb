' Computes quantity results for one element that the code's own comments call a 构造柱 (construction
' column). Calc first empties colZJ, GetAllCGZInterElems then fills it with overlapping elements
' of selected categories, and CalcCGZ runs last. CalcCGZ reads the element's dimensions and hole
' information, builds one shared characteristic string, and loops over the item names from the
' naming rules. For each item it writes a formula text and a value, dividing each dimension by
' 1000, and stores the result under the item name in two collections, totalresult and QDresult.
' The deduction items subtract overlap volumes with elements filtered from colZJ, and when
' PubModule.isQDDERule is set both collections are passed on to the grouping and reporting
' helpers.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure

Imports System.Math
Imports RevitLib.RevitDBOClass

Imports ElevationLib.MemoryProperDataClass
Imports CptLib
Imports ElevationLib

Public Class CGZClass
    Inherits BasicClass
    Public Shared MFno As Integer = 932

    '统一接口，计算构造柱相关工程量
    Public Overrides Sub Calc()
        ' Order matters: colZJ is replaced with an empty collection before GetAllCGZInterElems
        ' fills it, and CalcCGZ runs after both because its deduction cases filter colZJ.
        SetPosValue(True)
        colZJ = New Collection
        GetAllCGZInterElems(curEle.Document, curEle)
        CalcCGZ()
    End Sub
    '构造柱工程量计算，汇总计算结果
    Private Sub CalcCGZ()
        ' GetYZZLength fills these three values, which start at 0 so any value it leaves untouched
        ' gives 0 downstream; only ltzThick is used below, divided by 1000 as the thickness.
        Dim ltzlen As Double = 0, ltzWid As Double = 0, ltzThick As Double = 0
        '取构造柱长度
        GetYZZLength(curEle, ltzlen, ltzWid, ltzThick)
        ' These values choose the volume branch below: with a nonzero length and a positive width
        ' the volume is length×width×thickness, otherwise it is area×thickness; lmk_height only
        ' feeds the GZCMJ characteristic.
        Dim lmk_len As Double = 0, lmk_width As Double = 0, lmk_height As Double = 0, lmk_area As Double = 0
        '取洞口长宽高面积
        GetYZZWidthLengthArea(curEle, lmk_len, lmk_width, lmk_height, lmk_area)

        '取土墙洞信息
        Dim lhead1 As Integer = -1
        ' GetTQD fills both heads, the class name and ldclx for the kp category, and they drive
        ' both the characteristic text and the remarks that AddTQDRemark adds in the deduction
        ' cases.
        Dim lhead2 As Integer = -1
        Dim ltqdclassname As String = "", ldclx As String = ""
        GetTQD(curEle, PropName.kp, lhead1, lhead2, ltqdclassname, ldclx)
        ' bms is derived once from the class name and reused for the characteristic and for every
        ' remark.
        Dim bms As Boolean = IsMs(ltqdclassname)


        '得到命名规则
        Dim itemnamecol As Collection = GetClassnameCount(CurType)
        ' Both collections are keyed by item name, so each name from itemnamecol adds one entry to
        ' each; a repeated name would make Collection.Add fail with a duplicate key.
        Dim totalresult As New Collection
        Dim QDresult As New Collection
        Dim strRule As String = CurType
        Dim sFormula As String = String.Empty
        Dim sCondition As String = ""
        ' sCondition is built once here and shared by every result created in the loop.
        AddCharacteristic(curEle, sCondition)
        AddCharacteristic(PropName.GZCK, CTDbl(ltzThick / 1000), sCondition) '标识特性“构造柱厚”
        ' Twice the opening height is used, so lmk_height 3000 gives a GZCMJ value of 6.
        AddCharacteristic(PropName.GZCMJ, CTDbl(lmk_height * 2 / 1000), sCondition)
        AddTQDCharacteristic(lhead1, lhead2, bms, ldclx, sCondition)
        AddAnnotation(curEle, sCondition)
        '按照项进行循环
        For Each item2 As String In itemnamecol
            ' Two results are made per item: result goes to QDresult and qdresult1 to totalresult,
            ' except in the cases that add result to both.
            Dim result As New CptLib.CalcResult With {.characteristic = sCondition, .remark = GetRemark(curEle, curValue.cptClass, item2)}
            Dim qdresult1 As New CptLib.CalcResult With {.characteristic = sCondition, .remark = GetRemark(curEle, curValue.cptClass, item2)}
            Select Case item2
                Case PropName.GZZTJ  '构造柱体积  
                    ' This volume takes its thickness from the GZCKD parameter, read through
                    ' PubModule.m_doc, and multiplies it by 1000 to match the other values; a
                    ' missing or non-numeric value leaves lvwidth at 0 and gives a zero volume.
                    Dim sstr As String = RevitDBOClass.GetProperValue(curEle, PubModule.m_doc, PropName.GZCKD)
                    Dim lvwidth As Double = 0
                    If IsNumeric(sstr) Then
                        lvwidth = CType(sstr, Double) * 1000
                    End If
                    ' Example: length 3000, width 240 and a GZCKD of 0.2 give 3×0.24×0.2 = 0.144;
                    ' with zero length, an area of 720000 gives 0.72×0.2, the same 0.144.
                    If lmk_len <> 0 AndAlso lmk_width > 0 Then
                        result.formula = PropName.GZCGD & CTDbl(lmk_len / 1000) & "*" & PropName.GZCMJ & "(" & CTDbl(lmk_width / 1000) & ")*" & PropName.GZCK & "(" & CTDbl(lvwidth / 1000) & ")"
                        result.result = lmk_len / 1000 * lmk_width / 1000 * (lvwidth / 1000)
                    Else
                        result.formula = PropName.GZCMJ & "(" & CTDbl(lmk_area / 1000 / 1000) & ")*" & PropName.GZCK & "(" & CTDbl(lvwidth / 1000) & ")"
                        result.result = lmk_area / 1000 / 1000 * (lvwidth / 1000)
                    End If
                    ' The same result object goes into both collections under the same key.
                    totalresult.Add(result, item2, Nothing, Nothing) '汇总的
                    QDresult.Add(result, item2, Nothing, Nothing) '清单的
                Case PropName.GZZWKZJ
                    '加上土墙洞
                    AddTQDRemark(lhead1, lhead2, bms, ldclx, result, qdresult1)
                    Dim resultdocol As New Collection, qdresultdocol As New Collection, ldkl As Double = 0
                    Dim col As Collection = Nothing, ldkl2 As Double = 0, copycol2 As Collection = Nothing
                    ' GetItemAddValue fills col and copycol2 as flat lists of pairs: an odd
                    ' position holds an amount used as ldkl, and the next position holds the key
                    ' for the result built from it, so {60, "A", 30, "B"} yields two results keyed
                    ' "A" and "B". Both lists are read with Count below.
                    GetItemAddValue(CurType, item2, PropName.GJCGSM, copycol2, col) '洞口
                    ' The element's solids are merged into one with GetUnionSolid; if none come
                    ' back, colTQD stays Nothing for both intersection calls.
                    Dim _solids() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine) '得到扣减洞口之后的实体
                    Dim s1elem As Solid = Nothing
                    If _solids IsNot Nothing AndAlso _solids.Length > 0 Then
                        s1elem = Intersect.GetUnionSolid(_solids)
                    End If
                    Dim resydocol As New Collection '结果体关联子构件
                    Dim colTQD As Solid = s1elem
                    Dim doIntersectelems As New Collection
                    Dim colrule As ArrayList = Nothing, coladdrule As ArrayList = Nothing
                    ' colrule controls the deduction on the totalresult side (vlmj into qdresult1)
                    ' and coladdrule the one on the QDresult side (vclmj2 into result); both lists
                    ' are read with Contains.
                    GetUserDefineRule(strRule, item2, colrule, coladdrule)
                    Dim colTQDelem As New Collection, colTQDelem2 As New Collection
                    If colrule.Contains(PropName.GZCTQD) Then
                        ' Candidates come from colZJ as gathered in Calc; when the rule list lacks
                        ' GZCTQD the collection stays empty.
                        colTQDelem = FilterIntersectElement(curEle, colZJ, True)
                    End If
                    If coladdrule.Contains(PropName.GZCTQD) Then
                        colTQDelem2 = FilterIntersectElement(curEle, colZJ, True)
                    End If

                    Dim vlmj As Double, vclmj2 As Double
                    ' Each intersected volume is divided by 1000 three times, so 1.0E7 becomes
                    ' 0.01; both calls share doIntersectelems and resydocol.
                    vlmj = GetIntersectVolume(colTQDelem, colTQD, doIntersectelems, resydocol, False) / 1000 / 1000 / 1000
                    vclmj2 = GetIntersectVolume(colTQDelem2, colTQD, doIntersectelems, resydocol, False) / 1000 / 1000 / 1000

                    ' When IsUserDefineRule is off, no formula or value is written here, and both
                    ' collections receive the results with only characteristic and remark set.
                    If PubModule.IsUserDefineRule Then '如果用户指定扣梁体积
                        If col.Count > 0 Then
                            ' Pairs are read in steps of two. Example: length 3000, width 240,
                            ' thickness 200, ldkl 60 and vclmj2 0.01 give 3×0.24×(0.2+0.06)−0.01 =
                            ' 0.1772.
                            For ntemp As Integer = 1 To col.Count Step 2
                                ldkl = col(ntemp)
                                result.formula = ""
                                result.result = 0
                                If lmk_len <> 0 AndAlso lmk_width > 0 Then
                                    result.formula = PropName.GZCGD & CTDbl(lmk_len / 1000) & "*" & PropName.GZCMJ & "(" & CTDbl(lmk_width / 1000) & ")*" & PropName.GZCK & "(" & CTDbl(ltzThick / 1000) & ")-" & PropName.TQD1 & CTDbl(ldkl / 1000) & "-" & PropName.JechuGZCKTQD & CTDbl(vclmj2)
                                    result.result = lmk_len / 1000 * lmk_width / 1000 * (ltzThick / 1000 + ldkl / 1000) - vclmj2
                                Else
                                    result.formula = PropName.GZCMJ & "(" & CTDbl(lmk_area / 1000 / 1000) & ")*" & PropName.GZCK & "(" & CTDbl(ltzThick / 1000) & ")-" & PropName.TQD1 & CTDbl(ldkl / 1000) & "-" & PropName.JechuGZCKTQD & CTDbl(vclmj2)
                                    result.result = lmk_area / 1000 / 1000 * (ltzThick / 1000 + ldkl / 1000) - vclmj2
                                End If
                                ' Each pass overwrites result, so the loop stores result.Copy
                                ' under the pair's key instead of the shared object.
                                resultdocol.Add(result.Copy, col(ntemp + 1), Nothing, Nothing)
                            Next
                        Else

                            ' Without pairs only the thickness is used: 3000, 240, 200 and vclmj2
                            ' 0.01 give 0.144−0.01 = 0.134.
                            If lmk_len <> 0 AndAlso lmk_width > 0 Then
                                result.formula = PropName.GZCGD & CTDbl(lmk_len / 1000) & "*" & PropName.GZCMJ & "(" & CTDbl(lmk_width / 1000) & ")*" & PropName.GZCHD & "(" & CTDbl(ltzThick / 1000) & ")" & PropName.JechuGZCKTQD & CTDbl(vclmj2)
                                result.result = lmk_len / 1000 * lmk_width / 1000 * ltzThick / 1000 - vclmj2
                            Else
                                result.formula = PropName.GZCMJ & "(" & CTDbl(lmk_area / 1000 / 1000) & ")*" & PropName.GZCHD & "(" & CTDbl(ltzThick / 1000) & ")" & PropName.JechuGZCKTQD & CTDbl(vclmj2)
                                result.result = lmk_area / 1000 / 1000 * ltzThick / 1000 - vclmj2
                            End If

                        End If

                        ' The same pattern builds the totalresult side from copycol2, subtracting
                        ' vlmj instead of vclmj2.
                        If copycol2.Count > 0 Then
                            For ntemp As Integer = 1 To copycol2.Count Step 2
                                ldkl2 = copycol2(ntemp)
                                qdresult1.formula = ""
                                qdresult1.result = 0
                                If lmk_len <> 0 AndAlso lmk_width > 0 Then
                                    qdresult1.formula = PropName.GZCGD & CTDbl(lmk_len / 1000) & "*" & PropName.GZCMJ & "(" & CTDbl(lmk_width / 1000) & ")*" & PropName.GZCK & "(" & CTDbl(ltzThick / 1000) & ")-" & PropName.TQD1 & CTDbl(ldkl2 / 1000) & "-" & PropName.JechuGZCKTQD & CTDbl(vlmj)
                                    qdresult1.result = lmk_len / 1000 * lmk_width / 1000 * (ltzThick / 1000 + ldkl2 / 1000) - vlmj
                                Else
                                    qdresult1.formula = PropName.GZCMJ & "(" & CTDbl(lmk_area / 1000 / 1000) & ")*" & PropName.GZCK & "(" & CTDbl(ltzThick / 1000) & ")-" & PropName.TQD1 & CTDbl(ldkl2 / 1000) & "-" & PropName.JechuGZCKTQD & CTDbl(vlmj)
                                    qdresult1.result = lmk_area / 1000 / 1000 * (ltzThick / 1000 + ldkl2 / 1000) - vlmj
                                End If
                                qdresultdocol.Add(qdresult1.Copy, copycol2(ntemp + 1), Nothing, Nothing)
                            Next
                        Else
                            If lmk_len <> 0 AndAlso lmk_width > 0 Then
                                qdresult1.formula = PropName.GZCGD & CTDbl(lmk_len / 1000) & "*" & PropName.GZCMJ & "(" & CTDbl(lmk_width / 1000) & ")*" & PropName.GZCHD & "(" & CTDbl(ltzThick / 1000) & ")" & PropName.JechuGZCKTQD & CTDbl(vlmj)
                                qdresult1.result = lmk_len / 1000 * lmk_width / 1000 * ltzThick / 1000 - vlmj
                            Else
                                qdresult1.formula = PropName.GZCMJ & "(" & CTDbl(lmk_area / 1000 / 1000) & ")*" & PropName.GZCHD & "(" & CTDbl(ltzThick / 1000) & ")" & PropName.JechuGZCKTQD & CTDbl(vlmj)
                                qdresult1.result = lmk_area / 1000 / 1000 * ltzThick / 1000 - vlmj
                            End If
                        End If

                    End If
                    ' totalresult receives either the keyed collection or the single qdresult1, so
                    ' a consumer of an item's entry must handle both a nested Collection and a
                    ' CalcResult.
                    If qdresultdocol.Count > 0 Then

                        totalresult.Add(qdresultdocol, item2, Nothing, Nothing)
                    Else
                        totalresult.Add(qdresult1, item2, Nothing, Nothing)
                    End If

                    ' QDresult mirrors this choice using col and resultdocol.
                    If col.Count > 0 Then
                        QDresult.Add(resultdocol, item2, Nothing, Nothing)
                    Else
                        QDresult.Add(result, item2, Nothing, Nothing)
                    End If
                ' Same steps as the GZZWKZJ case, except that the formulas use the label
                ' JechuGJTQD and colTQD is reset between the two intersection calls.
                Case PropName.GZZKCTJ
                    '加上土墙洞
                    AddTQDRemark(lhead1, lhead2, bms, ldclx, result, qdresult1)
                    Dim resultdocol As New Collection, qdresultdocol As New Collection, ldkl As Double = 0
                    Dim col As Collection = Nothing, ldkl2 As Double = 0, copycol2 As Collection = Nothing
                    GetItemAddValue(CurType, item2, PropName.GJCGSM, copycol2, col) '洞口
                    Dim _solids() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine) '得到扣减洞口之后的实体
                    Dim s1elem As Solid = Nothing
                    If _solids IsNot Nothing AndAlso _solids.Length > 0 Then
                        s1elem = Intersect.GetUnionSolid(_solids)
                    End If
                    Dim resydocol As New Collection '结果体关联子构件
                    Dim colTQD As Solid = s1elem
                    Dim doIntersectelems As New Collection
                    Dim colrule As ArrayList = Nothing, coladdrule As ArrayList = Nothing
                    GetUserDefineRule(strRule, item2, colrule, coladdrule)
                    Dim colTQDelem As New Collection, colTQDelem2 As New Collection
                    If colrule.Contains(PropName.GZCTQD) Then
                        colTQDelem = FilterIntersectElement(curEle, colZJ, True)
                    End If
                    If coladdrule.Contains(PropName.GZCTQD) Then
                        colTQDelem2 = FilterIntersectElement(curEle, colZJ, True)
                    End If

                    Dim vlmj As Double = GetIntersectVolume(colTQDelem, colTQD, doIntersectelems, resydocol, False) / 1000 / 1000 / 1000
                    ' colTQD is set back to the union solid, so the second intersection starts
                    ' from the same solid as the first, whatever the first call did with it.
                    colTQD = s1elem
                    Dim vclmj2 As Double = GetIntersectVolume(colTQDelem2, colTQD, doIntersectelems, resydocol, False) / 1000 / 1000 / 1000

                    If PubModule.IsUserDefineRule Then '如果用户指定扣梁体积
                        If col.Count > 0 Then
                            For ntemp As Integer = 1 To col.Count Step 2
                                ldkl = col(ntemp)
                                result.formula = ""
                                result.result = 0
                                If lmk_len <> 0 AndAlso lmk_width > 0 Then
                                    result.formula = PropName.GZCGD & CTDbl(lmk_len / 1000) & "*" & PropName.GZCMJ & "(" & CTDbl(lmk_width / 1000) & ")*" & PropName.GZCK & "(" & CTDbl(ltzThick / 1000) & ")-" & PropName.TQD1 & CTDbl(ldkl / 1000) & "-" & PropName.JechuGJTQD & CTDbl(vclmj2)
                                    result.result = lmk_len / 1000 * lmk_width / 1000 * (ltzThick / 1000 + ldkl / 1000) - vclmj2
                                Else
                                    result.formula = PropName.GZCMJ & "(" & CTDbl(lmk_area / 1000 / 1000) & ")*" & PropName.GZCK & "(" & CTDbl(ltzThick / 1000) & ")-" & PropName.TQD1 & CTDbl(ldkl / 1000) & "-" & PropName.JechuGJTQD & CTDbl(vclmj2)
                                    result.result = lmk_area / 1000 / 1000 * (ltzThick / 1000 + ldkl / 1000) - vclmj2
                                End If
                                resultdocol.Add(result.Copy, col(ntemp + 1), Nothing, Nothing)
                            Next
                        Else

                            If lmk_len <> 0 AndAlso lmk_width > 0 Then
                                result.formula = PropName.GZCGD & CTDbl(lmk_len / 1000) & "*" & PropName.GZCMJ & "(" & CTDbl(lmk_width / 1000) & ")*" & PropName.GZCHD & "(" & CTDbl(ltzThick / 1000) & ")" & PropName.JechuGJTQD & CTDbl(vclmj2)
                                result.result = lmk_len / 1000 * lmk_width / 1000 * ltzThick / 1000 - vclmj2
                            Else
                                result.formula = PropName.GZCMJ & "(" & CTDbl(lmk_area / 1000 / 1000) & ")*" & PropName.GZCHD & "(" & CTDbl(ltzThick / 1000) & ")" & PropName.JechuGJTQD & CTDbl(vclmj2)
                                result.result = lmk_area / 1000 / 1000 * ltzThick / 1000 - vclmj2
                            End If

                        End If

                        If copycol2.Count > 0 Then
                            For ntemp As Integer = 1 To copycol2.Count Step 2
                                ldkl2 = copycol2(ntemp)
                                qdresult1.formula = ""
                                qdresult1.result = 0
                                If lmk_len <> 0 AndAlso lmk_width > 0 Then
                                    qdresult1.formula = PropName.GZCGD & CTDbl(lmk_len / 1000) & "*" & PropName.GZCMJ & "(" & CTDbl(lmk_width / 1000) & ")*" & PropName.GZCK & "(" & CTDbl(ltzThick / 1000) & ")-" & PropName.TQD1 & CTDbl(ldkl2 / 1000) & "-" & PropName.JechuGJTQD & CTDbl(vlmj)
                                    qdresult1.result = lmk_len / 1000 * lmk_width / 1000 * (ltzThick / 1000 + ldkl2 / 1000) - vlmj
                                Else
                                    qdresult1.formula = PropName.GZCMJ & "(" & CTDbl(lmk_area / 1000 / 1000) & ")*" & PropName.GZCK & "(" & CTDbl(ltzThick / 1000) & ")-" & PropName.TQD1 & CTDbl(ldkl2 / 1000) & "-" & PropName.JechuGJTQD & CTDbl(vlmj)
                                    qdresult1.result = lmk_area / 1000 / 1000 * (ltzThick / 1000 + ldkl2 / 1000) - vlmj
                                End If
                                qdresultdocol.Add(qdresult1.Copy, copycol2(ntemp + 1), Nothing, Nothing)
                            Next
                        Else
                            If lmk_len <> 0 AndAlso lmk_width > 0 Then
                                qdresult1.formula = PropName.GZCGD & CTDbl(lmk_len / 1000) & "*" & PropName.GZCMJ & "(" & CTDbl(lmk_width / 1000) & ")*" & PropName.GZCHD & "(" & CTDbl(ltzThick / 1000) & ")" & PropName.JechuGJTQD & CTDbl(vlmj)
                                qdresult1.result = lmk_len / 1000 * lmk_width / 1000 * ltzThick / 1000 - vlmj
                            Else
                                qdresult1.formula = PropName.GZCMJ & "(" & CTDbl(lmk_area / 1000 / 1000) & ")*" & PropName.GZCHD & "(" & CTDbl(ltzThick / 1000) & ")" & PropName.JechuGJTQD & CTDbl(vlmj)
                                qdresult1.result = lmk_area / 1000 / 1000 * ltzThick / 1000 - vlmj
                            End If
                        End If

                    End If
                    If qdresultdocol.Count > 0 Then

                        totalresult.Add(qdresultdocol, item2, Nothing, Nothing)
                    Else
                        totalresult.Add(qdresult1, item2, Nothing, Nothing)
                    End If

                    If col.Count > 0 Then
                        QDresult.Add(resultdocol, item2, Nothing, Nothing)
                    Else
                        QDresult.Add(result, item2, Nothing, Nothing)
                    End If
                ' No geometry is used here: the quantity is the thickness plus each ldkl, so 200
                ' and 60 give 0.2+0.06 = 0.26, and with no pairs it is 0.2.
                Case PropName.DQFB '地圈梁防潮
                    Dim resultdocol As New Collection, qdresultdocol As New Collection, ldkl As Double = 0
                    Dim col As Collection = Nothing, ldkl2 As Double = 0, copycol2 As Collection = Nothing
                    GetItemAddValue(CurType, item2, PropName.GJCGSM, copycol2, col) '洞口

                    If PubModule.IsUserDefineRule Then
                        If col.Count > 0 Then
                            For ntemp As Integer = 1 To col.Count Step 2
                                ldkl = col(ntemp)
                                result.formula = ""
                                result.result = 0
                                result.formula = PropName.DQFBCD & CTDbl(ltzThick / 1000) & PropName.DQFBTQD & CTDbl(ldkl / 1000)
                                result.result = ltzThick / 1000 + ldkl / 1000
                                resultdocol.Add(result.Copy, col(ntemp + 1), Nothing, Nothing)
                            Next
                        Else
                            result.formula = PropName.DQFBCD & CTDbl(ltzThick / 1000)
                            result.result = ltzThick / 1000

                        End If

                        ' The totalresult side repeats this with copycol2 and qdresult1.
                        If copycol2.Count > 0 Then
                            For ntemp As Integer = 1 To copycol2.Count Step 2
                                ldkl2 = copycol2(ntemp)
                                qdresult1.formula = ""
                                qdresult1.result = 0
                                qdresult1.formula = PropName.DQFBCD & CTDbl(ltzThick / 1000) & PropName.DQFBTQD & CTDbl(ldkl2 / 1000)
                                qdresult1.result = ltzThick / 1000 + ldkl2 / 1000
                                qdresultdocol.Add(qdresult1.Copy, copycol2(ntemp + 1), Nothing, Nothing)
                            Next
                        Else
                            qdresult1.formula = PropName.DQFBCD & CTDbl(ltzThick / 1000)
                            qdresult1.result = ltzThick / 1000
                        End If
                    End If
                    If qdresultdocol.Count > 0 Then

                        totalresult.Add(qdresultdocol, item2, Nothing, Nothing)
                    Else
                        totalresult.Add(qdresult1, item2, Nothing, Nothing)
                    End If

                    If col.Count > 0 Then
                        QDresult.Add(resultdocol, item2, Nothing, Nothing)
                    Else
                        QDresult.Add(result, item2, Nothing, Nothing)
                    End If
                ' Counts the element as one unit in both collections.
                Case PropName.DQL '地圈梁
                    result.formula = "1"
                    result.result = 1
                    totalresult.Add(result, item2, Nothing, Nothing)
                    QDresult.Add(result, item2, Nothing, Nothing)
                ' Unmatched item names still get an entry in both collections, so every name from
                ' itemnamecol appears; result is zeroed and totalresult receives qdresult1 with
                ' only characteristic and remark set.
                Case Else '其他的
                    result.formula = ""
                    result.result = 0
                    totalresult.Add(qdresult1, item2, Nothing, Nothing)
                    QDresult.Add(result, item2, Nothing, Nothing)
            End Select

        Next
        '数据的进行分类后的，,是否保留分类后数据
        If PubModule.isQDDERule Then
            ' Each collection is first passed to GetItemResult with its own mode; GetQDResult then
            ' takes both, and GetEnterpriseResult works on QDresult. When isQDDERule is off, none
            ' of this runs.
            GetItemResult(totalresult, Mode.ZDYDE)
            GetItemResult(QDresult, Mode.ZDYQD)

            GetQDResult(totalresult, QDresult)
            GetEnterpriseResult(QDresult)
        End If
    End Sub
    ''' <summary>
    ''' Adds to colZJ the elements from the bounding-box search whose class name under CSYS is kzz,
    ''' kp, col or dl, and adds to colSlabEdge the slab edges whose CSYS is LM_XQB or HB_XQB; the
    ''' element itself is skipped by id.
    ''' </summary>
    Private Sub GetAllCGZInterElems(ByVal doc As Document, ByVal dlct As Element)
        Dim alllist As List(Of Element) = CptLib.Intersect.GetAllIntersectElemInBox(doc, dlct, False, False, False)
        ' If the search returns Nothing, no overlaps are collected and colZJ stays empty.
        If alllist Is Nothing Then Exit Sub
        Dim strTemp As String
        For Each elem As Element In alllist
            If elem.Id.IntegerValue = dlct.Id.IntegerValue Then Continue For
            ' A slab edge with any other CSYS value, or none, is skipped entirely; a matching one
            ' is kept in colSlabEdge and still goes through the class-name test below.
            If TypeOf elem Is SlabEdge Then '自定义斜墙边放在斜墙内部统一处理
                Dim edgecsys As String = GetProperValue(elem, doc, PropName.CSYS)
                If edgecsys Is Nothing OrElse (edgecsys <> PropName.LM_XQB AndAlso edgecsys <> PropName.HB_XQB) Then
                    Continue For
                Else
                    colSlabEdge.Add(elem)
                End If
            End If
            strTemp = GetComponentClassName(elem, elem.Document, PropName.CSYS)
            If strTemp = PropName.kzz OrElse strTemp = PropName.kp OrElse strTemp = PropName.col OrElse strTemp = PropName.dl Then
                ' When both elements of an overlapping pair are calculated here, only the one with
                ' the higher id collects the other: for ids 5 and 9, element 9 adds 5 but 5 skips
                ' 9, so their overlap is deducted from one element only. This test uses curEle
                ' while the self test uses dlct, and Calc passes the same element for both.
                If elem.Id.IntegerValue <= curEle.Id.IntegerValue Then
                    colZJ.Add(elem)
                End If
            End If
        Next
    End Sub

End Class
