' Computes cost-accounting quantities for the current element from its 3D solid. The element's
' solids are unioned once. From that union it takes the total volume, the mould side faces, and
' the volume and overlap area of the column, wall, girder and floor sets. It then walks each
' subcategory configured for the current type and builds one CalcResult per subcategory, with
' remark, formula and result. Each result is stored under its subcategory name in an item
' collection and a bill collection, which GetItemResult and GetQDResult receive at the end.
' Quantities stay in millimetres until a formula or result converts them to metres, square metres
' or cubic metres.
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports Operation.BaseToData
Imports Operation.GetData
Imports Operation.SetData
Imports Operation.XmlOperation
Imports CPTCalc.FloorClass
Imports CptLib

Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit

Imports GeometryMath.CalArea
Imports System.Collections.ObjectModel
Imports GeometryMath.VBClass
Imports DedectionLib

Imports CrvPt = System.Collections.Generic.Dictionary(Of Autodesk.Revit.DB.Curve, Autodesk.Revit.DB.XYZ)
Imports CurveList = System.Collections.Generic.List(Of Autodesk.Revit.DB.Curve)
Imports PtCrv = System.Collections.Generic.Dictionary(Of Autodesk.Revit.DB.XYZ, Autodesk.Revit.DB.Curve)
Imports BaoWenDecorateCAL
Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Reads curEle, curValue, colPole, colTwall, colGirder, colFloor, upheight and zcDownHeight
    ''' from this instance, so these must be set before the call. Each subcategory name from
    ''' GetClassnameCount must be distinct, because Visual Basic Collection.Add throws
    ''' ArgumentException when a key already exists.
    ''' </summary>
    Private Sub CalcNonWallTypeWall()
        '根据标高筛选通过视图视觉精细度为“精细”可以获取到顶面
        Dim unionSld As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))           '获取构建几何体
        ' If the fine-detail solids give no union, the medium-detail solid is tried instead.
        ' The volume line below gives 0 when no solid is found.
        If unionSld Is Nothing Then
            '根据标高筛选通过视图视觉精细度为“中等”可以获取到顶面
            unionSld = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
        End If
        '三维体积总量
        Dim sldvolume As Double = If(unionSld Is Nothing, 0.0, unionSld.Volume * 304.8 * 304.8 * 304.8)  '三维体积
        '计算侧面面面积
        Dim wallVolume As Double = 0.0
        ' sldvolume above converts Revit's cubic feet to cubic millimetres with 304.8³, so 1 ft³
        ' becomes about 28,316,847 mm³ and about 0.0283 m³ after the three divisions by 1000 later
        ' on. wallVolume goes in at 0 and is afterwards read as the side-face total. Every formula
        ' divides it by 1000 twice, like the other areas, so despite its name it is handled as
        ' square millimetres.
        Dim mouldSideFaces As Collection = GetWallMouldFaces(unionSld, wallVolume, False)
        ' bStr steers several cases below. It decides whether "非洞" or "洞" is appended to a remark.
        ' It also decides whether '墙模', '立面防水' and '墙面水泥砂浆2.5' compute a quantity or only record
        ' check content.
        Dim bStr As Boolean = IsStaightWall(mouldSideFaces)
        '计算柱成本核算量
        Dim colfaces As Collection = Nothing
        ' The column step must run first, because the wall, girder and floor helpers below all
        ' take colfaces. Moving it later would hand them the initial Nothing. colvolume is the
        ' deduction that a rule entry "柱" or "壁柱" selects in the volume cases.
        Dim colvolume As Double = GetPolygonPoleVolume(unionSld, colPole, True, colfaces)
        ' Each overlap-area call pairs the element and the same mould side faces with one set of
        ' adjoining faces. colArea, twArea, girderArea and floorArea are the deductions the area
        ' cases may subtract from wallVolume.
        Dim colArea As Double = GetPolygonOverlayMouldArea(curEle, mouldSideFaces, colfaces)
        ''计算墙成本核算量
        Dim wallfaces As Collection = Nothing
        ' The wall helper receives both colfaces and the output wallfaces. twvolume feeds the "墙"
        ' deduction in volume cases, and twArea on the next line feeds it in area cases.
        Dim twvolume As Double = GetPolygonWallVolume(curEle, unionSld, colTwall, True, colfaces, wallfaces)
        Dim twArea As Double = GetPolygonOverlayMouldArea(curEle, mouldSideFaces, wallfaces)
        ''计算梁成本核算量
        Dim girderfaces As Collection = Nothing
        ' The girder volume and faces come from the same union solid and column faces. They supply
        ' the "梁" deduction for volume cases, and girderArea supplies it for area cases.
        Dim girderVolume As Double = GetPolygonGirderVolume(unionSld, True, colfaces, colGirder, girderfaces)
        Dim girderArea As Double = GetPolygonOverlayMouldArea(curEle, mouldSideFaces, girderfaces)
        ''计算板成本核算量
        Dim floorfaces As Collection = Nothing
        ' Floor quantities complete the four deduction pairs. floorVolume and floorArea are what a
        ' rule entry "板" subtracts.
        Dim floorVolume As Double = GetPolygonBoardVolume(unionSld, colFloor, True, colfaces, floorfaces)
        Dim floorArea As Double = GetPolygonOverlayMouldArea(curEle, mouldSideFaces, floorfaces)

        ' These four values keep their defaults unless cptClass is one of the two wall-construct
        ' classes, because only then does GetTQD run. The defaults are -1, -1, String.Empty and
        ' "". The '墙钻孔' case passes them to AddTQDRemark.
        Dim minHeight As Integer = -1
        Dim maxHeight As Integer = -1
        Dim strMs As String = String.Empty
        Dim TQD As String = ""
        If curValue.cptClass = cptWallConstruct OrElse curValue.cptClass = cptComplexWall_WallConstruct Then
            GetTQD(curEle, "墙", minHeight, maxHeight, strMs, TQD) '添加备注
        End If
        ' IsMs runs even when GetTQD was skipped, in which case it sees String.Empty.
        Dim bIsMs As Boolean = IsMs(strMs)
        ' The class names for the current type drive the loop. Each name is also the key its
        ' result is stored under in both collections.
        Dim clscollection As Collection = GetClassnameCount(MemoryProperDataClass.CurType)

        ' Most cases add the same twCal to both collections under subctg. The three foundation and
        ' ring-beam cases add two separate new collections instead.
        Dim cptcollection As New Collection
        Dim qdcollection As New Collection
        Dim curOption As String = MemoryProperDataClass.CurType
        ' Several cases compare dedectionType with KcInformation or "DEDECTION_TYPE_2" and compute
        ' a quantity only when one of them matches.
        Dim dedectionType As String = String.Empty
        Dim strchar As String = "" '添加特征

        ' Both calls receive strchar before the loop. Every CalcResult created below therefore
        ' starts with the same characteristic text.
        AddCharacteristic(curEle, strchar)
        '添加标注
        AddAnnotation(curEle, strchar)

        For Each subctg As String In clscollection
            ' A fresh resultcollection is made per subcategory and handed to
            ' GetDedectionsCheckContent, so check content does not carry from one subcategory to
            ' the next.
            Dim resultcollection As New Collection
            ' GetRemark is called per subcategory. Text appended to twCal.remark inside a case
            ' stays with that subcategory's result only.
            Dim twCal As New CalcResult With {.characteristic = strchar, .remark = GetRemark(curEle, curValue.cptClass, subctg)}     '添加说明
            Dim twQD As New CalcResult With {.characteristic = strchar, .remark = GetRemark(curEle, curValue.cptClass, subctg)}     '添加说明
            ' Most computing cases fall into two groups. Volume cases subtract colvolume,
            ' twvolume, girderVolume and floorVolume from sldvolume and divide by 1000 three times
            ' to get cubic metres. Area cases subtract colArea, twArea, girderArea and floorArea
            ' from wallVolume and divide by 1000 twice to get square metres.
            Select Case subctg
                Case "墙钻孔"
                    ' The remark gets "非洞" when bStr is true and "洞" otherwise. This happens
                    ' before the TQD remark is added.
                    If bStr Then
                        '非洞
                        twCal.remark += "非洞"
                    Else
                        twCal.remark += "洞"
                    End If
                    '添加退墙距
                    AddTQDRemark(minHeight, maxHeight, bIsMs, TQD, twCal, twQD)
                    ' When IsUserDefineRule is off, no formula or result is written here, and
                    ' twCal keeps only what its constructor set.
                    If IsUserDefineRule Then
                        ''2.计算成本核算量
                        Dim userDefine As System.Collections.ArrayList = GetUserDefineRule(curOption, subctg)
                        Dim _colArea As Double = 0.0
                        Dim _wallArea As Double = 0.0
                        Dim _gridArea As Double = 0.0
                        Dim _floorArea As Double = 0.0
                        ' Each keyword in the rule list switches on one deduction. "柱" and "壁柱"
                        ' both set _colArea to the same value, so listing both subtracts the
                        ' column quantity once, not twice. A missing or empty list leaves all four
                        ' deductions at 0, and the result is the whole solid volume.
                        If userDefine IsNot Nothing AndAlso userDefine.Count > 0 Then
                            If userDefine.Contains("柱") Then
                                _colArea = colvolume
                            End If
                            If userDefine.Contains("壁柱") Then
                                _colArea = colvolume
                            End If
                            If userDefine.Contains("墙") Then
                                _wallArea = twvolume
                            End If
                            If userDefine.Contains("梁") Then
                                _gridArea = girderVolume
                            End If
                            If userDefine.Contains("板") Then
                                _floorArea = floorVolume
                            End If
                        End If
                        ' The formula lists the solid volume and the four deductions in cubic
                        ' metres, separated by three spaces, in the order they are subtracted on
                        ' the next line.
                        twCal.formula = "三维体积×成本核算量：" & CTDbl(sldvolume / 1000 / 1000 / 1000) & "   " & CTDbl(_colArea / 1000 / 1000 / 1000) & "   " & CTDbl(_wallArea / 1000 / 1000 / 1000) & "   " & CTDbl(_gridArea / 1000 / 1000 / 1000) & "   " & CTDbl(_floorArea / 1000 / 1000 / 1000)
                        ' Example: sldvolume 3.0e9 mm³, a rule list of "墙" and "板", twvolume 0.2e9
                        ' and floorVolume 0.3e9 give (3.0 − 0.2 − 0.3)e9 / 1e9 = 2.5 m³.
                        twCal.result = (sldvolume - _colArea - _wallArea - _gridArea - _floorArea) / 1000 / 1000 / 1000
                    End If
                    '添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)
                Case "墙模" '墙侧面面积
                    ' '墙模' computes only when bStr is true. Otherwise TQD is cleared and the
                    ' result is stored with check content only.
                    If Not bStr Then
                        twCal.TQD = ""
                        GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                        cptcollection.Add(twCal, subctg)
                        qdcollection.Add(twCal, subctg)
                        Continue For
                    End If

                    If IsUserDefineRule Then
                        ''2.计算成本核算量
                        Dim userDefine As System.Collections.ArrayList = GetUserDefineRule(curOption, subctg)
                        Dim _colArea As Double = 0.0
                        Dim _wallArea As Double = 0.0
                        Dim _gridArea As Double = 0.0
                        Dim _floorArea As Double = 0.0
                        ' Same keyword-to-deduction mapping as above, but each keyword picks an
                        ' overlap area instead of a volume.
                        If userDefine IsNot Nothing AndAlso userDefine.Count > 0 Then
                            If userDefine.Contains("柱") Then
                                _colArea = colArea
                            End If
                            If userDefine.Contains("壁柱") Then
                                _colArea = colArea
                            End If
                            If userDefine.Contains("墙") Then
                                _wallArea = twArea
                            End If
                            If userDefine.Contains("梁") Then
                                _gridArea = girderArea
                            End If
                            If userDefine.Contains("板") Then
                                _floorArea = floorArea
                            End If
                        End If
                        twCal.formula = "墙侧面面积-梁-板-墙体模板：" & CTDbl(wallVolume / 1000 / 1000) & "   " & CTDbl(_colArea / 1000 / 1000) & "   " & CTDbl(_wallArea / 1000 / 1000) & "   " & CTDbl(_gridArea / 1000 / 1000) & "   " & CTDbl(_floorArea / 1000 / 1000)
                        ' Example: wallVolume 12,000,000 mm², a rule list of "梁" and girderArea
                        ' 1,500,000 mm² give (12e6 − 1.5e6) / 1e6 = 10.5 m².
                        twCal.result = (wallVolume - _colArea - _wallArea - _gridArea - _floorArea) / 1000 / 1000
                    End If
                    '添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)
                Case "立面防水" '墙侧面面积
                    ' '立面防水' uses the reverse test of '墙模' and computes only when bStr is false.
                    If bStr Then
                        twCal.TQD = ""
                        GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                        cptcollection.Add(twCal, subctg)
                        qdcollection.Add(twCal, subctg)
                        Continue For
                    End If

                    If IsUserDefineRule Then
                        ''2.计算成本核算量
                        Dim userDefine As System.Collections.ArrayList = GetUserDefineRule(curOption, subctg)
                        Dim _colArea As Double = 0.0
                        Dim _wallArea As Double = 0.0
                        Dim _gridArea As Double = 0.0
                        Dim _floorArea As Double = 0.0
                        If userDefine IsNot Nothing AndAlso userDefine.Count > 0 Then
                            If userDefine.Contains("柱") Then
                                _colArea = colArea
                            End If
                            If userDefine.Contains("壁柱") Then
                                _colArea = colArea
                            End If
                            If userDefine.Contains("墙") Then
                                _wallArea = twArea
                            End If
                            If userDefine.Contains("梁") Then
                                _gridArea = girderArea
                            End If
                            If userDefine.Contains("板") Then
                                _floorArea = floorArea
                            End If
                        End If
                        twCal.formula = "墙侧面面积-梁-板-墙体模板：" & CTDbl(wallVolume / 1000 / 1000) & "   " & CTDbl(_colArea / 1000 / 1000) & "   " & CTDbl(_wallArea / 1000 / 1000) & "   " & CTDbl(_gridArea / 1000 / 1000) & "   " & CTDbl(_floorArea / 1000 / 1000)
                        twCal.result = (wallVolume - _colArea - _wallArea - _gridArea - _floorArea) / 1000 / 1000
                    End If
                    '添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)
                Case "水泥砂浆1:2"
                    ' '水泥砂浆1:2' derives no quantity. When dedectionType equals KcInformation,
                    ' formula and result are cleared to "" and 0 before storing.
                    If dedectionType = KcInformation Then
                        twCal.formula = ""
                        twCal.result = 0
                    End If
                    '添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)
                Case "墙定额"
                    ' '墙定额' computes only when the rule name contains "改建" or CGCondition is
                    ' nonzero. In every other case only check content is stored.
                    If PubModule.curCalcRuleName.Contains("改建") OrElse PubModule.CGCondition <> 0 Then
                        Dim tmpMaxElevation As Integer = 0
                        Dim tmpMinElevation As Integer = 0
                        MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, curEle, tmpMaxElevation, tmpMinElevation)
                        ' twHeight is the wall's absolute top elevation less zcDownHeight, in the
                        ' integer units GetWallAbsoluteUDHeight returns.
                        Dim twHeight As Integer = tmpMaxElevation - zcDownHeight
                        If PubModule.IsUserDefineRule Then
                            ''2.计算成本核算量
                            Dim userDefine As System.Collections.ArrayList = GetUserDefineRule(curOption, subctg)
                            Dim _colArea As Double = 0.0
                            Dim _wallArea As Double = 0.0
                            Dim _gridArea As Double = 0.0
                            Dim _floorArea As Double = 0.0
                            If userDefine IsNot Nothing AndAlso userDefine.Count > 0 Then
                                If userDefine.Contains("柱") Then
                                    _colArea = colArea
                                End If
                                If userDefine.Contains("壁柱") Then
                                    _colArea = colArea
                                End If
                                If userDefine.Contains("墙") Then
                                    _wallArea = twArea
                                End If
                                If userDefine.Contains("梁") Then
                                    _gridArea = girderArea
                                End If
                                If userDefine.Contains("板") Then
                                    _floorArea = floorArea
                                End If
                            End If

                            ' GetJLCGZJCCondition runs before the height test. It receives
                            ' twHeight and PubModule.CGCondition and ZJCCondition, which the test,
                            ' the remark and the fraction then read.
                            GetJLCGZJCCondition(PubModule.JLCGConditions, PubModule.JLZJCConditions, twHeight, PubModule.CGCondition, PubModule.ZJCCondition)
                            ' Only the part of the height above CGCondition is charged. VB "/" on
                            ' two Integers gives a Double, so the fraction is not truncated.
                            ' Example: twHeight 4800 and CGCondition 3600 give (4800 − 3600) /
                            ' 4800 = 0.25, so a net side area of 20 m² yields 5 m². At or below
                            ' the threshold, twCal gets no formula or result.
                            If twHeight > PubModule.CGCondition Then
                                If PubModule.ZJCCondition > 0 Then
                                    ' The extra-floor remark from GetAddfloor is appended only
                                    ' when ZJCCondition is positive, and is followed by "增加".
                                    twCal.remark += GetAddfloor(twHeight, PubModule.CGCondition, PubModule.ZJCCondition) & "增加"
                                End If
                                Dim tmpPercent As Double = (twHeight - PubModule.CGCondition) / twHeight
                                twCal.formula = "墙侧面面积-梁-板-墙体模板：" & CTDbl(wallVolume / 1000 / 1000) & "   " & CTDbl(_colArea / 1000 / 1000) & "   " & CTDbl(_wallArea / 1000 / 1000) & "   " & CTDbl(_gridArea / 1000 / 1000) & "   " & CTDbl(_floorArea / 1000 / 1000) & "   " & CTDbl(tmpPercent)
                                twCal.result = (wallVolume - _colArea - _wallArea - _gridArea - _floorArea) / 1000 / 1000 * tmpPercent
                            End If
                        End If
                    End If

                    '添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)

                Case "墙垂直操作面积"
                    '1.添加算量说明
                    ''2.计算成本核算量
                    If IsUserDefineRule Then
                        ''2.计算成本核算量
                        Dim plArea As Double = 0.0
                        If unionSld IsNot Nothing Then
                            ' '墙垂直操作面积' sums the upward-facing planar faces of the union solid. A
                            ' face counts when the Z of its normal is within PRECISION of 1, so
                            ' side faces, bottoms and curved faces are left out. A planar face has
                            ' one normal, so the UV point used does not change it.
                            For Each pFace As Autodesk.Revit.DB.Face In unionSld.Faces
                                If TypeOf pFace Is PlanarFace Then
                                    If Math.Abs(pFace.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z - 1) < PRECISION Then
                                        ' Square feet times 304.8² gives mm². Example: a 10.764
                                        ' ft² top face adds about 1,000,000 mm², which becomes 1
                                        ' m² after the two divisions.
                                        plArea += pFace.Area * 304.8 * 304.8
                                    End If
                                End If
                            Next
                        End If

                        twCal.formula = "墙侧面面积-梁-板-墙体模板：" & CTDbl(plArea / 1000 / 1000)
                        twCal.result = plArea / 1000 / 1000
                    End If
                    '3.添加项目特征
                    Dim curFace As Face = CalcGeometry3D.GetTopFace(curEle, False)
                    GetDedectionsCheckContent(curFace, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)
                Case "墙满堂架体"
                    '异型墙不计满堂脚手架
                    If Not PubModule.curCalcRuleName.Contains("改建") AndAlso PubModule.CGCondition = 0 Then
                        GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                        cptcollection.Add(twCal, subctg)
                        qdcollection.Add(twCal, subctg)
                        Continue For
                    End If
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)
                Case "维护墙定额" '1.添加算量说明
                    ' '维护墙定额' applies the same height fraction to volume deductions. It does not
                    ' call GetJLCGZJCCondition first, so CGCondition and ZJCCondition are used as
                    ' they stand.
                    If PubModule.curCalcRuleName.Contains("改建") OrElse PubModule.CGCondition <> 0 Then
                        Dim tmpMaxElevation As Integer = 0
                        Dim tmpMinElevation As Integer = 0
                        MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, curEle, tmpMaxElevation, tmpMinElevation)
                        Dim twHeight As Integer = tmpMaxElevation - zcDownHeight

                        If PubModule.IsUserDefineRule Then
                            ''2.计算成本核算量
                            Dim userDefine As System.Collections.ArrayList = GetUserDefineRule(curOption, subctg)
                            Dim _colArea As Double = 0.0
                            Dim _wallArea As Double = 0.0
                            Dim _gridArea As Double = 0.0
                            Dim _floorArea As Double = 0.0
                            If userDefine IsNot Nothing AndAlso userDefine.Count > 0 Then
                                If userDefine.Contains("柱") Then
                                    _colArea = colvolume
                                End If
                                If userDefine.Contains("壁柱") Then
                                    _colArea = colvolume
                                End If
                                If userDefine.Contains("墙") Then
                                    _wallArea = twvolume
                                End If
                                If userDefine.Contains("梁") Then
                                    _gridArea = girderVolume
                                End If
                                If userDefine.Contains("板") Then
                                    _floorArea = floorVolume
                                End If
                            End If


                            If twHeight > PubModule.CGCondition Then
                                If PubModule.ZJCCondition > 0 Then
                                    twCal.remark += GetAddfloor(twHeight, PubModule.CGCondition, PubModule.ZJCCondition) & "增加"
                                End If
                                ' Example: a net 2.0 m³, twHeight 6000 and CGCondition 4500 give
                                ' (6000 − 4500) / 6000 = 0.25, so the result is 0.5 m³.
                                Dim tmpPercent As Double = (twHeight - PubModule.CGCondition) / twHeight
                                twCal.formula = "三维体积×成本核算量×比例：" & CTDbl(sldvolume / 1000 / 1000 / 1000) & "   " & CTDbl(_colArea / 1000 / 1000 / 1000) & "   " & CTDbl(_wallArea / 1000 / 1000 / 1000) & "   " & CTDbl(_gridArea / 1000 / 1000 / 1000) & "   " & CTDbl(_floorArea / 1000 / 1000 / 1000) & "   " & CTDbl(tmpPercent)
                                twCal.result = (sldvolume - _colArea - _wallArea - _gridArea - _floorArea) / 1000 / 1000 / 1000 * tmpPercent
                            End If
                        End If
                    End If
                    '3.添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)

                ' '堆砌石' follows '墙钻孔': a 非洞/洞 remark, then the whole volume less the rule
                ' deductions, but without the TQD remark.
                Case "堆砌石"
                    '1.添加算量说明
                    If bStr Then
                        twCal.remark += "非洞"
                    Else
                        twCal.remark += "洞"
                    End If

                    If PubModule.IsUserDefineRule Then
                        ''2.计算成本核算量
                        Dim userDefine As System.Collections.ArrayList = GetUserDefineRule(curOption, subctg)
                        Dim _colArea As Double = 0.0
                        Dim _wallArea As Double = 0.0
                        Dim _gridArea As Double = 0.0
                        Dim _floorArea As Double = 0.0
                        If userDefine IsNot Nothing AndAlso userDefine.Count > 0 Then
                            If userDefine.Contains("柱") Then
                                _colArea = colvolume
                            End If
                            If userDefine.Contains("壁柱") Then
                                _colArea = colvolume
                            End If
                            If userDefine.Contains("墙") Then
                                _wallArea = twvolume
                            End If
                            If userDefine.Contains("梁") Then
                                _gridArea = girderVolume
                            End If
                            If userDefine.Contains("板") Then
                                _floorArea = floorVolume
                            End If
                        End If
                        twCal.formula = "三维体积×成本核算量：" & CTDbl(sldvolume / 1000 / 1000 / 1000) & "   " & CTDbl(_colArea / 1000 / 1000 / 1000) & "   " & CTDbl(_wallArea / 1000 / 1000 / 1000) & "   " & CTDbl(_gridArea / 1000 / 1000 / 1000) & "   " & CTDbl(_floorArea / 1000 / 1000 / 1000)
                        twCal.result = (sldvolume - _colArea - _wallArea - _gridArea - _floorArea) / 1000 / 1000 / 1000
                    End If
                    '3.添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)
                Case "墙面一般抹灰2", "垂直运输"
                    ' Two subcategories share this case, so CalcJSJPoleLen(colPole) runs once for
                    ' each of them that appears in the class list.
                    CalcJSJPoleLen(colPole)
                    Dim minElevation As Integer = 0
                    Dim maxElevation As Integer = 0
                    Dim tmpMinElevation As Integer = 0
                    ' For a non-rectangular wall, the base is its relative bottom from
                    ' GetTipWallRelativeHeight, reduced by zcDownHeight only when the reference
                    ' level height is 0. A rectangular wall uses upheight − zcDownHeight instead.
                    If Not isRectWall Then
                        GetTipWallRelativeHeight(PubModule.m_doc, curEle, minElevation, maxElevation)
                        If MemoryProperDataClass.RefLevelHeight(PubModule.m_doc, curEle) = 0 Then
                            tmpMinElevation = minElevation - zcDownHeight
                        Else
                            tmpMinElevation = minElevation
                        End If

                    Else
                        tmpMinElevation = upheight - zcDownHeight
                    End If
                    If PubModule.IsUserDefineRule Then
                        ''2.计算成本核算量
                        Dim userDefine As System.Collections.ArrayList = GetUserDefineRule(curOption, subctg)
                        Dim _colArea As Double = 0.0
                        Dim _wallArea As Double = 0.0
                        Dim _gridArea As Double = 0.0
                        Dim _floorArea As Double = 0.0
                        If userDefine IsNot Nothing AndAlso userDefine.Count > 0 Then
                            If userDefine.Contains("柱") Then
                                _colArea = colArea
                            End If
                            If userDefine.Contains("壁柱") Then
                                _colArea = colArea
                            End If
                            If userDefine.Contains("墙") Then
                                _wallArea = twArea
                            End If
                            If userDefine.Contains("梁") Then
                                _gridArea = girderArea
                            End If
                            If userDefine.Contains("板") Then
                                _floorArea = floorArea
                            End If
                        End If
                        ' The quantity is written only when the base lies in (1200, 3600], so 1200
                        ' is excluded and 3600 is included. Example: minElevation 5000, reference
                        ' level 0 and zcDownHeight 2000 give 3000, which is computed; a base of
                        ' 4000 leaves twCal without a result.
                        If tmpMinElevation > 1200 AndAlso tmpMinElevation <= 3600 Then
                            twCal.formula = "墙侧面面积-梁-板-墙体模板：" & CTDbl(wallVolume / 1000 / 1000) & "   " & CTDbl(_colArea / 1000 / 1000) & "   " & CTDbl(_wallArea / 1000 / 1000) & "   " & CTDbl(_gridArea / 1000 / 1000) & "   " & CTDbl(_floorArea / 1000 / 1000)
                            twCal.result = (wallVolume - _colArea - _wallArea - _gridArea - _floorArea) / 1000 / 1000
                        End If
                    End If
                    '3.添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)

                Case "独立基础双侧模板"
                    ' Two new empty collections are stored under the key, not twCal. Before that,
                    ' GetQDAddValue and GetItemAddValue are called with the type, the subcategory
                    ' and "独立基础双侧模板". twCal and twQD are zeroed but neither is added.
                    Dim qdDdW As New Collection
                    Dim curDdW As New Collection
                    GetQDAddValue(MemoryProperDataClass.CurType, subctg, "独立基础双侧模板")
                    GetItemAddValue(MemoryProperDataClass.CurType, subctg, "独立基础双侧模板")
                    twCal.formula = ""
                    twCal.result = 0
                    twQD.formula = ""
                    twQD.result = 0
                    cptcollection.Add(curDdW, subctg)
                    qdcollection.Add(qdDdW, subctg)
                Case "条形基础双侧模板"
                    ' Same pattern as the case above, with the same third argument to both calls.
                    Dim qdDdF As New Collection
                    Dim curDdF As New Collection
                    GetQDAddValue(MemoryProperDataClass.CurType, subctg, "独立基础双侧模板")
                    GetItemAddValue(MemoryProperDataClass.CurType, subctg, "独立基础双侧模板")
                    twCal.formula = ""
                    twCal.result = 0
                    twQD.formula = ""
                    twQD.result = 0
                    cptcollection.Add(curDdF, subctg)
                    qdcollection.Add(qdDdF, subctg)
                Case "地圈梁"
                    ' Same pattern again: empty collections are stored and the same third argument
                    ' is passed.
                    Dim qdDqL As New Collection
                    Dim curDqL As New Collection
                    GetQDAddValue(MemoryProperDataClass.CurType, subctg, "独立基础双侧模板")
                    GetItemAddValue(MemoryProperDataClass.CurType, subctg, "独立基础双侧模板")
                    twCal.formula = ""
                    twCal.result = 0
                    twQD.formula = ""
                    twQD.result = 0
                    cptcollection.Add(curDqL, subctg)
                    qdcollection.Add(qdDqL, subctg)
                Case "外墙钢管搭设费用", "外墙工作面搭拆" '1.添加算量说明
                    If IsUserDefineRule Then
                        ''2.计算成本核算量
                        Dim userDefine As System.Collections.ArrayList = GetUserDefineRule(curOption, subctg)
                        Dim _colArea As Double = 0.0
                        Dim _wallArea As Double = 0.0
                        Dim _gridArea As Double = 0.0
                        Dim _floorArea As Double = 0.0
                        If userDefine IsNot Nothing AndAlso userDefine.Count > 0 Then
                            If userDefine.Contains("柱") Then
                                _colArea = colArea
                            End If
                            If userDefine.Contains("壁柱") Then
                                _colArea = colArea
                            End If
                            If userDefine.Contains("墙") Then
                                _wallArea = twArea
                            End If
                            If userDefine.Contains("梁") Then
                                _gridArea = girderArea
                            End If
                            If userDefine.Contains("板") Then
                                _floorArea = floorArea
                            End If
                        End If
                        ' The threshold here is a fixed 3600 on upheight − zcDownHeight. Example:
                        ' twHeight 4500 gives (4500 − 3600) / 4500 = 0.2, so a net 15 m² yields 3
                        ' m². At 3600 or below, nothing is written.
                        Dim twHeight As Integer = upheight - zcDownHeight
                        If twHeight > 3600 Then
                            twCal.formula = ""
                            twCal.result = 0
                            Dim tmpPercent As Double = (twHeight - 3600) / twHeight
                            twCal.formula = "墙侧面面积-梁-板-墙体模板：" & CTDbl(wallVolume / 1000 / 1000) & "   " & CTDbl(_colArea / 1000 / 1000) & "   " & CTDbl(_wallArea / 1000 / 1000) & "   " & CTDbl(_gridArea / 1000 / 1000) & "   " & CTDbl(_floorArea / 1000 / 1000) & "   " & CTDbl(tmpPercent)
                            twCal.result = (wallVolume - _colArea - _wallArea - _gridArea - _floorArea) / 1000 / 1000 * tmpPercent
                        End If
                    End If
                    '3.添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)

                Case "单侧墙面一般抹灰" '1.添加算量说明
                    Dim twHeight As Integer = upheight - zcDownHeight
                    ' A QTCGCondition of 0 is taken to mean no threshold. The result is stored
                    ' with check content only, and no remark or quantity is added.
                    If PubModule.QTCGCondition = 0 Then
                        GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                        cptcollection.Add(twCal, subctg)
                        qdcollection.Add(twCal, subctg)
                        Continue For
                    End If
                    ' The 非洞/洞 remark and the extra-floor remark are added only above the
                    ' threshold, and the extra-floor remark only when QTCGZJCCondition is
                    ' positive.
                    If twHeight > PubModule.QTCGCondition Then
                        If bStr Then
                            twCal.remark += "非洞"
                        Else
                            twCal.remark += "洞"
                        End If
                        If PubModule.QTCGZJCCondition > 0 Then
                            twCal.remark += GetAddfloor(twHeight, PubModule.QTCGCondition, PubModule.QTCGZJCCondition) & "增加"
                        End If
                    End If
                    If PubModule.IsUserDefineRule Then
                        ''2.计算成本核算量
                        Dim userDefine As System.Collections.ArrayList = GetUserDefineRule(curOption, subctg)
                        Dim _colArea As Double = 0.0
                        Dim _wallArea As Double = 0.0
                        Dim _gridArea As Double = 0.0
                        Dim _floorArea As Double = 0.0
                        If userDefine IsNot Nothing AndAlso userDefine.Count > 0 Then
                            If userDefine.Contains("柱") Then
                                _colArea = colvolume
                            End If
                            If userDefine.Contains("壁柱") Then
                                _colArea = colvolume
                            End If
                            If userDefine.Contains("墙") Then
                                _wallArea = twvolume
                            End If
                            If userDefine.Contains("梁") Then
                                _gridArea = girderVolume
                            End If
                            If userDefine.Contains("板") Then
                                _floorArea = floorVolume
                            End If
                        End If

                        If twHeight > PubModule.QTCGCondition Then
                            ' Example: twHeight 5000 and QTCGCondition 4000 give 0.2 of the net
                            ' volume.
                            Dim tmpPercent As Double = (twHeight - PubModule.QTCGCondition) / twHeight
                            twCal.formula = "三维体积×成本核算量×比例：" & CTDbl(sldvolume / 1000 / 1000 / 1000) & "   " & CTDbl(_colArea / 1000 / 1000 / 1000) & "   " & CTDbl(_wallArea / 1000 / 1000 / 1000) & "   " & CTDbl(_gridArea / 1000 / 1000 / 1000) & "   " & CTDbl(_floorArea / 1000 / 1000 / 1000) & "   " & CTDbl(tmpPercent)
                            twCal.result = (sldvolume - _colArea - _wallArea - _gridArea - _floorArea) / 1000 / 1000 / 1000 * tmpPercent
                        End If
                    End If
                    '3.添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)

                Case "墙面水泥砂浆2.5" '1.添加算量说明
                    ' '墙面水泥砂浆2.5' computes only when bStr is false. It then charges the whole
                    ' volume less the rule deductions, with no height fraction.
                    If bStr Then
                        GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                        cptcollection.Add(twCal, subctg)
                        qdcollection.Add(twCal, subctg)
                        Continue For
                    End If

                    '不退再抹，按退再抹全墙体积计算
                    If PubModule.IsUserDefineRule Then
                        ''2.计算成本核算量
                        Dim userDefine As System.Collections.ArrayList = GetUserDefineRule(curOption, subctg)
                        Dim _colArea As Double = 0.0
                        Dim _wallArea As Double = 0.0
                        Dim _gridArea As Double = 0.0
                        Dim _floorArea As Double = 0.0
                        If userDefine IsNot Nothing AndAlso userDefine.Count > 0 Then
                            If userDefine.Contains("柱") Then
                                _colArea = colvolume
                            End If
                            If userDefine.Contains("壁柱") Then
                                _colArea = colvolume
                            End If
                            If userDefine.Contains("墙") Then
                                _wallArea = twvolume
                            End If
                            If userDefine.Contains("梁") Then
                                _gridArea = girderVolume
                            End If
                            If userDefine.Contains("板") Then
                                _floorArea = floorVolume
                            End If
                        End If
                        twCal.formula = "三维体积×成本核算量：" & CTDbl(sldvolume / 1000 / 1000 / 1000) & "   " & CTDbl(_colArea / 1000 / 1000 / 1000) & "   " & CTDbl(_wallArea / 1000 / 1000 / 1000) & "   " & CTDbl(_gridArea / 1000 / 1000 / 1000) & "   " & CTDbl(_floorArea / 1000 / 1000 / 1000)
                        twCal.result = (sldvolume - _colArea - _wallArea - _gridArea - _floorArea) / 1000 / 1000 / 1000
                    End If
                    '3.添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)

                Case "墙基础混凝土"
                    '1.添加算量说明
                    Dim bjcqStart As Collection = Nothing
                    Dim bjcqEnd As Collection = Nothing
                    Dim bjcqWall As Collection = Nothing
                    ' '墙基础混凝土' ignores the user rule list. For either matching dedectionType, it
                    ' subtracts colvolume and twvolume from sldvolume directly. The three
                    ' collections above are declared Nothing, so the inner test holds as written.
                    If dedectionType = KcInformation Then
                        If bjcqStart Is Nothing AndAlso bjcqEnd Is Nothing AndAlso bjcqWall Is Nothing Then
                            twCal.formula = ""
                            twCal.result = 0
                            twCal.formula = "三维体积×成本核算量：" & CTDbl(sldvolume / 1000 / 1000 / 1000) & "   " & CTDbl(colvolume / 1000 / 1000 / 1000) & "   " & CTDbl(twvolume / 1000 / 1000 / 1000)
                            twCal.result = (sldvolume - colvolume - twvolume) / 1000 / 1000 / 1000
                        End If
                    ElseIf dedectionType = "DEDECTION_TYPE_2" Then
                        If bjcqStart Is Nothing AndAlso bjcqEnd Is Nothing AndAlso bjcqWall Is Nothing Then
                            twCal.formula = ""
                            twCal.result = 0
                            twCal.formula = "三维体积×成本核算量：" & CTDbl(sldvolume / 1000 / 1000 / 1000) & "   " & CTDbl(colvolume / 1000 / 1000 / 1000) & "   " & CTDbl(twvolume / 1000 / 1000 / 1000)
                            twCal.result = (sldvolume - colvolume - twvolume) / 1000 / 1000 / 1000
                        End If
                    End If
                    '3.添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)

                Case "独立基础垫层"
                    Dim colCurDdZC As Collection = Nothing
                    Dim colCurDtCd As Collection = Nothing
                    Dim colCurDcsy As Collection = Nothing
                    ' '独立基础垫层' mirrors the case above with areas, subtracting colArea and twArea
                    ' from wallVolume in square metres.
                    If dedectionType = KcInformation Then
                        If colCurDdZC Is Nothing AndAlso colCurDtCd Is Nothing AndAlso colCurDcsy Is Nothing Then
                            twCal.formula = "墙侧面面积-梁-板-墙体模板：" & CTDbl(wallVolume / 1000 / 1000) & "   " & CTDbl(colArea / 1000 / 1000) & "   " & CTDbl(twArea / 1000 / 1000)
                            twCal.result = (wallVolume - colArea - twArea) / 1000 / 1000
                        End If
                    ElseIf dedectionType = "DEDECTION_TYPE_2" Then
                        If colCurDdZC Is Nothing AndAlso colCurDtCd Is Nothing AndAlso colCurDcsy Is Nothing Then
                            twCal.formula = "墙侧面面积-梁-板-墙体模板：" & CTDbl(wallVolume / 1000 / 1000) & "   " & CTDbl(colArea / 1000 / 1000) & "   " & CTDbl(twArea / 1000 / 1000)
                            twCal.result = (wallVolume - colArea - twArea) / 1000 / 1000
                        End If
                    End If
                    '3.添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)
                Case "人工土方挖基坑"
                    Dim wallLen As Double = 0.0
                    ' The length comes from the element's location curve, in feet times 304.8. An
                    ' element whose Location is not a LocationCurve gets 0. Example: 32.808 ft
                    ' becomes 10,000 mm, or 10 m.
                    If TypeOf curEle.Location Is LocationCurve Then
                        wallLen = CType(curEle.Location, LocationCurve).Curve.Length * 304.8
                    End If
                    If dedectionType = KcInformation Then
                        twCal.formula = "长度：" & CTDbl(wallLen / 1000)
                        twCal.result = wallLen / 1000
                    ElseIf dedectionType = "DEDECTION_TYPE_2" Then
                        twCal.formula = "长度：" & CTDbl(wallLen / 1000)
                        twCal.result = wallLen / 1000
                    End If
                    '3.添加项目特征
                    GetDedectionsCheckContent(curEle, resultcollection, MemoryProperDataClass.CurType, subctg, twCal)
                    cptcollection.Add(twCal, subctg)
                    qdcollection.Add(twCal, subctg)
                ' Any unmatched subcategory adds nothing to either collection, so its key never
                ' appears. curValue's formula and result are cleared instead.
                Case Else
                    curValue.formula = ""
                    curValue.result = 0
            End Select
        Next
        ' Both collections are complete only after the loop ends, and each is handed on once.
        GetItemResult(cptcollection)
        GetQDResult(qdcollection)
    End Sub


End Class
