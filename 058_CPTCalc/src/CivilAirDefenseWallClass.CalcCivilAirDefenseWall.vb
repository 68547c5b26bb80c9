' Computes quantity results for one civil air defense wall element, curEle, by sorting its solids
' by graphics-style name into two poles and two girders and building a descriptor for each. For
' every module name that GetClassnameCount returns for the current type, it builds two results:
' one goes into col3DAddCheckData, which is later evaluated with Mode.ZDYDE, and the other into
' col3DDedCheckData, which is evaluated with Mode.ZDYQD. When both rule lists and the paired
' calculation methods agree, one computation serves both results; otherwise each side is computed
' from its own rule list and method. Shared inputs are all prepared before the module loop: the
' opening solid, the host wall side face, the line-foot heights, the method settings and the
' parameter collections. The collected results are processed after the loop only when isQDDERule
' is set.
Imports Autodesk.Revit.DB
Imports CptLib
Imports RevitLib
Imports ElevationLib
Imports Func

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Reads curEle, m_doc, floorParam, curValue, MemoryProperDataClass.CurType and the class-level
    ''' Col* element collections, and returns nothing. Its output is the pair of local collections
    ''' handed to GetItemResult, GetQDResult and GetEnterpriseResult at the end.
    ''' </summary>
    Private Sub CalcCivilAirDefenseWall()
        ' casing is filled from the instance solid whose style name contains 立柱, and sidingPan
        ' from the one containing 柱帽. Both go into colPole1 and feed every pole calculation below.
        Dim casing As PoleCalcInfo = Nothing
        Dim sidingPan As PoleCalcInfo = Nothing
        ' Reference solids taken from the family type geometry, matched by the same style names as
        ' the instance girders. Each is passed to GetGirderInfo together with its instance solid.
        Dim solidCasing As Solid = Nothing
        Dim soldSidingPan As Solid = Nothing

        ' girderCalcInfo comes from the instance solid styled 外罩 and girderCalcInfo1 from the one
        ' styled 挂板. From here on the two are passed to every girder calculation as a pair.
        Dim girderCalcInfo As GirderCalcInfo = Nothing
        Dim girderCalcInfo1 As GirderCalcInfo = Nothing

        ' Instance geometry at fine detail. Solids are classified only by the name of their
        ' GraphicsStyle.
        Dim sols As Solid() = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        ' Geometry of the element's family type, reached through the FamilyInstance type id. The
        ' CType cast throws if curEle is not a FamilyInstance.
        Dim typedSols As Solid() = CalcGeometry3D.GetSolids(m_doc.GetElement(CType(curEle, FamilyInstance).GetTypeId), False, ViewDetailLevel.Fine)
        ' If several type solids carry a matching style name, the last one seen is kept, because
        ' each match overwrites the variable.
        For Each solidtmp As Solid In typedSols
            Dim style As GraphicsStyle = m_doc.GetElement(solidtmp.GraphicsStyleId)

            ' Solids whose style id resolves to no GraphicsStyle are skipped, so they take part in
            ' no calculation.
            If style IsNot Nothing Then
                If (style.Name.Contains("外罩")) Then
                    solidCasing = solidtmp
                ElseIf (style.Name.Contains("挂板")) Then
                    soldSidingPan = solidtmp
                End If
            End If
        Next

        ' The type loop has to run first, because this loop passes solidCasing and soldSidingPan
        ' to GetGirderInfo. They remain Nothing if no type solid matched.
        For Each solidtmp As Solid In sols
            Dim style As GraphicsStyle = m_doc.GetElement(solidtmp.GraphicsStyleId)

            If style IsNot Nothing Then
                ' The keywords are tested in this order, so a style name that holds more than one
                ' of them is classified by the first match only.
                If (style.Name.Contains("外罩")) Then
                    girderCalcInfo = GetGirderInfo(curEle, solidtmp, solidCasing)
                ElseIf (style.Name.Contains("挂板")) Then
                    girderCalcInfo1 = GetGirderInfo(curEle, solidtmp, soldSidingPan)
                ElseIf (style.Name.Contains("立柱")) Then
                    ' Unlike the girders, the two poles are built from the instance solid alone,
                    ' with no type reference solid.
                    casing = GetPoleInfo(solidtmp)
                ElseIf (style.Name.Contains("柱帽")) Then
                    sidingPan = GetPoleInfo(solidtmp)
                End If
            End If
        Next
        '内侧的长度=上表面的（顶标高-底标高，不考虑上面的立柱）
        girderCalcInfo.zcheight = girderCalcInfo.upHeight - casing.downHeight
        ' Both girders measure down to the same casing.downHeight. For example, an upHeight of 3.2
        ' and a downHeight of 0.2 give a zcheight of 3.0. casing, girderCalcInfo and
        ' girderCalcInfo1 must have been found by the loop above, since they are dereferenced
        ' here.
        girderCalcInfo1.zcheight = girderCalcInfo1.upHeight - casing.downHeight

        ' colPole1 holds the two poles in a fixed order, casing then sidingPan. Because the key is
        ' Nothing, the items have no keys and consumers can reach them only by position or by
        ' enumeration.
        Dim colPole1 As Collection = New Collection()
        colPole1.Add(casing, Nothing)
        colPole1.Add(sidingPan, Nothing)

        ' The girder pair is kept in the same order as the poles: first the 外罩 girder, then the 挂板
        ' girder. Like colPole1, the collection has no keys.
        Dim colGirderInfo As Collection = New Collection
        colGirderInfo.Add(girderCalcInfo, Nothing)
        colGirderInfo.Add(girderCalcInfo1, Nothing)

        Dim str As String
        ' The id of an opening, read from a project parameter. An empty string leaves id as
        ' Nothing; a value that is not numeric makes CInt throw.
        str = RevitLib.RevitDBOClass.GetProperValue(curEle, m_doc, ProjectParamEnum.AirDefenseCutWallID)

        Dim id As ElementId = Nothing
        If (str <> "") Then
            id = New ElementId(CInt(str))
        End If

        Dim m_opening As Opening = Nothing
        If (Not id Is Nothing) Then
            ' The cast throws if the id refers to an element that is not an Opening. If the id
            ' resolves to no element, the result is Nothing.
            m_opening = CType(m_doc.GetElement(id), Opening)
        End If

        Dim mcne As Opening = m_opening
        Dim mcdPoint As XYZ = Nothing
        ' GetMCDSolid is called even when no opening was found, in which case mcne is Nothing.
        ' m_solidMCD is passed to every area calculation below.
        Dim m_solidMCD As Solid = GetMCDSolid(mcne, mcdPoint)

        Dim m_hostEle As Element = Nothing

        If (Not m_opening Is Nothing) Then
            ' The host of the opening supplies the side face used by the area calculations.
            ' Without an opening, both m_hostEle and m_sideFace stay Nothing and are passed on as
            ' Nothing.
            m_hostEle = m_opening.Host
        End If

        Dim m_sideFace As Face = Nothing

        If (Not m_hostEle Is Nothing) Then
            ' Only the host element's side face is taken. The volume calculations use neither this
            ' face nor the opening solid.
            m_sideFace = CalcGeometry3D.GetWallSideFace(m_hostEle)
        End If

        ' For a rectangular girder, ColGirder is narrowed to the members that intersect it and the
        ' parallel-girder parameters are derived. For any other shape, the whole ColGirder
        ' collection becomes its intersecting set.
        If (girderCalcInfo.IsRect() = True) Then
            GetMouldIntersectGirder(girderCalcInfo, ColGirder)
            GetParallelGirderParam(girderCalcInfo, ColGirder)
        Else
            girderCalcInfo.colInterGirder1 = ColGirder
        End If

        If (girderCalcInfo1.IsRect() = True) Then
            ' The second girder is treated the same way, independently of the first, so one girder
            ' can be narrowed while the other takes all of ColGirder.
            GetMouldIntersectGirder(girderCalcInfo1, ColGirder)
            GetParallelGirderParam(girderCalcInfo1, ColGirder)
        Else
            girderCalcInfo1.colInterGirder1 = ColGirder
        End If

        '外侧边都用墙体扣减
        GetMouldIntersectTwall(girderCalcInfo, ColTWall)
        GetMouldIntersectTwall(girderCalcInfo1, ColTWall)

        ' thickA goes with the first rule list and thickB with the second in the pole area
        ' calculations. Equal values are one of the conditions for sharing a single area result.
        Dim thickA As Double = 0
        Dim thickB As Double = 0

        '扔线脚高度
        Dim conditiontype As String = ProjectConditionDefineClass.projectConditionEnum.LineFootHeight
        ' When the floor's calculation conditions include LineFootHeight, GetConditionValue
        ' supplies both values. Otherwise both are set to Integer.MaxValue, which still compare
        ' equal.
        If (floorParam.calcCondition.Contains(ProjectConditionDefineClass.projectConditionEnum.LineFootHeight)) Then
            GetConditionValue(conditiontype, thickA, thickB)
        Else
            thickA = Integer.MaxValue
            thickB = Integer.MaxValue
        End If
        ' Both values are multiplied by one million. For example, a condition value of 0.02
        ' becomes 20000. The Integer.MaxValue default becomes about 2.1E15, which a Double holds
        ' without overflow.
        thickA = thickA * 1000 * 1000
        thickB = thickB * 1000 * 1000

        ' Four method settings for the first side, read by GetMethodValue. The sharing tests below
        ' compare their mode with that of the matching setting from GetMethodQDValue.
        Dim wholeGirderMethod As CalcMethod = GetMethodValue(CalcMethodEnum.StandardThickness)
        Dim yxMethod As CalcMethod = GetMethodValue(CalcMethodEnum.coverHeight)
        Dim lrjdMethod As CalcMethod = GetMethodValue(CalcMethodEnum.lrjdheight)
        Dim lrjclMethod As CalcMethod = GetMethodValue(CalcMethodEnum.lrjclwidth)

        ' The same four enums appear in the same order. So wholeGirderMethod pairs with
        ' wholeGirderQDMethod, yxMethod with yxQdMethod, lrjdMethod with lrjdqdMethod, and
        ' lrjclMethod with lrjclqdMethod.
        Dim wholeGirderQDMethod As CalcMethod = GetMethodQDValue(CalcMethodEnum.StandardThickness)
        Dim yxQdMethod As CalcMethod = GetMethodQDValue(CalcMethodEnum.coverHeight)
        Dim lrjdqdMethod As CalcMethod = GetMethodQDValue(CalcMethodEnum.lrjdheight)
        Dim lrjclqdMethod As CalcMethod = GetMethodQDValue(CalcMethodEnum.lrjclwidth)

        ' Parameter collections built from the class-level ColTYTG, ColYX and ColLJY sets.
        ' colYXParam is passed only to the two girder area calculations.
        Dim colTYTGParam As Collection = GetTYTGParam(ColTYTG)

        Dim colYXParam As Collection = GetYXParam(ColYX)

        ' Unlike the part solids, this whole-element solid is taken at medium detail, and it is
        ' used only to build colLJYParam.
        Dim m_solid As Solid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
        Dim colLJYParam As Collection = GetLJYParam(curEle, m_solid, ColLJY)

        ' The two integers start at -1 and the two strings empty. GetTQD fills them from curEle
        ' and its materialStuct parameter.
        Dim tczyT As Integer = -1
        Dim tczyL As Integer = -1
        Dim zjmT As String = String.Empty
        Dim zjmL As String = ""
        Dim liningMaterialStruct As String = RevitDBOClass.GetProperValue(curEle, m_doc, ProjectParamEnum.materialStuct)
        GetTQD(curEle, liningMaterialStruct, tczyT, tczyL, zjmT, zjmL)
        ' isLP depends on zjmT alone. It is used only by AddTQDRemark in the yangqiang case.
        Dim isLP As Boolean = IsMs(zjmT)

        ' Each entry is a module name for the current type. It chooses a case below and is also
        ' the key under which both results are stored, so a repeated name makes Collection.Add
        ' throw.
        Dim colCharacteristic As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim col3DAddCheckData As Collection = New Collection() '碰撞检测加数据集合
        Dim col3DDedCheckData As Collection = New Collection() '碰撞检测减数据集合
        Dim strLinedmaterial As String = MemoryProperDataClass.CurType

        ' characteristic is passed through AddCharacteristic and AddAnnotation once, and is then
        ' placed in every result created in the loop.
        Dim characteristic As String = ""
        AddCharacteristic(curEle, characteristic)
        AddAnnotation(curEle, characteristic)

        For Each temp As String In colCharacteristic
            ' New check collections for this module. Each branch replaces them again before it
            ' calls a calculation, so every calculation starts from an empty collection.
            Dim col3DAddCheckData1 As Collection = New Collection() '碰撞检测加数据集合
            Dim col3DDedCheckData1 As Collection = New Collection() '碰撞检测减数据集合
            ' Two results per module: calcResultInfo ends in col3DAddCheckData and calcResultInfo1
            ' in col3DDedCheckData. Both start with the same characteristic and the remark from
            ' GetRemark, which the CG cases overwrite.
            Dim calcResultInfo As New CalcResult With {.characteristic = characteristic,
                .remark = GetRemark(curEle, curValue.cptClass, temp)}
            Dim calcResultInfo1 As New CalcResult With {.characteristic = characteristic,
                .remark = GetRemark(curEle, curValue.cptClass, temp)}
            Select Case temp
                Case ModuleName.yangqiang
                    ' Only yangqiang adds the TQD remark. Apart from this call, it runs the same
                    ' steps as qiangjiao.
                    AddTQDRemark(tczyT, tczyL, isLP, zjmL, calcResultInfo, calcResultInfo1)

                    '挡土墙  当底标高小于内外侧筋翻边的顶标高。按内侧算、按墙算防裂筋槽
                    If isQDDERule Then
                        ' This case records results only when isQDDERule is set. Otherwise the
                        ' module adds nothing to either collection.
                        Dim colRul1 As ArrayList = Nothing, colRul2 As ArrayList = Nothing
                        ' GetUserDefineRule fills colRul1 and colRul2, and its Boolean result
                        ' chooses the path. When True, only colRul1 is evaluated, and the same
                        ' volume and formula go to both results. When False, colRul1 feeds the
                        ' first result and colRul2 the second, each with its own check collection.
                        If (GetUserDefineRule(SuperiorDefineMemory.fsq, VolDefineMemory.depthVol & VolDefineMemory.Sum, colRul1, colRul2)) Then
                            Dim vol As Double = 0
                            Dim formula As String = ""
                            col3DAddCheckData1 = New Collection
                            CalcRfqPoleVol(casing, sidingPan, colRul1, vol, formula, col3DAddCheckData1, temp)
                            calcResultInfo.result = vol
                            calcResultInfo.formula = formula
                            calcResultInfo1.result = vol
                            calcResultInfo1.formula = formula
                            ' On the shared path, both results take their check content from the
                            ' same collection.
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        Else
                            Dim vol As Double = 0
                            Dim vol1 As Double = 0
                            Dim formula As String = ""
                            Dim formula1 As String = ""
                            col3DAddCheckData1 = New Collection()
                            col3DDedCheckData1 = New Collection()
                            ' Both pole volumes use the same casing and sidingPan, so any
                            ' difference between the two results comes only from colRul1 versus
                            ' colRul2.
                            CalcRfqPoleVol(casing, sidingPan, colRul1, vol, formula, col3DAddCheckData1, temp)
                            CalcRfqPoleVol(casing, sidingPan, colRul2, vol1, formula1, col3DDedCheckData1, temp)
                            calcResultInfo.result = vol
                            calcResultInfo.formula = formula
                            calcResultInfo1.result = vol1
                            calcResultInfo1.formula = formula1
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DDedCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        End If
                        Dim colRul3 As ArrayList = Nothing, colRul4 As ArrayList = Nothing
                        ' The girder step makes its shared-or-split choice independently of the
                        ' pole step. One step can therefore be shared while the other is split.
                        If (GetUserDefineRule(SuperiorDefineMemory.bg, VolDefineMemory.depthVol & VolDefineMemory.Sum, colRul3, colRul4)) Then
                            Dim vol2 As Double = 0
                            Dim formula2 As String = ""
                            col3DAddCheckData1 = New Collection
                            CalcRfqGirderVol(girderCalcInfo, girderCalcInfo1, colRul3, colPole1, colTYTGParam, vol2, formula2, col3DAddCheckData1, temp)
                            ' += adds the girder volume onto the pole volume already stored, and
                            ' the formula text is appended in the same order.
                            calcResultInfo.result += vol2
                            calcResultInfo.formula += formula2
                            calcResultInfo1.result += vol2
                            calcResultInfo1.formula += formula2
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        Else
                            Dim vol As Double = 0
                            Dim vol1 As Double = 0
                            Dim formula As String = ""
                            Dim formula1 As String = ""
                            col3DAddCheckData1 = New Collection()
                            col3DDedCheckData1 = New Collection()
                            ' On the split path, each girder volume is computed with the girder
                            ' pair, colPole1 and colTYTGParam unchanged; only the rule list
                            ' differs between the two calls.
                            CalcRfqGirderVol(girderCalcInfo, girderCalcInfo1, colRul3, colPole1, colTYTGParam, vol, formula, col3DAddCheckData1, temp)
                            CalcRfqGirderVol(girderCalcInfo, girderCalcInfo1, colRul4, colPole1, colTYTGParam, vol1, formula1, col3DDedCheckData1, temp)
                            calcResultInfo.result += vol
                            calcResultInfo.formula += formula
                            calcResultInfo1.result += vol1
                            calcResultInfo1.formula += formula1
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DDedCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        End If

                        ' Both results are stored under the module name as their key, one in each
                        ' collection.
                        col3DAddCheckData.Add(calcResultInfo, temp)
                        col3DDedCheckData.Add(calcResultInfo1, temp)
                    End If
                ' Runs the same pole-then-girder volume steps as yangqiang, without the TQD
                ' remark.
                Case ModuleName.qiangjiao
                    '挡土墙  当底标高小于内外侧筋翻边的顶标高。按内侧算、按墙算防裂筋槽
                    If isQDDERule Then
                        Dim colRul1 As ArrayList = Nothing, colRul2 As ArrayList = Nothing
                        ' Same rule lookup as in yangqiang: True shares colRul1 between both
                        ' results, False splits colRul1 and colRul2.
                        If (GetUserDefineRule(SuperiorDefineMemory.fsq, VolDefineMemory.depthVol & VolDefineMemory.Sum, colRul1, colRul2)) Then
                            Dim vol As Double = 0
                            Dim formula As String = ""
                            col3DAddCheckData1 = New Collection
                            CalcRfqPoleVol(casing, sidingPan, colRul1, vol, formula, col3DAddCheckData1, temp)
                            calcResultInfo.result = vol
                            calcResultInfo.formula = formula
                            calcResultInfo1.result = vol
                            calcResultInfo1.formula = formula
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        Else
                            Dim vol As Double = 0
                            Dim vol1 As Double = 0
                            Dim formula As String = ""
                            Dim formula1 As String = ""
                            col3DAddCheckData1 = New Collection()
                            col3DDedCheckData1 = New Collection()
                            CalcRfqPoleVol(casing, sidingPan, colRul1, vol, formula, col3DAddCheckData1, temp)
                            CalcRfqPoleVol(casing, sidingPan, colRul2, vol1, formula1, col3DDedCheckData1, temp)
                            calcResultInfo.result = vol
                            calcResultInfo.formula = formula
                            calcResultInfo1.result = vol1
                            calcResultInfo1.formula = formula1
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DDedCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        End If

                        '防裂筋槽 墙体的工程量
                        Dim colRul3 As ArrayList = Nothing, colRul4 As ArrayList = Nothing
                        ' Girder volume step, again shared or split independently of the pole step
                        ' above.
                        If (GetUserDefineRule(SuperiorDefineMemory.bg, VolDefineMemory.depthVol & VolDefineMemory.Sum, colRul3, colRul4)) Then
                            Dim vol2 As Double = 0
                            Dim formula2 As String = ""
                            col3DAddCheckData1 = New Collection
                            CalcRfqGirderVol(girderCalcInfo, girderCalcInfo1, colRul3, colPole1, colTYTGParam, vol2, formula2, col3DAddCheckData1, temp)
                            calcResultInfo.result += vol2
                            calcResultInfo.formula += formula2
                            calcResultInfo1.result += vol2
                            calcResultInfo1.formula += formula2
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        Else
                            Dim vol As Double = 0
                            Dim vol1 As Double = 0
                            Dim formula As String = ""
                            Dim formula1 As String = ""
                            col3DAddCheckData1 = New Collection()
                            col3DDedCheckData1 = New Collection()
                            CalcRfqGirderVol(girderCalcInfo, girderCalcInfo1, colRul3, colPole1, colTYTGParam, vol, formula, col3DAddCheckData1, temp)
                            CalcRfqGirderVol(girderCalcInfo, girderCalcInfo1, colRul4, colPole1, colTYTGParam, vol1, formula1, col3DDedCheckData1, temp)
                            calcResultInfo.result += vol
                            calcResultInfo.formula += formula
                            calcResultInfo1.result += vol1
                            calcResultInfo1.formula += formula1
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DDedCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        End If

                        col3DAddCheckData.Add(calcResultInfo, temp)
                        col3DDedCheckData.Add(calcResultInfo1, temp)
                    End If
                ' Variant of the volume steps that also takes the method settings and passes
                ' zcSumPoleTDTS and zcSumPoleTDZB from the pole step to the girder step.
                Case ModuleName.yangqiangCG
                    If isQDDERule Then
                        Dim zcSumPoleTDTS As Integer
                        Dim zcSumPoleTDZB As Integer

                        ' The pole step is shared only when the rule lookup is True and all four
                        ' method pairs match in mode. A mismatch in cover height also forces the
                        ' split path, even though yxMethod is not passed to the calculation.
                        Dim colRul1 As ArrayList = Nothing, colRul2 As ArrayList = Nothing
                        '立柱的工程量
                        If ((GetUserDefineRule(SuperiorDefineMemory.fsq, VolDefineMemory.depthVol & VolDefineMemory.Sum, colRul1, colRul2)) AndAlso _
                           yxMethod.mode = yxQdMethod.mode AndAlso lrjdMethod.mode = lrjdqdMethod.mode AndAlso lrjclMethod.mode = lrjclqdMethod.mode _
                           AndAlso wholeGirderMethod.mode = wholeGirderQDMethod.mode) Then
                            '立柱的工程量-煤矸石、水泥砂浆、 
                            Dim volMGS As Double = 0
                            Dim formMGS As String = ""
                            Dim zjmMGS As String = ""
                            col3DAddCheckData1 = New Collection()
                            ' When the lrjd mode is ModuleName.valueZero, the pole calculation is
                            ' skipped. volMGS then stays 0 with empty formula and remark, and
                            ' those empty values are still written to both results.
                            If (lrjdMethod.mode <> ModuleName.valueZero) Then
                                CalcRfqPoleCGVol(casing, sidingPan, colRul1, lrjdMethod, lrjclMethod, wholeGirderMethod, volMGS, formMGS, zjmMGS, zcSumPoleTDTS, col3DAddCheckData1, temp)
                            End If
                            ' Copying the value makes the two sides equal, which is one of the
                            ' conditions for sharing the girder step below.
                            zcSumPoleTDZB = zcSumPoleTDTS

                            calcResultInfo.result = volMGS
                            calcResultInfo.formula = formMGS
                            ' The remark is overwritten here with the text from the calculation,
                            ' replacing the GetRemark text set at construction.
                            calcResultInfo.remark = zjmMGS
                            calcResultInfo1.result = volMGS
                            calcResultInfo1.formula = formMGS
                            calcResultInfo1.remark = zjmMGS

                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        Else
                            '立柱的工程量-煤矸石、水泥砂浆、 依据立柱高
                            Dim volMGS As Double = 0
                            Dim volMGS1 As Double = 0
                            Dim formMGS As String = ""
                            Dim formMGS1 As String = ""
                            Dim zjmMGS As String = ""
                            Dim zjmMGS1 As String = ""
                            col3DAddCheckData1 = New Collection()
                            col3DDedCheckData1 = New Collection()

                            If (lrjdMethod.mode <> ModuleName.valueZero) Then
                                CalcRfqPoleCGVol(casing, sidingPan, colRul1, lrjdMethod, lrjclMethod, wholeGirderMethod, volMGS, formMGS, zjmMGS, zcSumPoleTDTS, col3DAddCheckData1, temp)
                            End If
                            ' The second side uses its own QD methods and its own variable,
                            ' zcSumPoleTDZB, so after this path the two values can differ and the
                            ' girder step can no longer be shared.
                            If (lrjdqdMethod.mode <> ModuleName.valueZero) Then
                                CalcRfqPoleCGVol(casing, sidingPan, colRul2, lrjdqdMethod, lrjclqdMethod, wholeGirderQDMethod, volMGS1, formMGS1, zjmMGS1, zcSumPoleTDZB, col3DDedCheckData1, temp)
                            End If

                            calcResultInfo.result = volMGS
                            calcResultInfo.formula = formMGS
                            calcResultInfo.remark = zjmMGS
                            calcResultInfo1.result = volMGS1
                            calcResultInfo1.formula = formMGS1
                            calcResultInfo1.remark = zjmMGS1

                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DDedCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        End If

                        '防裂筋槽 墙体的工程量
                        Dim colRul3 As ArrayList = Nothing, colRul4 As ArrayList = Nothing
                        ' The girder step is shared only when the rule lookup is True, both pole
                        ' values agree and the standard-thickness modes match. The lrjd, lrjcl and
                        ' cover-height modes are not tested here.
                        If ((GetUserDefineRule(SuperiorDefineMemory.bg, VolDefineMemory.depthVol & VolDefineMemory.Sum, colRul3, colRul4)) AndAlso _
                            zcSumPoleTDTS = zcSumPoleTDZB AndAlso _
                            wholeGirderMethod.mode = wholeGirderQDMethod.mode) Then
                            '防裂筋槽 墙体的工程量-煤矸石、水泥砂浆
                            '增加了账外立柱的影响
                            Dim volMGS As Double = 0
                            Dim formMGS As String = ""
                            Dim zjmMGS As String = ""
                            col3DAddCheckData1 = New Collection()
                            ' zcSumPoleTDTS and wholeGirderMethod are passed with colRul3; the
                            ' split path below repeats the call with the QD side's value and
                            ' method.
                            CalcRfqGirderCGVol(girderCalcInfo, girderCalcInfo1, colRul3, colPole1, colTYTGParam, zcSumPoleTDTS, wholeGirderMethod, volMGS, formMGS, col3DAddCheckData1, temp)
                            ' Keeps both sides equal after the shared step, as the pole step did.
                            zcSumPoleTDZB = zcSumPoleTDTS
                            calcResultInfo.result += volMGS
                            calcResultInfo.formula += formMGS
                            calcResultInfo.remark += zjmMGS
                            calcResultInfo1.result += volMGS
                            calcResultInfo1.formula += formMGS
                            calcResultInfo1.remark += zjmMGS
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        Else
                            Dim vol As Double = 0
                            Dim vol1 As Double = 0
                            Dim formula As String = ""
                            Dim formula1 As String = ""
                            Dim type As String = ""
                            Dim type1 As String = ""
                            col3DAddCheckData1 = New Collection()
                            col3DDedCheckData1 = New Collection()
                            CalcRfqGirderCGVol(girderCalcInfo, girderCalcInfo1, colRul3, colPole1, colTYTGParam, zcSumPoleTDTS, wholeGirderMethod, vol, formula, col3DAddCheckData1, temp)
                            ' The second call uses zcSumPoleTDZB and wholeGirderQDMethod, so the
                            ' two results can differ through the rule list, the pole value or the
                            ' method.
                            CalcRfqGirderCGVol(girderCalcInfo, girderCalcInfo1, colRul4, colPole1, colTYTGParam, zcSumPoleTDZB, wholeGirderQDMethod, vol1, formula1, col3DDedCheckData1, temp)
                            calcResultInfo.result += vol
                            calcResultInfo.formula += formula
                            calcResultInfo.remark += type
                            calcResultInfo1.result += vol1
                            calcResultInfo1.formula += formula1
                            calcResultInfo1.remark += type1
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DDedCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        End If

                        col3DAddCheckData.Add(calcResultInfo, temp)
                        col3DDedCheckData.Add(calcResultInfo1, temp)
                    End If

                ' Area version of the pole and girder steps, using areaUse rules instead of
                ' depthVol. The opening solid, the host side face and the line-foot heights are
                ' passed in as well.
                Case ModuleName.bgCG
                    If isQDDERule Then
                        Dim colRul1 As ArrayList = Nothing, colRul2 As ArrayList = Nothing
                        '挡土墙内外侧筋翻边使用面积
                        Dim isNoRect As Boolean = girderCalcInfo.IsRect = False OrElse girderCalcInfo1.IsRect = False
                        ' Sharing needs equal line-foot heights as well as a True rule lookup.
                        ' With the Integer.MaxValue defaults the heights are equal, so sharing
                        ' then depends on the lookup alone.
                        If ((GetUserDefineRule(SuperiorDefineMemory.fsq, VolDefineMemory.areaUse & VolDefineMemory.Sum, colRul1, colRul2)) AndAlso thickA = thickB) Then
                            Dim area As Double = 0
                            Dim form As String = ""
                            col3DAddCheckData1 = New Collection
                            CalcRfqPoleArea(casing, sidingPan, m_solidMCD, m_sideFace, colRul1, colGirderInfo, isNoRect, colLJYParam, thickA, area, form, col3DAddCheckData1, temp)
                            calcResultInfo.result = area
                            calcResultInfo.formula = form
                            calcResultInfo1.result = area
                            calcResultInfo1.formula = form
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        Else
                            '增加碰撞检测的查找
                            Dim area As Double = 0
                            Dim area1 As Double = 0
                            Dim form As String = ""
                            Dim form1 As String = ""
                            col3DAddCheckData1 = New Collection
                            col3DDedCheckData1 = New Collection
                            CalcRfqPoleArea(casing, sidingPan, m_solidMCD, m_sideFace, colRul1, colGirderInfo, isNoRect, colLJYParam, thickA, area, form, col3DAddCheckData1, temp)
                            ' The first side uses thickA with colRul1, and the second uses thickB
                            ' with colRul2.
                            CalcRfqPoleArea(casing, sidingPan, m_solidMCD, m_sideFace, colRul2, colGirderInfo, isNoRect, colLJYParam, thickB, area1, form1, col3DDedCheckData1, temp)

                            calcResultInfo.result = area
                            calcResultInfo.formula = form
                            calcResultInfo1.result = area1
                            calcResultInfo1.formula = form1
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DDedCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        End If

                        ' The girder area step takes no method settings, so it is shared whenever
                        ' its rule lookup returns True.
                        Dim colRul3 As ArrayList = Nothing, colRul4 As ArrayList = Nothing
                        '计算筋槽的占位高度
                        If (GetUserDefineRule(SuperiorDefineMemory.bg, VolDefineMemory.areaUse & VolDefineMemory.Sum, colRul3, colRul4)) Then
                            Dim area As Double = 0
                            Dim form As String = ""
                            col3DAddCheckData1 = New Collection
                            ' This call and the CG variant are the only places where colYXParam is
                            ' used.
                            CalcRFQGirderArea(girderCalcInfo, girderCalcInfo1, m_solidMCD, m_sideFace, colRul3, colPole1, colYXParam, colLJYParam, colTYTGParam, area, form, col3DAddCheckData1, temp)
                            calcResultInfo.result += area
                            calcResultInfo.formula += form
                            calcResultInfo1.result += area
                            calcResultInfo1.formula += form
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        Else
                            '增加碰撞检测的查找
                            Dim area As Double = 0
                            Dim area1 As Double = 0
                            Dim form As String = ""
                            Dim form1 As String = ""
                            col3DAddCheckData1 = New Collection
                            col3DDedCheckData1 = New Collection
                            CalcRFQGirderArea(girderCalcInfo, girderCalcInfo1, m_solidMCD, m_sideFace, colRul3, colPole1, colYXParam, colLJYParam, colTYTGParam, area, form, col3DAddCheckData1, temp)
                            CalcRFQGirderArea(girderCalcInfo, girderCalcInfo1, m_solidMCD, m_sideFace, colRul4, colPole1, colYXParam, colLJYParam, colTYTGParam, area1, form1, col3DDedCheckData1, temp)

                            calcResultInfo.result += area
                            calcResultInfo.formula += form
                            calcResultInfo1.result += area1
                            calcResultInfo1.formula += form1
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DDedCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        End If

                        col3DAddCheckData.Add(calcResultInfo, temp)
                        col3DDedCheckData.Add(calcResultInfo1, temp)
                    End If

                ' Combines the area inputs of bgCG with the method settings and pole values of
                ' yangqiangCG.
                Case ModuleName.bgqudiCG '钢筋槽
                    If isQDDERule Then
                        Dim zcSumPoleTDTS As Integer
                        Dim zcSumPoleTDZB As Integer

                        ' Sharing requires a True rule lookup, equal line-foot heights, and
                        ' matching lrjd, lrjcl and standard-thickness modes. Unlike yangqiangCG,
                        ' the cover-height pair is not part of this test.
                        Dim colRul1 As ArrayList = Nothing, colRul2 As ArrayList = Nothing
                        Dim isNoRect As Boolean = girderCalcInfo.IsRect = False OrElse girderCalcInfo1.IsRect = False
                        '挡土墙内外侧筋翻边使用面积
                        If ((GetUserDefineRule(SuperiorDefineMemory.fsq, VolDefineMemory.areaUse & VolDefineMemory.Sum, colRul1, colRul2)) AndAlso _
                            thickA = thickB AndAlso _
                            lrjdMethod.mode = lrjdqdMethod.mode AndAlso lrjclMethod.mode = lrjclqdMethod.mode _
                            AndAlso wholeGirderMethod.mode = wholeGirderQDMethod.mode) Then
                            '挡土墙内外侧筋翻边使用面积-煤矸石、水泥砂浆、 依据立柱高
                            '增加按高和宽的分别计算
                            Dim areaMGS As Double = 0
                            Dim formMGS As String = ""
                            Dim zjmMGS As String = ""
                            col3DAddCheckData1 = New Collection()
                            If (lrjdMethod.mode <> ModuleName.valueZero) Then
                                ' Skipped when the lrjd mode is ModuleName.valueZero, leaving
                                ' areaMGS at 0 and zcSumPoleTDTS untouched.
                                CalcRfqPoleCGArea(casing, sidingPan, m_solidMCD, m_sideFace, colRul1, colGirderInfo, isNoRect, colLJYParam, thickA, lrjdMethod, lrjclMethod, wholeGirderMethod, areaMGS, formMGS, zjmMGS, zcSumPoleTDTS, col3DAddCheckData1, temp)
                            End If
                            ' calcResultInfo1 takes these fields from calcResultInfo at this
                            ' point, before either result goes through GetDedectionsCheckContent
                            ' below.
                            calcResultInfo1.col3DCheckAddContent = calcResultInfo.col3DCheckAddContent
                            calcResultInfo1.col3DCheckDedContent = calcResultInfo.col3DCheckDedContent
                            zcSumPoleTDZB = zcSumPoleTDTS

                            calcResultInfo.result = areaMGS
                            calcResultInfo.formula = formMGS
                            calcResultInfo.remark = zjmMGS

                            calcResultInfo1.result = areaMGS
                            calcResultInfo1.formula = formMGS
                            calcResultInfo1.remark = zjmMGS

                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        Else
                            '增加碰撞检测的查找
                            Dim areaMGS As Double = 0
                            Dim areaMGS1 As Double = 0
                            Dim formMGS As String = ""
                            Dim formMGS1 As String = ""
                            Dim zjmMGS As String = ""
                            Dim zjmMGS1 As String = ""
                            col3DAddCheckData1 = New Collection()
                            col3DDedCheckData1 = New Collection()
                            If (lrjdMethod.mode <> ModuleName.valueZero) Then
                                CalcRfqPoleCGArea(casing, sidingPan, m_solidMCD, m_sideFace, colRul1, colGirderInfo, isNoRect, colLJYParam, thickA, lrjdMethod, lrjclMethod, wholeGirderMethod, areaMGS, formMGS, zjmMGS, zcSumPoleTDTS, col3DAddCheckData1, temp)
                            End If

                            If (lrjdqdMethod.mode <> ModuleName.valueZero) Then
                                ' Skipped when the QD lrjd mode is ModuleName.valueZero, which
                                ' leaves the second result at 0 and zcSumPoleTDZB unchanged.
                                CalcRfqPoleCGArea(casing, sidingPan, m_solidMCD, m_sideFace, colRul2, colGirderInfo, isNoRect, colLJYParam, thickB, lrjdqdMethod, lrjclqdMethod, wholeGirderQDMethod, areaMGS1, formMGS1, zjmMGS1, zcSumPoleTDZB, col3DDedCheckData1, temp)
                            End If

                            calcResultInfo1.col3DCheckAddContent = calcResultInfo.col3DCheckAddContent
                            calcResultInfo1.col3DCheckDedContent = calcResultInfo.col3DCheckDedContent

                            calcResultInfo.result = areaMGS
                            calcResultInfo.formula = formMGS
                            calcResultInfo.remark = zjmMGS

                            calcResultInfo1.result = areaMGS1
                            calcResultInfo1.formula = formMGS1
                            calcResultInfo1.remark = zjmMGS1

                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DDedCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        End If

                        ' Shared when the rule lookup is True, both pole values agree and the
                        ' standard-thickness modes match. Both the shared call and the first split
                        ' call are gated by lrjdMethod; the second split call is gated by
                        ' lrjdqdMethod.
                        Dim colRul3 As ArrayList = Nothing, colRul4 As ArrayList = Nothing
                        '计算筋槽的占位高度
                        If ((GetUserDefineRule(SuperiorDefineMemory.bg, VolDefineMemory.areaUse & VolDefineMemory.Sum, colRul3, colRul4)) AndAlso _
                             zcSumPoleTDTS = zcSumPoleTDZB AndAlso _
                            wholeGirderMethod.mode = wholeGirderQDMethod.mode) Then
                            '计算筋槽的占位高度-煤矸石、水泥砂浆
                            Dim areaMGS As Double = 0
                            Dim formMGS As String = ""

                            col3DAddCheckData1 = New Collection()
                            If (lrjdMethod.mode <> ModuleName.valueZero) Then
                                CalcRFQGirderCGArea(girderCalcInfo, girderCalcInfo1, m_solidMCD, m_sideFace, colRul3, colPole1, colYXParam, colLJYParam, colTYTGParam, zcSumPoleTDTS, wholeGirderMethod, areaMGS, formMGS, col3DAddCheckData1, temp)
                            End If
                            calcResultInfo1.col3DCheckAddContent = calcResultInfo.col3DCheckAddContent
                            calcResultInfo1.col3DCheckDedContent = calcResultInfo.col3DCheckDedContent

                            ' The girder area is added to the pole area already in each result. If
                            ' the call was skipped, areaMGS is 0 and each result keeps only its
                            ' pole part.
                            calcResultInfo.result += areaMGS
                            calcResultInfo.formula += formMGS
                            calcResultInfo1.result += areaMGS
                            calcResultInfo1.formula += formMGS

                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        Else
                            '增加碰撞检测的查找
                            Dim areaMGS As Double = 0
                            Dim areaMGS1 As Double = 0
                            Dim formMGS As String = ""
                            Dim formMGS1 As String = ""

                            col3DAddCheckData1 = New Collection()
                            col3DDedCheckData1 = New Collection()
                            If (lrjdMethod.mode <> ModuleName.valueZero) Then
                                CalcRFQGirderCGArea(girderCalcInfo, girderCalcInfo1, m_solidMCD, m_sideFace, colRul3, colPole1, colYXParam, colLJYParam, colTYTGParam, zcSumPoleTDTS, wholeGirderMethod, areaMGS, formMGS, col3DAddCheckData1, temp)
                            End If

                            If (lrjdqdMethod.mode <> ModuleName.valueZero) Then
                                ' Uses the second side's rule list, pole value and QD
                                ' standard-thickness method.
                                CalcRFQGirderCGArea(girderCalcInfo, girderCalcInfo1, m_solidMCD, m_sideFace, colRul4, colPole1, colYXParam, colLJYParam, colTYTGParam, zcSumPoleTDZB, wholeGirderQDMethod, areaMGS1, formMGS1, col3DDedCheckData1, temp)
                            End If

                            calcResultInfo1.col3DCheckAddContent = calcResultInfo.col3DCheckAddContent
                            calcResultInfo1.col3DCheckDedContent = calcResultInfo.col3DCheckDedContent

                            calcResultInfo.result += areaMGS
                            calcResultInfo.formula += formMGS
                            calcResultInfo1.result += areaMGS1
                            calcResultInfo1.formula += formMGS1

                            GetDedectionsCheckContent(curEle, col3DAddCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo)
                            GetDedectionsCheckContent(curEle, col3DDedCheckData1, MemoryProperDataClass.CurType, temp, calcResultInfo1)
                        End If

                        col3DAddCheckData.Add(calcResultInfo, temp)
                        col3DDedCheckData.Add(calcResultInfo1, temp)
                    End If

                ' A fixed entry with the formula text "15" and a result of 1. It does not depend
                ' on geometry or on isQDDERule, and calcResultInfo1 is not used.
                Case ModuleName.fbhupodu
                    calcResultInfo.formula = "15"
                    calcResultInfo.result = 1
                    col3DDedCheckData.Add(calcResultInfo, temp)
                    col3DAddCheckData.Add(calcResultInfo, temp)
                Case ModuleName.bgqudishuyinCG
                    '计算筋槽的数银工程量
                    Dim cgLong As Double = RevitDBOClass.GetProperValue(curEle, m_doc, ProjectParamEnum.depth)
                    ' Each parameter is divided by 1000 and the two quotients are multiplied; the
                    ' formula shows both quotients through CTDbl, joined by
                    ' ModuleName.valueMultiplication. For example, a depth of 2000 and a height of
                    ' 600 give 2 and 0.6 and a result of 1.2. Like fbhupodu, this case is recorded
                    ' whether or not isQDDERule is set.
                    Dim cgHeight As Double = RevitDBOClass.GetProperValue(curEle, m_doc, ProjectParamEnum.height)
                    calcResultInfo.formula = CTDbl(cgLong / 1000) + ModuleName.valueMultiplication + CTDbl(cgHeight / 1000)
                    calcResultInfo.result = cgLong / 1000 * cgHeight / 1000
                    col3DDedCheckData.Add(calcResultInfo, temp)
                    col3DAddCheckData.Add(calcResultInfo, temp)
                ' Module names not listed above add no result to either collection.
                Case Else
            End Select
        Next

        ' Final processing happens only under isQDDERule. Each collection is first evaluated with
        ' its own mode, then GetQDResult receives both and GetEnterpriseResult works on the
        ' second. When isQDDERule is off, the fbhupodu and bgqudishuyinCG entries are added but
        ' never processed here.
        If (isQDDERule) Then
            GetItemResult(col3DAddCheckData, Mode.ZDYDE)
            GetItemResult(col3DDedCheckData, Mode.ZDYQD)
            GetQDResult(col3DAddCheckData, col3DDedCheckData)
            GetEnterpriseResult(col3DDedCheckData)
        End If

    End Sub

End Class
