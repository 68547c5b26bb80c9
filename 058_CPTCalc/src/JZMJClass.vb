' Computes building-area quantities for the current Revit element and hands them on as
' formula/result records. It starts from the element's plan area in square millimetres and two
' optional element parameters: a multiplying factor and a directly entered amount to add. It also
' takes a storey height from where the element's solid sits among the project levels. For each
' item name configured for the current type, it builds two records: one goes into a "default"
' collection and the other into an "XDGL" collection. Calc runs the position step first and then
' the calculation; the collections are passed to the base-class result routines only when
' isQDDERule is set.
Imports Autodesk.Revit.DB
Imports CPTCalc.XmlUse
Imports CptLib
Imports ElevationLib
Imports Rvt = RevitLib.RevitDBOClass

''' <summary>
''' Relies on state not declared here, such as curEle, m_doc, CurGraphy, listProjectFloorLevel and
''' the rule flags and thresholds, so those must be ready before Calc runs.
''' </summary>
Public Class JZMJClass : Inherits BaseGraphy
    Public Shared MFno As Int32 = 703

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Calc()
        SetPosValue(True)
        Me.CalcJZMJ()
    End Sub

    Private Function GetXs() As Double
        Dim vReturn As Double

        ' A missing, empty or non-numeric value falls back to 1, so the area passes through
        ' unscaled. A value of "0.5" halves every area-based result.
        Dim str As String = Rvt.GetProperValue(Me.curEle, m_doc, cyanParameter)
        If Not str Is Nothing AndAlso str.Length > 0 AndAlso IsNumeric(str) Then
            vReturn = CDbl(str)
        Else
            vReturn = 1
        End If
        Return vReturn
    End Function


    Private Function GetMJZJ() As Double
        Dim vReturn As Double

        ' Unlike the factor, this falls back to 0 because it is added to the total rather than
        ' multiplied into it.
        Dim str As String = Rvt.GetProperValue(Me.curEle, m_doc, cyanmjzj)
        If Not str Is Nothing AndAlso str.Length > 0 AndAlso IsNumeric(str) Then
            vReturn = CDbl(str)
        Else
            vReturn = 0
        End If
        Return vReturn
    End Function

    '计算建筑面积
    Private Sub CalcJZMJ()
        Dim area As Double = 0
        If TypeOf Me.curEle Is FilledRegion Then
            ' HOST_AREA_COMPUTED is in internal square feet, and multiplying by 304.8 squared
            ' converts it to square millimetres to match CalcArea. For example, 10 ft² becomes
            ' 929,030.4 mm².
            area = Me.curEle.Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble * 304.8 * 304.8
        Else
            area = Me.CurGraphy.CalcArea() '平方毫米
        End If

        ' Storey height in millimetres. It stays 0 when there is no solid or fewer than two
        ' levels, so the mianjichijiao case then yields nothing unless ZHJSJCGCondition is
        ' negative.
        Dim splfcd As Double = 0
        Dim extrasolid As Autodesk.Revit.DB.Solid = CalcGeometry3D.ExtraSolid1(Me.curEle)
        If extrasolid IsNot Nothing Then
            ' This is the Z of the first face at parameter (0,0), in internal feet, compared
            ' directly with Level.Elevation, which is also in feet. The 0.1 tolerance is therefore
            ' 30.48 mm.
            Dim leftbound As Double = extrasolid.Faces(0).Evaluate(New UV(0, 0)).Z
            If listProjectFloorLevel.Count >= 2 Then
                If listProjectFloorLevel.Count = 2 Then
                    ' With exactly two levels, the gap between them is used wherever the element
                    ' sits.
                    splfcd = (listProjectFloorLevel.Item(1).Elevation - listProjectFloorLevel.Item(0).Elevation) * 304.8
                ElseIf leftbound < listProjectFloorLevel.Item(0).Elevation OrElse Math.Abs(leftbound - listProjectFloorLevel.Item(0).Elevation) < 0.1 Then
                    ' An element at or below the first level takes the first gap, read in list
                    ' order.
                    splfcd = (listProjectFloorLevel.Item(1).Elevation - listProjectFloorLevel.Item(0).Elevation) * 304.8
                ElseIf leftbound > listProjectFloorLevel.Item(listProjectFloorLevel.Count - 1).Elevation OrElse Math.Abs(leftbound - listProjectFloorLevel.Item(listProjectFloorLevel.Count - 1).Elevation) < 0.1 Then
                    ' An element at or above the last level takes the gap between the last two
                    ' entries.
                    splfcd = (listProjectFloorLevel.Item(listProjectFloorLevel.Count - 1).Elevation - listProjectFloorLevel.Item(listProjectFloorLevel.Count - 2).Elevation) * 304.8
                Else
                    ' Finds the first level above leftbound and uses its gap to the previous
                    ' entry. With levels at 0, 3000 and 6000 mm and leftbound at 12 ft (about 3658
                    ' mm), j=1 matches and splfcd is 3000. The walk treats the list as ordered by
                    ' ascending elevation.
                    For j As Integer = 0 To listProjectFloorLevel.Count - 2
                        Dim leftlevel As Level = listProjectFloorLevel.Item(j)
                        Dim rightlevel As Level = listProjectFloorLevel.Item(j + 1)
                        If leftbound < rightlevel.Elevation Then
                            splfcd = (rightlevel.Elevation - leftlevel.Elevation) * 304.8
                            Exit For
                        End If
                    Next
                End If
            End If
        End If


        '最大高度

        Dim SFTSGCmeth As CptLib.CalcMethod = Me.GetMethodValue(cgreenzdgd) ''是否统计突出物高度
        ' Each method is read twice, once plain and once through the QD variant. Their modes are
        ' compared in the mianjichijiao case.
        Dim JDMJSJCGCmeth As CptLib.CalcMethod = Me.GetMethodValue(cgreenMianJi) ''是否计算室内地面到室外地面的高度
        Dim SFTSGCQDmeth As CptLib.CalcMethod = Me.GetMethodQDValue(cgreenzdgd) ''是否统计突出物高度
        Dim JDMJSJCGCQDmeth As CptLib.CalcMethod = Me.GetMethodQDValue(cgreenMianJi) ''是否计算室内地面到室外地面的高度

        '折算系数

        Dim XsValue As Double = GetXs()
        Dim MjzjValue As Double = GetMJZJ() '勾选建筑面积直接输入

        ''规则信息
        Dim rulecoll As New Collection
        Dim rulecollText As New Collection

        ' Dividing by 1000 twice turns mm² into m², so 2,500,000 becomes 2.5. Collection.Add
        ' throws on a repeated key, so these ChildItem keys must differ.
        rulecoll.Add(area / 1000.0 / 1000, ChildItem.mianjiNode)
        rulecollText.Add(CTDbl(area / 1000.0 / 1000), ChildItem.mianjiNode)
        rulecoll.Add(area / 1000.0 / 1000, ChildItem.mianjipingfang)
        rulecollText.Add(CTDbl(area / 1000.0 / 1000), ChildItem.mianjipingfang)
        rulecoll.Add(XsValue, ChildItem.xishuNode)
        rulecollText.Add(CTDbl(XsValue), ChildItem.xishuNode)
        '增加特性信息
        Dim extrainfocoll As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim defaultvalue As Collection = New Collection
        Dim XDGLvalue As Collection = New Collection
        Dim maxcomponettype As String = MemoryProperDataClass.CurType
        Dim maxcomponetinsnname As String = String.Empty
        Dim ExtraCharacter As String = ""
        ' Both calls receive ExtraCharacter, which every record below then uses as its
        ' characteristic text.
        AddCharacteristic(Me.curEle, ExtraCharacter)
        AddAnnotation(Me.curEle, ExtraCharacter)
        Dim str As String
        ' Each name must be unique, because it is the key for both output collections and a repeat
        ' would make Add throw.
        For Each str In extrainfocoll
            ' rulevalue ends up in XDGLvalue and rulevalueQD in defaultvalue. The two are built
            ' side by side so each collection gets its own record.
            Dim rulevalue As New CptLib.CalcResult With {.characteristic = ExtraCharacter, .remark = GetRemark(Me.curEle, Me.curValue.cptClass, str)}

            Dim rulevalueQD = New CalcResult With {.characteristic = ExtraCharacter, .remark = GetRemark(Me.curEle, Me.curValue.cptClass, str)}

            ' The deduction collection is created fresh for each item, so deductions never carry
            ' over between items.
            Dim dedectioncoll As New Collection()

            Select Case str
                Case ChildItem.mianjizje
                    If IsUserDefineRule = True Then  '自定义规则
                        ' With area 2,500,000 mm², factor 0.5 and a direct input of 10, the result
                        ' is 1.25 + 10 = 11.25. Without a user-defined rule, both records keep
                        ' their initial values.
                        rulevalue.formula = ChildItem.mianjipingfang & "(" & CTDbl(area / 1000.0 / 1000) & ")" & ChildItem.xishuNode & "(" & CTDbl(XsValue) & ")" & ChildItem.mjzjfg & "(" & CTDbl(MjzjValue)
                        rulevalue.result = area * XsValue / 1000 / 1000 + MjzjValue
                        rulevalueQD.formula = ChildItem.mianjipingfang & "(" & CTDbl(area / 1000.0 / 1000) & ")" & ChildItem.xishuNode & "(" & CTDbl(XsValue) & ")" & ChildItem.mjzjfg & "(" & CTDbl(MjzjValue)
                        rulevalueQD.result = area * XsValue / 1000 / 1000 + MjzjValue
                    End If
                    ' Only the record bound for defaultvalue goes through the deduction check
                    ' here.
                    GetDedectionsCheckContent(Me.curEle, dedectioncoll, MemoryProperDataClass.CurType, str, rulevalueQD)
                    defaultvalue.Add(rulevalueQD, str)
                    XDGLvalue.Add(rulevalue, str)

                Case ChildItem.mianjipingfang
                    Dim bfstylesResult As Collection = New Collection
                    Dim qdbfstylesResult As Collection = New Collection
                    '异型分档信息
                    If isQDDERule Then
                        Dim qdfenditems As Collection = Nothing
                        Dim qdjishends As Collection = Nothing

                        ' This overload fills two collections. Each is a flat run of pairs: a
                        ' height value at an odd index followed by the key for that result at the
                        ' next index.
                        Me.GetItemAddValue(
                                    MemoryProperDataClass.CurType, str, ChildItem.guizetishi,
                                    qdfenditems, qdjishends
                                )

                        Dim qdbfstyles As Collection = New Collection
                        '分档
                        If qdfenditems.Count > 0 Then

                            Dim pt As Integer
                            ' Steps by 2 to read each value/key pair. qdbfstyles caches the result
                            ' per height value, so a repeated height reuses the first computed
                            ' record instead of recomputing it.
                            For pt = 1 To qdfenditems.Count Step 2

                                If qdbfstyles.Contains(qdfenditems(pt)) Then
                                    rulevalueQD = CType(qdbfstyles(qdfenditems(pt)), CptLib.CalcResult).Copy
                                    qdbfstylesResult.Add(rulevalueQD.Copy, qdfenditems(pt + 1))

                                Else
                                    Dim FsValue As Double = qdfenditems(pt)

                                    rulevalueQD.formula = ChildItem.mianjipingfang & "(" & CTDbl(area / 1000.0 / 1000) & ")" & ChildItem.xishuNode & "(" & CTDbl(XsValue) & ")" & ChildItem.gaodudingzhiNode & "(" & CTDbl(FsValue / 1000)
                                    ' Area times factor times height, divided by 10⁹, gives cubic
                                    ' metres. For example, 2.5 m² × 1 × 3000 mm gives 7.5.
                                    rulevalueQD.result = area * XsValue * FsValue / 1000 / 1000 / 1000
                                    ' A zero or negative result is stored as an empty formula with
                                    ' 0 rather than as a negative quantity.
                                    If rulevalueQD.result <= 0 Then
                                        rulevalueQD.formula = ""
                                        rulevalueQD.result = 0
                                    End If
                                    qdbfstylesResult.Add(rulevalueQD.Copy, qdfenditems(pt + 1))
                                    qdbfstyles.Add(rulevalueQD.Copy, qdfenditems(pt))

                                End If

                            Next

                        End If

                        ' This second list shares the qdbfstyles cache with the first. A height
                        ' already computed above is copied, not rebuilt.
                        If qdjishends.Count > 0 Then
                            Dim pt As Integer
                            For pt = 1 To qdjishends.Count Step 2

                                If qdbfstyles.Contains(qdjishends(pt)) Then
                                    rulevalue = CType(qdbfstyles(qdjishends(pt)), CptLib.CalcResult).Copy
                                    bfstylesResult.Add(rulevalue.Copy, qdjishends(pt + 1))
                                Else
                                    Dim FsValue As Double = qdjishends(pt)

                                    rulevalue.formula = ChildItem.mianjipingfang & "(" & CTDbl(area / 1000.0 / 1000) & ")" & ChildItem.xishuNode & "(" & CTDbl(XsValue) & ")" & ChildItem.gaodudingzhiNode & "(" & CTDbl(FsValue / 1000)
                                    rulevalue.result = area * XsValue * FsValue / 1000 / 1000 / 1000
                                    If rulevalue.result <= 0 Then
                                        rulevalue.formula = ""
                                        rulevalue.result = 0
                                    End If
                                    bfstylesResult.Add(rulevalue.Copy, qdjishends(pt + 1))
                                    qdbfstyles.Add(rulevalue.Copy, qdjishends(pt))
                                End If
                            Next
                        End If

                        ' Each output slot for this item holds a keyed collection of results
                        ' rather than a single record.
                        defaultvalue.Add(qdbfstylesResult, str)
                        XDGLvalue.Add(bfstylesResult, str)
                        ' Skips the non-QDDE path below, which would otherwise add a second entry
                        ' under the same key and throw.
                        Continue For
                    End If

                    Dim pt1 As Integer = 0
                    '分档信息
                    Dim qdbfqdele1 As Collection = Me.GetQDAddValue(
                                                        MemoryProperDataClass.CurType, str, ChildItem.guizetishi
                                                    )
                    Dim pt2 As Integer = 0
                    Dim qdbfqdele2 As Collection = Me.GetItemAddValue(
                                                        MemoryProperDataClass.CurType, str, ChildItem.guizetishi
                                                    )
                    If qdbfqdele1.Count > 0 Then

                        Dim pt As Integer
                        For pt = 1 To qdbfqdele1.Count Step 2

                            ' The height is stored in an Integer, so a fractional value is rounded
                            ' to a whole millimetre before use.
                            pt1 = qdbfqdele1(pt)

                            rulevalue.formula = ""
                            rulevalue.result = 0

                            rulevalue.formula = ChildItem.mianjipingfang & "(" & CTDbl(area / 1000.0 / 1000) & ")" & ChildItem.xishuNode & "(" & CTDbl(XsValue) & ")" & ChildItem.gaodudingzhiNode & "(" & CTDbl(pt1 / 1000)
                            rulevalue.result = area * XsValue * pt1 / 1000 / 1000 / 1000
                            GetDedectionsCheckContent(Me.curEle, dedectioncoll, MemoryProperDataClass.CurType, str, rulevalue)

                            ' The same record object is rewritten on each pass, so a Copy is
                            ' stored to keep each entry independent. Unlike the QDDE path, results
                            ' here are not clamped at zero.
                            bfstylesResult.Add(rulevalue.Copy, qdbfqdele1(pt + 1))
                        Next
                    End If

                    If qdbfqdele2.Count > 0 Then

                        Dim pt As Integer
                        For pt = 1 To qdbfqdele2.Count Step 2

                            pt2 = qdbfqdele2(pt)
                            rulevalueQD.formula = ""
                            rulevalueQD.result = 0
                            rulevalueQD.formula = ChildItem.mianjipingfang & "(" & CTDbl(area / 1000.0 / 1000) & ")" & ChildItem.xishuNode & "(" & CTDbl(XsValue) & ")" & ChildItem.gaodudingzhiNode & "(" & CTDbl(pt2 / 1000)
                            rulevalueQD.result = area * XsValue * pt2 / 1000 / 1000 / 1000
                            GetDedectionsCheckContent(Me.curEle, dedectioncoll, MemoryProperDataClass.CurType, str, rulevalueQD)

                            qdbfstylesResult.Add(rulevalueQD.Copy, qdbfqdele2(pt + 1))
                        Next
                    End If

                    defaultvalue.Add(qdbfstylesResult, str)
                    XDGLvalue.Add(bfstylesResult, str)

                Case ChildItem.mianjidixiaceng
                    If IsUserDefineRule = True Then '自定义规则
                        rulevalue.formula = ChildItem.mianjipingfang & "(" & CTDbl(area / 1000.0 / 1000) & ")" & ChildItem.xishuNode & "(" & CTDbl(XsValue)
                        rulevalue.result = area * XsValue / 1000 / 1000
                        rulevalueQD.formula = CTDbl(area / 1000.0 / 1000) & ChildItem.xishuNode & "(" & CTDbl(XsValue)
                        rulevalueQD.result = area * XsValue / 1000 / 1000
                    End If
                    ' Only rulevalue gets the deduction check in this case, while rulevalueQD is
                    ' stored as built.
                    GetDedectionsCheckContent(Me.curEle, dedectioncoll, MemoryProperDataClass.CurType, str, rulevalue)

                    defaultvalue.Add(rulevalueQD, str)
                    XDGLvalue.Add(rulevalue, str)

                Case ChildItem.mianjichijiao
                    ' Runs only when the storey height exceeds the ZHJSJCGCondition threshold.
                    ' Otherwise neither collection receives an entry for this item.
                    If splfcd > ZHJSJCGCondition Then

                        ' When the plain and QD modes agree for both methods, a single record is
                        ' computed and the same object is added to both collections.
                        If SFTSGCmeth.mode = SFTSGCQDmeth.mode AndAlso JDMJSJCGCmeth.mode = JDMJSJCGCQDmeth.mode Then

                            rulevalue.formula = ChildItem.mianjipingfang & "(" & CTDbl(area / 1000.0 / 1000) & ")" & ChildItem.xishuNode & "(" & CTDbl(XsValue)
                            rulevalue.result = area * XsValue / 1000 / 1000

                            Dim addfloortmp As Integer = 0

                            ' GetAddfloor sets addfloortmp and returns the text appended to the
                            ' remark. If ZHJSJZJCCondition is 0 or less, addfloortmp stays 0.
                            If ZHJSJZJCCondition > 0 Then
                                rulevalue.remark &= GetAddfloor(splfcd, ZHJSJCGCondition, ZHJSJZJCCondition, JDMJSJCGCmeth.mode, addfloortmp) & "米"
                                rulevalue.characteristic = ExtraCharacter & ",另附加一层" & CStr(addfloortmp) & "层" ''生成特性值
                            End If

                            ' In genjujianzhufan mode the area is multiplied by the extra-floor
                            ' count. For example, 2.5 m² with 2 floors gives 5, and with
                            ' addfloortmp left at 0 the result is 0.
                            If SFTSGCmeth.mode = ChildItem.genjujianzhufan Then
                                rulevalue.formula = ChildItem.mianjichengshouceng & ChildItem.wboLeft & rulevalue.formula & ChildItem.wboRight & ChildItem.renzikongge & addfloortmp
                                rulevalue.result *= addfloortmp
                            End If

                            GetDedectionsCheckContent(Me.curEle, dedectioncoll, MemoryProperDataClass.CurType, str, rulevalue)
                            defaultvalue.Add(rulevalue, str)
                            XDGLvalue.Add(rulevalue, str)
                        Else
                            ' The modes differ here, so each record is built separately. The
                            ' defaultvalue record uses the plain modes and the XDGLvalue record
                            ' uses the QD modes.
                            rulevalueQD.formula = ChildItem.mianjipingfang & "(" & CTDbl(area / 1000.0 / 1000) & ")" & ChildItem.xishuNode & "(" & CTDbl(XsValue)
                            rulevalueQD.result = area * XsValue / 1000 / 1000

                            Dim addfloortmp As Integer = 0

                            If ZHJSJZJCCondition > 0 Then
                                rulevalueQD.remark &= GetAddfloor(splfcd, ZHJSJCGCondition, ZHJSJZJCCondition, JDMJSJCGCmeth.mode, addfloortmp) & "米"
                                rulevalueQD.characteristic = ExtraCharacter & ",另附加一层" & CStr(addfloortmp) & "层" ''生成特性值
                            End If

                            If SFTSGCmeth.mode = ChildItem.genjujianzhufan Then
                                rulevalueQD.formula = ChildItem.mianjichengshouceng & ChildItem.wboLeft & rulevalueQD.formula & ChildItem.wboRight & ChildItem.renzikongge & addfloortmp
                                rulevalueQD.result = rulevalueQD.result * addfloortmp
                            End If

                            rulevalue.formula = ChildItem.mianjipingfang & "(" & CTDbl(area / 1000.0 / 1000) & ")" & ChildItem.xishuNode & "(" & CTDbl(XsValue)
                            rulevalue.result = area * XsValue / 1000 / 1000

                            ' Reset so the count from the first GetAddfloor call cannot carry into
                            ' the second record.
                            addfloortmp = 0

                            If ZHJSJZJCCondition > 0 Then
                                rulevalue.remark &= GetAddfloor(splfcd, ZHJSJCGCondition, ZHJSJZJCCondition, JDMJSJCGCQDmeth.mode, addfloortmp) & "米"
                                '特性值
                                rulevalue.characteristic = ExtraCharacter & ",另附加一层" & CStr(addfloortmp) & "层"  ''生成特性值
                            End If

                            If SFTSGCQDmeth.mode = ChildItem.genjujianzhufan Then
                                rulevalue.formula = ChildItem.mianjichengshouceng & ChildItem.wboLeft & rulevalue.formula & ChildItem.wboRight & ChildItem.renzikongge & addfloortmp
                                rulevalue.result = rulevalue.result * addfloortmp
                            End If

                            GetDedectionsCheckContent(Me.curEle, dedectioncoll, MemoryProperDataClass.CurType, str, rulevalue)
                            defaultvalue.Add(rulevalueQD, str)
                            XDGLvalue.Add(rulevalue, str)
                        End If
                    End If

                Case Else
                    ' Unrecognised item names are cleared and added to neither collection.
                    rulevalue.formula = ""
                    rulevalue.result = 0

            End Select
        Next
        If isQDDERule Then
            ' Each collection is finished under its own mode, then the two are combined, and
            ' XDGLvalue is finally passed to the enterprise result step.
            GetItemResult(defaultvalue, Mode.ZDYDE)
            GetItemResult(XDGLvalue, Mode.ZDYQD)
            GetQDResult(defaultvalue, XDGLvalue)
            GetEnterpriseResult(XDGLvalue)
        End If
    End Sub
End Class
