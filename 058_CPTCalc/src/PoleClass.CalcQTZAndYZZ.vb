' Computes the quantity items for the element in curEle, in two ways: CalcQTZ works from the
' element's own solid, and CalcYZZ works from a solid fetched by GetYZZSolid. Each calculation
' builds a characteristic string, then walks the item names that GetClassnameCount returns for the
' current type. For each item it fills one CalcResult for colRateDEResult and one for
' colRateQDResult, each keyed by the item name. In rule mode (PubModule.isQDDERule) it then passes
' both collections to GetItemResult, GetQDResult and GetEnterpriseResult. Both methods read the
' shared fields curEle, height, zcHeight and zcHeightQD, and CalcYZZ overwrites height and
' CurGraphy. GetPoleMoudle supplies the non-horizontal faces used by CalcQTZ, and GetPoleSubVol
' sums the intersection volumes between a solid and the elements in each neighbour category.
Imports System.Windows.Media.Media3D
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports RevitLib

Partial Public Class PoleClass
    Inherits BaseGraphy


    ''' <summary>
    ''' Results are produced per item name. In rule mode the two result collections go on to
    ''' post-processing, and only the csPBDMGJVT and csSTCMJ items are handled here; any other name
    ''' is skipped.
    ''' </summary>
    Private Sub CalcQTZ()
        GetXGAreaObj(curEle)
        ' The element's fine-detail solids are merged into one union solid, so that both the face
        ' scan and the volume calls work on a single body.
        Dim solid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        Dim faceArray = GetPoleMoudle(solid)
        ' Each flag starts True and turns False only when floorParam maps its key to exactly that
        ' text. A missing key or any other value leaves it True. Both flags are passed unchanged
        ' to every CalcQTZVol call.
        Dim isOutFaceZ As Boolean = True
        If floorParam.colTQDMSXType.Contains(csLODP) Then
            If floorParam.colTQDMSXType(csLODP) = "下端面不算模数型" Then isOutFaceZ = False
        End If

        Dim isOutFace As Boolean = True
        If floorParam.colTQDMSXType.Contains(csLBUC) Then
            If floorParam.colTQDMSXType(csLBUC) = "下端面不算模数型" Then isOutFace = False
        End If

        ' Keys in a VB Collection must be unique, so a repeated name here would make the Add calls
        ' below raise an error.
        Dim colName = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)

        Dim colRateDEResult As New Collection

        Dim colRateQDResult As New Collection

        Dim curCalcStr As String = ElevationLib.MemoryProperDataClass.CurType

        Dim s As String = ""
        ' The characteristic string is built once before the loop and shared by every result of
        ' this element.
        AddCharacteristic(curEle, s)
        Dim m = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), csType, m_doc)
        AddCharacteristic(csType, m, s)

        AddCharacteristic(csCyType, strAreaType, s)
        ' poleLen is CalcLen divided by 1000. It appears as is in the characteristic and in the
        ' UMode3 formula text, and the UMode3 result multiplies it back by 1000.
        Dim poleLen As Double = CurGraphy.CalcLen() / 1000
        AddCharacteristic(csSTCD, CTDbl(poleLen), s)

        AddCharacteristic(csHTGD, CTDbl(zcHeight / 1000), s)
        AddAnnotation(curEle, s)

        For Each kvp As String In colName

            ' curResult is meant for colRateDEResult and curQDResult for colRateQDResult. When one
            ' computation serves both, the same object is added to both collections, so later
            ' changes to one entry show up in the other.
            Dim curResult As New CalcResult
            curResult.characteristic = s
            curResult.remark = GetRemark(curEle, curValue.cptClass, kvp)

            Dim curQDResult As New CalcResult
            curQDResult.characteristic = s
            curQDResult.remark = GetRemark(curEle, curValue.cptClass, kvp)

            Dim colDEResultCheck As New Collection
            Select Case kvp
                ' This item is filled only in rule mode. If a user rule exists and both heights
                ' match, it is computed once. Otherwise it is computed twice, with zcHeight and
                ' rule and with zcHeightQD and qdRule. That includes the case where no rule was
                ' found and rule and qdRule may still be Nothing.
                Case csPBDMGJVT
                    If PubModule.isQDDERule Then
                        Dim rule As ArrayList = Nothing
                        Dim qdRule As ArrayList = Nothing
                        If GetUserDefineRule(curCalcStr, kvp, rule, qdRule) Then
                            If zcHeight = zcHeightQD Then
                                CalcQTZVol(curEle, solid, zcHeight, rule, isOutFaceZ, isOutFace, curResult, kvp)
                                colRateDEResult.Add(curResult, kvp)
                                colRateQDResult.Add(curResult, kvp)
                            Else
                                CalcQTZVol(curEle, solid, zcHeight, rule, isOutFaceZ, isOutFace, curResult, kvp)
                                CalcQTZVol(curEle, solid, zcHeightQD, qdRule, isOutFaceZ, isOutFace, curQDResult, kvp)
                                colRateDEResult.Add(curResult, kvp)
                                colRateQDResult.Add(curQDResult, kvp)
                            End If
                        Else
                            CalcQTZVol(curEle, solid, zcHeight, rule, isOutFaceZ, isOutFace, curResult, kvp)
                            CalcQTZVol(curEle, solid, zcHeightQD, qdRule, isOutFaceZ, isOutFace, curQDResult, kvp)
                            colRateDEResult.Add(curResult, kvp)
                            colRateQDResult.Add(curQDResult, kvp)
                        End If
                    End If
                ' Follows the same rule-mode pattern as the volume item, using CalcQtzJsj over the
                ' non-horizontal faces. Outside rule mode it falls back to the fixed formulas
                ' below.
                Case csSTCMJ
                    If PubModule.isQDDERule Then
                        Dim rule As ArrayList = Nothing
                        Dim qdRule As ArrayList = Nothing
                        If GetUserDefineRule(curCalcStr, kvp, rule, qdRule) Then
                            If zcHeight = zcHeightQD Then
                                CalcQtzJsj(faceArray, zcHeight, rule, curResult, kvp)
                                colRateDEResult.Add(curResult, kvp)
                                colRateQDResult.Add(curResult, kvp)
                            Else
                                CalcQtzJsj(faceArray, zcHeight, rule, curResult, kvp)
                                CalcQtzJsj(faceArray, zcHeightQD, qdRule, curQDResult, kvp)
                                colRateDEResult.Add(curResult, kvp)
                                colRateQDResult.Add(curQDResult, kvp)
                            End If

                        Else
                            CalcQtzJsj(faceArray, zcHeight, rule, curResult, kvp)
                            CalcQtzJsj(faceArray, zcHeightQD, qdRule, curQDResult, kvp)
                            colRateDEResult.Add(curResult, kvp)
                            colRateQDResult.Add(curQDResult, kvp)
                        End If
                    Else
                        Dim rule = GetUserDefineRule(curCalcStr, kvp)
                        Dim faceArrayCurHoles As Collection = Nothing
                        If Not rule Is Nothing Then
                            ' The holes collection passed on is colFloor only when the rule lists
                            ' csQTZ_M; otherwise it stays Nothing.
                            If rule.Count > 0 AndAlso rule.Contains(csQTZ_M) Then
                                faceArrayCurHoles = colFloor
                            End If
                        End If
                        ' The returned girderInfo is subtracted from height in every formula
                        ' below. Deductions found along the way are gathered in colDEResultCheck
                        ' for the check content.
                        Dim girderInfo = GetPoleBoardAverPly(curEle, CurGraphy, faceArrayCurHoles, Nothing, Nothing, Nothing, False, PubModule.CGCondition, 0, 0, 0, 0, colDEResultCheck)

                        Select Case strAreaType
                            Case UMode1
                                Dim faceWidth As Double = 0
                                Dim faceLength As Double = 0
                                CalcArea(CurGraphy, faceWidth, faceLength, 0)
                                ' Example: width 400 and length 600 give (400+600)×2+3600 = 5600.
                                ' With height 3000 and girderInfo 500, the result is
                                ' 5600×2500/1000/1000 = 14.
                                curResult.formula = "((" & CTDbl(faceWidth / 1000) & "+" & CTDbl(faceLength / 1000) & ")×2+3600)×(" & CTDbl(height / 1000) & "-" & CTDbl(girderInfo / 1000) & ")×0.001×0.001"
                                curResult.result = ((faceWidth + faceLength) * 2 + 3600) * (height - girderInfo) / 1000 / 1000
                            Case UMode2
                                ' The radius is recovered from the footprint area: an area of
                                ' π×250² gives 250. It is then doubled with 3.14 to form the
                                ' circumference, 1570, so the first factor is 1570+3600 = 5170.
                                Dim width = System.Math.Abs(System.Math.Sqrt(CurGraphy.CalcArea() / Math.PI))
                                curResult.formula = "(" & CTDbl(width / 1000) & "×3.14×2+3600)×(" & CTDbl(height / 1000) & "-" & CTDbl(girderInfo / 1000) & ")×0.001×0.001"
                                curResult.result = (width * 3.14 * 2 + 3600) * (height - girderInfo) / 1000 / 1000
                            Case UMode3
                                curResult.formula = "(" & CTDbl(poleLen) & "+3600)×(" & CTDbl(height / 1000) & "-" & CTDbl(girderInfo / 1000) & ")×0.001×0.001"
                                ' Example: with poleLen 2.5, height 3000 and girderInfo 0, the
                                ' result is (2500+3600)×3000/1000/1000 = 18.3.
                                curResult.result = (poleLen * 1000 + 3600) * (height - girderInfo) / 1000 / 1000
                            Case Else
                                ' Any other area type writes the fixed note text as the formula
                                ' and a result of 0.
                                curResult.formula = "无预设公式,女儿墙的高度是0所以结果是0"
                                curResult.result = 0
                        End Select
                        ' Runs after the formula is set, so the check content is attached to the
                        ' finished curResult before it is stored.
                        GetDedectionsCheckContent(faceArray, colDEResultCheck, ElevationLib.MemoryProperDataClass.CurType, kvp, curResult)
                        colRateDEResult.Add(curResult, kvp)
                        colRateQDResult.Add(curResult, kvp)
                    End If
            End Select
        Next
        ' Post-processing runs only in rule mode. In the other mode the collections are filled but
        ' not passed on from this method.
        If PubModule.isQDDERule Then
            GetItemResult(colRateDEResult, Mode.ZDYDE)
            GetItemResult(colRateQDResult, Mode.ZDYQD)
            GetQDResult(colRateDEResult, colRateQDResult)
            GetEnterpriseResult(colRateQDResult)
        End If
    End Sub

    ''' <summary>
    ''' Handles the element whose solid comes from GetYZZSolid. It reads the rule only for the last
    ''' two items and passes Nothing as the rule to every calculation helper.
    ''' </summary>
    Private Sub CalcYZZ()
        '获取压顶的底面
        Dim tbSolid = GetYZZSolid(curEle)
        ' The bounding-box Z span is in Revit's internal feet, and 304.8 converts it to
        ' millimetres. For example, a span of 0.5 ft gives 152.4. This overwrites the shared
        ' height field.
        height = (tbSolid.GetBoundingBox().Max.Z - tbSolid.GetBoundingBox().Min.Z) * 304.8
        Dim curLK = RevitDBOClass.GetPropertyValue(curEle, csBOLK, m_doc)
        ' An empty property value becomes 0; any other text is converted to Double on assignment.
        Dim lk As Double = IIf(curLK = "", 0, curLK)
        ' Replaces the shared CurGraphy with the solid's lowest bottom face, so anything that
        ' reads CurGraphy afterwards sees this face.
        CurGraphy = CalcGeometry2D.GetSolidLowBottomFace(tbSolid)
        Dim colName = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)

        Dim colRateDEResult As New Collection

        Dim colRateQDResult As New Collection

        Dim curCalcStr As String = ElevationLib.MemoryProperDataClass.CurType

        Dim s As String = ""
        ' Unlike CalcQTZ, the characteristic carries only the element's own entry.
        AddCharacteristic(curEle, s)

        For Each kvp As String In colName

            Dim curResult As New CalcResult
            curResult.characteristic = s
            curResult.remark = GetRemark(curEle, curValue.cptClass, kvp)

            Dim curQDResult As New CalcResult
            curQDResult.characteristic = s
            curQDResult.remark = GetRemark(curEle, curValue.cptClass, kvp)

            Dim colDEResultCheck As New Collection
            Select Case kvp
                ' Every computed item here stores one object in both collections, so the two sides
                ' always match.
                Case csSTCD
                    Dim rule As ArrayList = Nothing
                    CalcYZZLen(curEle, rule, curResult, kvp)
                    colRateDEResult.Add(curResult, kvp)
                    colRateQDResult.Add(curResult, kvp)
                Case csSTCMJ
                    Dim rule As ArrayList = Nothing
                    CalcYZZArea(curEle, rule, curResult, kvp)
                    colRateDEResult.Add(curResult, kvp)
                    colRateQDResult.Add(curResult, kvp)
                Case csPBDHD
                    ' csPBDHD and csYDGD both report height in metres. The 152.4 mm example gives
                    ' 0.1524.
                    curResult.formula = "高度" & CTDbl(height / 1000)
                    curResult.result = height / 1000
                    colRateDEResult.Add(curResult, kvp)
                    colRateQDResult.Add(curResult, kvp)

                Case csSTMXMJ
                    Dim rule As ArrayList = Nothing
                    CalcYZZSectionArea(curEle, rule, curResult, kvp)
                    colRateDEResult.Add(curResult, kvp)
                    colRateQDResult.Add(curResult, kvp)

                Case csPBDMGJVT
                    Dim rule As ArrayList = Nothing
                    CalcYZZVol(curEle, tbSolid, rule, False, curResult, kvp)
                    colRateDEResult.Add(curResult, kvp)
                    colRateQDResult.Add(curResult, kvp)
                Case csYDCMJ
                    Dim rule As ArrayList = Nothing
                    CalcYZZArea(curEle, rule, curResult, kvp)
                    colRateDEResult.Add(curResult, kvp)
                    colRateQDResult.Add(curResult, kvp)

                Case csSTZJTJ
                    Dim rule As ArrayList = Nothing
                    ' The value read from csBOLK is used only by this item.
                    CalcYZZZJVol(curEle, lk, rule, curResult, kvp)
                    colRateDEResult.Add(curResult, kvp)
                    colRateQDResult.Add(curResult, kvp)
                Case csYDTJ
                    Dim rule As ArrayList = Nothing
                    CalcYZZVol(curEle, tbSolid, rule, False, curResult, kvp)
                    colRateDEResult.Add(curResult, kvp)
                    colRateQDResult.Add(curResult, kvp)
                Case csYDGD
                    curResult.formula = "高度" & CTDbl(height / 1000)
                    curResult.result = height / 1000
                    colRateDEResult.Add(curResult, kvp)
                    colRateQDResult.Add(curResult, kvp)
                Case csPBDMGJ
                    Dim rule As ArrayList = Nothing
                    Dim qdRule As ArrayList = Nothing
                    ' Neither item computes anything. Only the object placed in colRateQDResult
                    ' changes: the shared curResult when a rule exists, otherwise the separate
                    ' curQDResult.
                    If GetUserDefineRule(curCalcStr, kvp, rule, qdRule) Then
                        colRateDEResult.Add(curResult, kvp)
                        colRateQDResult.Add(curResult, kvp)
                    Else
                        colRateDEResult.Add(curResult, kvp)
                        colRateQDResult.Add(curQDResult, kvp)
                    End If

                Case csPBDCMJ
                    Dim rule As ArrayList = Nothing
                    Dim qdRule As ArrayList = Nothing
                    If GetUserDefineRule(curCalcStr, kvp, rule, qdRule) Then
                        colRateDEResult.Add(curResult, kvp)
                        colRateQDResult.Add(curResult, kvp)
                    Else
                        colRateDEResult.Add(curResult, kvp)
                        colRateQDResult.Add(curQDResult, kvp)
                    End If

            End Select
        Next
        If PubModule.isQDDERule Then
            GetItemResult(colRateDEResult, Mode.ZDYDE)
            GetItemResult(colRateQDResult, Mode.ZDYQD)
            GetQDResult(colRateDEResult, colRateQDResult)
            GetEnterpriseResult(colRateQDResult)
        End If
    End Sub


    ''' <summary>
    ''' Returns a PoleVolInfo with one intersection volume per neighbour category. Errors from every
    ''' call are gathered into one collection and reported once under calcItem.
    ''' </summary>
    Private Function GetPoleSubVol(ByVal curSolid As Solid, ByRef isDedXG As Boolean, ByVal poleInterElem As PoleVolInterElem, ByRef col3DCheckId As Collection, calcItem As String) As PoleVolInfo
        Dim res As New PoleVolInfo
        ' With no neighbour data, a default PoleVolInfo is returned and no errors are recorded.
        If poleInterElem Is Nothing Then Return res
        Dim colErr As New Collection
        res.InterXGVol = GetIntersectVolume(poleInterElem.colInterXG, curSolid, colErr, col3DCheckId, False)

        ' isDedXG is passed ByRef but only read. When it is True, the solids gathered by
        ' GetXGSolid from the element itself and from its intersecting poles, girders and boards
        ' are added to InterXGVol.
        If isDedXG Then
            Dim lst As New List(Of SolidInfo)
            GetXGSolid(curEle, lst)
            GetXGSolid(poleInterElem.colInterPole, lst)
            GetXGSolid(poleInterElem.colInterGirder, lst)
            GetXGSolid(poleInterElem.colInterBoard, lst)
            ' A fresh Collection is passed here, so these extra intersections are not written into
            ' col3DCheckId.
            res.InterXGVol += GetIntersectVolume(lst, curSolid, colErr, New Collection, False)
        End If

        ' These categories use their own intersection functions rather than the general
        ' GetIntersectVolume.
        res.InterYZZVol = GetIntersectVolumeYZZ(poleInterElem.colInterYZZ, curSolid, colErr, col3DCheckId, False)
        res.InterYZLVol = GetIntersectVolumeYZL(poleInterElem.colInterYZL, curSolid, colErr, col3DCheckId, False)
        res.InterYZQVol = GetIntersectVolumeYZQ(poleInterElem.colInterYZQ, curSolid, colErr, col3DCheckId, False)
        res.InterYZBVol = GetIntersectVolumeYZB(poleInterElem.colInterYZB, curSolid, colErr, col3DCheckId, False)
        '新增压顶保温
        res.InterYZYTBVol = GetIntersectVolumeYZYTB(poleInterElem.colInterYZYTB, curSolid, colErr, col3DCheckId, False)
        '新增压顶抗裂砂浆
        res.InterYZKTBVol = GetIntersectVolumeYZKTB(poleInterElem.colInterYZKTB, curSolid, colErr, col3DCheckId, False)
        '新增压顶滤层
        res.InterYZLTVol = GetIntersectVolumeYZLT(poleInterElem.colInterYZLT, curSolid, colErr, col3DCheckId, False)

        res.InterMTJVol = GetIntersectVolume(poleInterElem.colInterMTJ, curSolid, colErr, col3DCheckId, False)
        res.InterDLJCVol = GetIntersectVolume(poleInterElem.colInterDLJC, curSolid, colErr, col3DCheckId, False)
        res.InterZDVol = GetIntersectVolume(poleInterElem.colInterZD, curSolid, colErr, col3DCheckId, False)

        res.InterJSJVol = GetIntersectVolume(poleInterElem.colInterJSJ, curSolid, colErr, col3DCheckId, False)
        res.InterJCLVol = GetIntersectVolume(poleInterElem.colInterJCL, curSolid, colErr, col3DCheckId, False)
        res.InterTXJCVol = GetIntersectVolume(poleInterElem.colInterTXJC, curSolid, colErr, col3DCheckId, False)
        res.InterSBJCVol = GetIntersectVolume(poleInterElem.colInterSBJC, curSolid, colErr, col3DCheckId, False)
        res.InterZMVol = GetIntersectVolume(poleInterElem.colInterZM, curSolid, colErr, col3DCheckId, False)


        res.InterPoleVol = GetIntersectVolume(poleInterElem.colInterPole, curSolid, colErr, col3DCheckId, False)
        res.InterTWallVol = GetIntersectVolume(poleInterElem.colInterTWall, curSolid, colErr, col3DCheckId, False)
        res.InterGirderVol = GetIntersectVolume(poleInterElem.colInterGirder, curSolid, colErr, col3DCheckId, False)
        res.InterBoardVol = GetIntersectVolume(poleInterElem.colInterBoard, curSolid, colErr, col3DCheckId, False)
        ' Unlike the other calls, GetIntersectVolumeMCD takes no trailing flag argument.
        res.InterMCDVol = GetIntersectVolumeMCD(poleInterElem.colInterMCD, curSolid, colErr, col3DCheckId)
        res.InterQLVol = GetIntersectVolume(poleInterElem.colInterQL, curSolid, colErr, col3DCheckId, False)

        ' Errors from every category are reported together, after all volumes are computed.
        AddErrorInfo(curEle, colErr, calcItem)
        Return res
    End Function

    ''' <summary>
    ''' Collects every face of the solid except planar faces facing straight up or down. A Nothing
    ''' solid gives Nothing, which CalcQTZ passes on unchanged.
    ''' </summary>
    Private Function GetPoleMoudle(ByVal solid As Solid) As FaceArray
        If solid Is Nothing Then Return Nothing
        Dim faceArray As New FaceArray
        For Each ftemp As Face In solid.Faces
            If TypeOf ftemp Is PlanarFace Then
                ' A planar face has the same normal everywhere, so sampling it at (0.5, 0.5) is
                ' enough.
                Dim tv = ftemp.ComputeNormal(New UV(0.5, 0.5))
                ' A normal with Z = -1 or +1, within 0.00001, counts as horizontal. For example,
                ' (0,0,-1) is skipped and (1,0,0) is kept.
                If System.Math.Abs(tv.Z + 1) <= 0.00001 OrElse System.Math.Abs(tv.Z - 1) <= 0.00001 Then
                    Continue For ''首先是平面，然后，是底面或者顶面，则跳过
                End If
            End If
            ' Non-planar faces, such as curved sides, are always kept, whatever their orientation.
            faceArray.Append(ftemp)
        Next
        Return faceArray
    End Function
End Class
