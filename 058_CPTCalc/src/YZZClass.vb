' Works out quantity results for the current element. Calc clears colZJ, fills it with
' intersecting elements, then runs CalcYZZ. CalcYZZ reads the element's lengths, section sizes and
' material data and builds one characteristic string. For each item name it fills CalcResult
' entries and adds them to colDE and colQD under that name, then passes both collections on. colZJ
' is shared state, so it must be filled before CalcYZZ reads it in the deduction case.
Imports Autodesk.Revit.DB
Imports CptLib
Imports RevitLib

Public Class YZZClass
    Inherits BasicClass
    Public Shared MFno As Integer = 930
    ''' <summary>
    ''' The order is fixed: colZJ is replaced with an empty Collection before GetAllCGZInterElems
    ''' fills it, so elements from an earlier call never carry over into CalcYZZ.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)
        colZJ = New Collection
        GetAllCGZInterElems(curEle.Document, curEle)
        CalcYZZ()
    End Sub
    Private Sub CalcYZZ()

        Dim tkLength As Double = 0   '台口线长
        Dim tkLength1 As Double = 0   '台口线长1
        Dim tkLength2 As Double = 0   '台口线长2
        ' The three lengths come back by reference and are divided by 1000 wherever they reach a
        ' formula or result.
        GetYZZLength(curEle, tkLength, tkLength1, tkLength2)

        Dim fSectionLength, fSectionWidth, fHeight, fSectionArea As Double
        ' fSectionArea is later divided by 1000 twice, while the length, width and height are
        ' divided once.
        GetYZZWidthLengthArea(curEle, fSectionLength, fSectionWidth, fHeight, fSectionArea)

        Dim TQDleftMatno As Integer = -1
        Dim TQDrightMatno As Integer = -1
        Dim TQDmatname As String = String.Empty
        Dim TQDstrength As String = ""
        ' If GetTQD does not assign the material numbers, name and strength, they keep these
        ' initial values of -1 and empty for every later call.
        GetTQD(curEle, PubConstString.C_matname_concrete, TQDleftMatno, TQDrightMatno, TQDmatname, TQDstrength)
        Dim bIsMs As Boolean = IsMs(TQDmatname)
        Dim colListName As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim colDE As New Collection
        Dim colQD As New Collection
        Dim comClassName As String = ElevationLib.MemoryProperDataClass.CurType '构件
        Dim classifyresult As String = String.Empty
        Dim varlocation As String = ""
        ' varlocation starts empty and goes through each AddCharacteristic, AddTQDCharacteristic
        ' and AddAnnotation call. The final string becomes the characteristic of every result
        ' built in the loop.
        AddCharacteristic(curEle, varlocation)

        ' For example, a height of 300 gives 300 * 2 / 1000 = 0.6.
        AddCharacteristic(PubDataConstant.C_SJCmodel, CTDbl(fHeight * 2 / 1000), varlocation)
        ' Both first lengths must be positive to be summed. Otherwise tkLength2 alone is used. For
        ' example, 1200 and 800 give 2, while 0 and 800 fall back to tkLength2, such as 2500,
        ' which gives 2.5.
        If tkLength > 0 AndAlso tkLength1 > 0 Then
            AddCharacteristic(PubDataConstant.C_PreclusionLengthZi, CTDbl((tkLength + tkLength1) / 1000), varlocation)
        Else
            AddCharacteristic(PubDataConstant.C_PreclusionLengthZi, CTDbl(tkLength2 / 1000), varlocation)
        End If
        AddTQDCharacteristic(TQDleftMatno, TQDrightMatno, bIsMs, TQDstrength, varlocation)
        AddAnnotation(curEle, varlocation)
        ' Two results with the same characteristic and remark are made for each name. curResult2
        ' only reaches a collection in the C_LBPreclusionDE case.
        For Each baseitemname As String In colListName
            Dim curResult As New CalcResult With {
                .characteristic = varlocation,
                .remark = GetRemark(curEle, curValue.cptClass, baseitemname)
            }
            Dim curResult2 As New CalcResult With {
                .characteristic = varlocation,
                .remark = GetRemark(curEle, curValue.cptClass, baseitemname)
            }
            ' Every case adds under the key baseitemname, so a name that appears twice in
            ' colListName makes Collection.Add throw on the duplicate key.
            Select Case baseitemname
                Case PubDataConstant.C_LBPreclusionName 'ZJ
                    ' If the depth text is not numeric, Thick stays 0 and this item's result is 0.
                    Dim ThickString As String = RevitDBOClass.GetProperValue(curEle, PubModule.m_doc, PubDataConstant.C_PreclusionDepth)
                    Dim Thick As Double = 0
                    If IsNumeric(ThickString) Then

                        ' Multiplying by 1000 here and dividing by 1000 below gives back the
                        ' property value, so "0.05" becomes 50 and then 0.05 again.
                        Thick = CDbl(ThickString) * 1000
                    End If
                    ' Length must be non-zero and width positive. Otherwise the section area is
                    ' used. For example, 600, 400 and a depth of 0.05 give 0.6 * 0.4 * 0.05 =
                    ' 0.012.
                    If fSectionLength <> 0 AndAlso fSectionWidth > 0 Then
                        curResult.formula = String.Concat(StrAreaFa, CTDbl(fSectionLength / 1000), StrMultiplication, CTDbl(fSectionWidth / 1000), StrMultiplication, CTDbl(Thick / 1000), StrResult)
                        curResult.result = fSectionLength / 1000 * fSectionWidth / 1000 * (Thick / 1000)
                    Else
                        curResult.formula = String.Concat(StrAreaFa, CTDbl(fSectionArea / 1000 / 1000), StrMultiplication, CTDbl(Thick / 1000), StrResult)
                        curResult.result = fSectionArea / 1000 / 1000 * (Thick / 1000)
                    End If
                    colDE.Add(curResult, baseitemname)
                    colQD.Add(curResult, baseitemname)
                Case PubDataConstant.C_LBPreclusionDE

                    Dim tqdleftMatno2 As Integer = TQDleftMatno
                    Dim tqdrightMatno2 As Integer = TQDrightMatno
                    Dim tqdEncrypt2 As Boolean = bIsMs
                    Dim tqdstrength2 As String = TQDstrength
                    AddTQDRemark(tqdleftMatno2, tqdrightMatno2, tqdEncrypt2, tqdstrength2, curResult)

                    ' The element's solids at fine detail are merged into one union solid. If
                    ' there are none, tmpSolid stays Nothing.
                    Dim solids() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)

                    Dim tmpSolid As Solid = Nothing
                    If Not solids Is Nothing AndAlso solids.Length > 0 Then
                        tmpSolid = Intersect.GetUnionSolid(solids)
                    End If

                    '求取相交构件的体积
                    Dim filterElem As New Collection
                    Dim solidXobj As Solid = tmpSolid
                    Dim intColl As New Collection

                    '需要考虑的构件(墙、柱、板、梁)
                    Dim rulecontainer As ArrayList = Nothing, basicItems As ArrayList = Nothing
                    ' Both lists must be set here, because Contains is called on them without a
                    ' Nothing check.
                    GetUserDefineRule(comClassName, baseitemname, rulecontainer, basicItems)
                    Dim castcolDE As New Collection
                    Dim castcolQD As New Collection

                    ' rulecontainer decides the deduction set for colDE and basicItems decides it
                    ' for colQD. Without C_RuleA, the matching set stays an empty Collection.
                    If rulecontainer.Contains(PubDataConstant.C_RuleA) Then
                        castcolDE = FilterIntersectElement(curEle, colZJ, True)
                    End If
                    If basicItems.Contains(PubDataConstant.C_RuleA) Then
                        castcolQD = FilterIntersectElement(curEle, colZJ, True)
                    End If

                    ' The volume is divided by 1000 three times. For example, 2e8 becomes 0.2.
                    Dim cutvoldeValue As Double = GetIntersectVolume(castcolDE, solidXobj, intColl, filterElem, False)
                    Dim deNetWorkVolume As Double = cutvoldeValue / 1000 / 1000 / 1000

                    ' solidXobj is set back to tmpSolid so the QD call starts from the same union
                    ' solid even if the first call changed the variable. intColl and filterElem
                    ' are not reset between the two calls.
                    solidXobj = tmpSolid
                    Dim cutvolqdValue As Double = GetIntersectVolume(castcolQD, solidXobj, intColl, filterElem)
                    Dim qdNetWorkVolume As Double = cutvolqdValue / 1000 / 1000 / 1000


                    ' Without a user-defined rule, curResult gets no formula or result here.
                    ' curResult2 below is always computed.
                    If IsUserDefineRule Then ' 有定制规则
                        If fSectionLength <> 0 AndAlso fSectionWidth > 0 Then
                            curResult.formula = String.Concat(StrAreaFa, CTDbl(fSectionLength / 1000), StrMultiplication, CTDbl(fSectionWidth / 1000), StrMultiplicationSub, CTDbl(tkLength2 / 1000), StrAccounting, CTDbl(qdNetWorkVolume))
                            ' For example, 600, 400 and 2500 with a QD deduction of 0.1 give 0.6 *
                            ' 0.4 * 2.5 - 0.1 = 0.5.
                            curResult.result = fSectionLength / 1000 * fSectionWidth / 1000 * tkLength2 / 1000 - qdNetWorkVolume
                        Else
                            curResult.formula = String.Concat(StrAreaFa, CTDbl(fSectionArea / 1000 / 1000), StrMultiplicationSub, CTDbl(tkLength2 / 1000), StrAccounting, CTDbl(qdNetWorkVolume))
                            curResult.result = fSectionArea / 1000 / 1000 * tkLength2 / 1000 - qdNetWorkVolume
                        End If
                    End If
                    curResult2.formula = ""
                    curResult2.result = 0

                    If fSectionLength <> 0 AndAlso fSectionWidth > 0 Then
                        curResult2.formula = String.Concat(StrAreaFa, CTDbl(fSectionLength / 1000), StrMultiplication, CTDbl(fSectionWidth / 1000), StrMultiplicationSub, CTDbl(tkLength2 / 1000), StrAccounting, CTDbl(deNetWorkVolume))
                        curResult2.result = fSectionLength / 1000 * fSectionWidth / 1000 * tkLength2 / 1000 - deNetWorkVolume
                    Else
                        curResult2.formula = String.Concat(StrAreaFa, CTDbl(fSectionArea / 1000 / 1000), StrMultiplicationSub, CTDbl(tkLength2 / 1000), StrAccounting, CTDbl(deNetWorkVolume))
                        curResult2.result = fSectionArea / 1000 / 1000 * tkLength2 / 1000 - deNetWorkVolume
                    End If
                    ' colDE receives the result deducted by the DE set, and colQD receives the one
                    ' deducted by the QD set.
                    colDE.Add(curResult2, baseitemname)
                    colQD.Add(curResult, baseitemname)
                Case PubDataConstant.C_LBPreclusionQD
                    Dim tqdleftMatno2 As Integer = TQDleftMatno
                    Dim tqdrightMatno2 As Integer = TQDrightMatno
                    Dim tqdEncrypt2 As Boolean = bIsMs
                    Dim tqdstrength2 As String = TQDstrength
                    AddTQDRemark(tqdleftMatno2, tqdrightMatno2, tqdEncrypt2, tqdstrength2, curResult)  '分部分项计算

                    If IsUserDefineRule Then '有定制规则
                        '分部分项定制规则不考虑扣减
                        If fSectionLength <> 0 AndAlso fSectionWidth > 0 Then
                            ' The only difference from the DE case is that no intersect volume is
                            ' subtracted.
                            curResult.formula = String.Concat(StrAreaFa, CTDbl(fSectionLength / 1000), StrMultiplication, CTDbl(fSectionWidth / 1000), StrMultiplicationSub, CTDbl(tkLength2 / 1000))
                            curResult.result = fSectionLength / 1000 * fSectionWidth / 1000 * tkLength2 / 1000
                        Else
                            curResult.formula = String.Concat(StrAreaFa, CTDbl(fSectionArea / 1000 / 1000), StrMultiplicationSub, CTDbl(tkLength2 / 1000))
                            curResult.result = fSectionArea / 1000 / 1000 * tkLength2 / 1000
                        End If
                    End If
                    colDE.Add(curResult, baseitemname)
                    colQD.Add(curResult, baseitemname)
                Case PubDataConstant.C_LBPreclusionPeriphery
                    If IsUserDefineRule Then '有定制规则
                        ' This uses the same choice of length as the characteristic above, so the
                        ' result matches the length recorded there.
                        If tkLength > 0 AndAlso tkLength1 > 0 Then
                            curResult.formula = String.Concat(StrHbraceleft, CTDbl(tkLength / 1000), "+", CTDbl(tkLength1 / 1000))
                            curResult.result = tkLength / 1000 + tkLength1 / 1000
                        Else
                            curResult.formula = String.Concat(StrHbraceleft, CTDbl(tkLength2 / 1000))
                            curResult.result = tkLength2 / 1000
                        End If
                    End If
                    colDE.Add(curResult, baseitemname)
                    colQD.Add(curResult, baseitemname)
                Case PubDataConstant.C_LBPreclusionTimes
                    ' This item is always counted as exactly 1.
                    curResult.formula = PubConstString.C_TimesString
                    curResult.result = 1
                    colDE.Add(curResult, baseitemname)
                    colQD.Add(curResult, baseitemname)
                Case Else
                    ' Names with no case of their own still get an entry with an empty formula and
                    ' 0, so both collections hold one entry for each name.
                    curResult.formula = ""
                    curResult.result = 0
                    colDE.Add(curResult, baseitemname)
                    colQD.Add(curResult, baseitemname)
            End Select

        Next

        ' When this flag is off, colDE and colQD are built but not passed on.
        If PubModule.isQDDERule Then '分部分项
            GetItemResult(colDE, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colQD, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colDE, colQD)  '分部分项
            GetEnterpriseResult(colQD)  '企业定额
        End If

    End Sub
    ''' <summary>
    ''' dlct is compared with Me.curEle below. Calc passes curEle, so both refer to the same
    ''' element.
    ''' </summary>
    Private Sub GetAllCGZInterElems(doc As Document, dlct As Element)


        ' The three False arguments to GetAllIntersectElemInBox are passed exactly as written
        ' here.
        Dim zjlist As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, dlct, False, False, False)

        If Not zjlist Is Nothing Then
            For Each el As Element In zjlist
                ' The element itself is skipped, so it is never deducted from its own volume.
                If el.Id.IntegerValue <> dlct.Id.IntegerValue Then
                    If TypeOf el Is Autodesk.Revit.DB.SlabEdge Then
                        Dim perty1 As String = RevitLib.RevitDBOClass.GetProperValue(el, doc, "构件分类")
                        ' A SlabEdge is kept only when its "构件分类" value is "压顶" or "女儿墙". A
                        ' Nothing value is skipped. A kept edge also goes on to the class-name
                        ' test below.
                        If perty1 Is Nothing OrElse (perty1 <> "压顶" AndAlso perty1 <> "女儿墙") Then
                            Continue For
                        End If
                        colSlabEdge.Add(el)
                    End If
                    Dim resultstrstr1 As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(el, el.Document, "构件分类") '取智能构件
                    ' Only elements whose class name matches one of these four constants can be
                    ' added to colZJ.
                    If resultstrstr1 = PubDataConstant.C_LBZjName OrElse resultstrstr1 = PubDataConstant.C_LBZuName OrElse resultstrstr1 = PubDataConstant.C_LBBeamName OrElse  'J ZU L
                       resultstrstr1 = PubConstString.C_LBPlateName Then
                        ' Only elements whose id is not greater than the current element's are
                        ' kept. An element with a higher id is never added to colZJ here.
                        If el.Id.IntegerValue <= Me.curEle.Id.IntegerValue Then
                            colZJ.Add(el)
                        End If
                    End If
                End If
            Next
        End If
    End Sub
End Class
