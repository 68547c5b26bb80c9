' Builds two parallel sets of quantity results for the current element (curEle), one from data
' gathered at DedMcmPRECISION and one from data gathered at DedMcmPRECISIONQD. It first collects
' the shared inputs: the rectangle test and face area, the related walls, side faces and solids,
' and the flat records from GetTJXParam. It then takes the length from CurGraphy, adding sweep
' midlines for a WallSweep, and the height from GetWallHeight, and builds one characteristic
' string that every result reuses. Each item name listed for MemoryProperDataClass.CurType is
' dispatched through Select Case to CalcTjxLen, CalcTjxArea, CalcTjxKlArea, CalcTjxKLLen or
' GetXsPly. All of these inputs must be ready before the loop, because every branch reads them.
' Under isQDDERule, the two keyed collections are then handed to GetItemResult, GetQDResult and
' GetEnterpriseResult.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports CptLib
Imports Rec
Imports CADLib
Imports GraphicsLib
Imports GraphicsMathLib
Imports BaseControlLib
Imports RevitAPIManagerLib
Imports RevitGeometryLib
Imports CADCreateLib
Imports RevitFamilyLib
Imports CADFamilyLib
Imports DecorateLib
Imports ElevationLib
Imports WallLib
Imports RevitLib
Imports CptLib.Billing
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    Private Sub CalcTJX()
        Dim areaCurFace As Double = 0
        ' areaCurFace goes in as 0 and may be filled by the call; if it is still 0 afterwards, it
        ' is later replaced by length × height.
        Dim isRect As Boolean = IsRectangularWall(m_doc, curEle, areaCurFace, 0)
        Dim tmpWalls As List(Of Wall) = Nothing
        Dim tmpWallQDs As List(Of Wall) = Nothing
        ' When the two precisions are equal, one GetRelationWall call serves both, so tmpWalls and
        ' tmpWallQDs are the same list object.
        If DedMcmPRECISION = DedMcmPRECISIONQD Then
            tmpWalls = GetRelationWall(PubModule.m_doc, colWallLB, curEle, CurGraphy, DedMcmPRECISION)
            tmpWallQDs = tmpWalls
        Else
            tmpWalls = GetRelationWall(PubModule.m_doc, colWallLB, curEle, CurGraphy, DedMcmPRECISION)
            tmpWallQDs = GetRelationWall(PubModule.m_doc, colWallLB, curEle, CurGraphy, DedMcmPRECISIONQD)
        End If

        Dim sideCurFace As Face = Nothing
        Dim sideSolid As Solid = Nothing
        Dim sideCurFaceQD As Face = Nothing
        Dim sideSolidQD As Solid = Nothing
        ' Side faces are fetched only for non-rectangular elements; for rectangular ones the face
        ' and solid variables stay Nothing and are passed on as Nothing to the Calc methods.
        If Not isRect Then
            sideCurFace = GetSideFace(tmpWalls, sideSolid)
            sideCurFaceQD = GetSideFace(tmpWallQDs, sideSolidQD)
        End If

        Dim colSolidQQ As Collection = Nothing
        Dim colSolidTJX As Collection = Nothing
        GetSubQQ(colSolidQQ)
        GetSubTJX(colSolidTJX)

        Dim wallUD As Integer = 0
        Dim wallUDTop As Integer = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, wallUD, wallUDTop)
        Dim wallHeightMM As Integer = GetWallHeight(m_doc, curEle)

        Dim calclenTJX As Integer = 0
        Dim allLen As Double = 0
        Dim decimalNum As Integer = 0  '计算上去的小数部分的小数点数
        Dim reposition As New Collection
        Dim collCharacteristic As New Collection
        Dim allLenQD As Double = 0
        Dim calcHPoleQD As Double = 0
        Dim decimalNumTJX As Integer = 0  '计算上去的小数部分的小数点数
        Dim collCharacteristicQD As New Collection
        Dim repositionQD As New Collection
        Dim imNamePole As String = String.Empty
        Dim cjThickness As Double = 0
        Dim imNamePoleQD As String = String.Empty
        Dim cjthicknessQD As Double = 0
        Dim setTJX As New QM3DCheckIdClass
        Dim setTJXQD As New QM3DCheckIdClass
        calclenTJX = 0  '墙的总长 
        ' With equal precisions, a single GetTJXParam and CalcColumeSideLen call is made and its
        ' results are reused for the DedMcmPRECISIONQD side; otherwise each precision gets its own
        ' calls.
        If DedMcmPRECISION = DedMcmPRECISIONQD Then
            GetTJXParam(CurGraphy, tmpWalls, reposition, setTJX, collCharacteristic)
            allLen = CalcColumeSideLen(curEle, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, setTJX)
            collCharacteristicQD = reposition
            setTJXQD = setTJX
            allLenQD = allLen
        Else
            GetTJXParam(CurGraphy, tmpWalls, reposition, setTJX, collCharacteristic)
            GetTJXParam(CurGraphy, tmpWallQDs, collCharacteristicQD, setTJXQD, repositionQD)
            allLen = CalcColumeSideLen(curEle, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, setTJX)
            allLenQD = CalcColumeSideLen(curEle, DedMcmPRECISIONQD, colPole, colRoom, colWall, colLineDecorate, setTJXQD)
        End If
        decimalNum = 0
        Dim tlen As Integer = 0
        ' reposition is a flat 1-based Collection read in records of ten items: offset 0 adds to
        ' calclenTJX, 1 adds to allLen, 2 adds to decimalNum, 3 is the height, 7 a nested
        ' Collection, 8 the thickness and 9 the name; offsets 4 to 6 are not read. For 20 items, i
        ' takes 1 and 11. Count must be a multiple of ten, or Item(i + k) runs past the end and
        ' throws. tlen, cjThickness and imNamePole keep the last record's values.
        For i As Integer = 1 To reposition.Count Step 10
            calclenTJX += CInt(reposition.Item(i))
            allLen += reposition.Item(i + 1)
            decimalNum = decimalNum + CInt(reposition.Item(i + 2))
            tlen = CInt(reposition.Item(i + 3))
            Dim reallenArray1 As Collection = CType(reposition.Item(i + 7), Collection)
            cjThickness = reposition.Item(i + 8)
            imNamePole = reposition.Item(i + 9)
        Next

        ' Same ten-item layout for the DedMcmPRECISIONQD records, feeding allLenQD, decimalNumTJX,
        ' calcHPoleQD, cjthicknessQD and imNamePoleQD; calclenTJX accumulates across both loops.
        For i As Integer = 1 To collCharacteristicQD.Count Step 10
            calclenTJX += CInt(collCharacteristicQD.Item(i))
            allLenQD += collCharacteristicQD.Item(i + 1)
            decimalNumTJX = decimalNumTJX + CInt(collCharacteristicQD.Item(i + 2))
            calcHPoleQD = CInt(collCharacteristicQD.Item(i + 3))
            Dim reallenArrayQD1 As Collection = CType(collCharacteristicQD.Item(i + 7), Collection)
            cjthicknessQD = collCharacteristicQD.Item(i + 8)
            imNamePoleQD = collCharacteristicQD.Item(i + 9)
        Next

        ' From here on, the length is CurGraphy.CalcLen() converted by CInt, which rounds a .5
        ' fraction to the even integer, and the height is GetWallHeight's value; both replace what
        ' the loops above produced.
        calclenTJX = CInt(CurGraphy.CalcLen())
        tlen = GetWallHeight(m_doc, curEle)
        ' Revit curve lengths are in feet, so × 304.8 gives millimetres; a 2 ft midline adds
        ' 609.6, and 5000 + 609.6 stored back into the Integer becomes 5610.
        If TypeOf curEle Is WallSweep Then
            Dim tmpSolid As Solid = Nothing
            ' Merges all fine-detail solids of the sweep into one solid so GetMidLine2 works on a
            ' single body.
            tmpSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
            Dim tmpo As Solid = tmpSolid
            Dim allCurves As List(Of Curve) = New List(Of Curve)
            Dim curves As List(Of Curve) = GetMidLine2(tmpo, allCurves)
            For Each cur As Curve In curves
                calclenTJX = calclenTJX + cur.Length * 304.8
            Next
        End If
        ' Both operands are in millimetres, so dividing twice by 1000 gives square metres: 5000 ×
        ' 3000 / 1000 / 1000 = 15.
        If areaCurFace = 0 Then
            areaCurFace = calclenTJX * tlen / 1000 / 1000
        End If

        Dim reallenArray3 As New Collection '混凝土坎台
        Dim reallenArray4 As New Collection '混凝土坎台

        Dim intPFID As Integer = GetIntWallpfid()    '获得定额工程量中的pfid
        ' The item names processed below come from this list; duplicate names would make the keyed
        ' Collection.Add calls throw ArgumentException.
        Dim dedectionsArrayRecord As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim collResultQD As New Collection
        Dim collResult As New Collection


        Dim dedKindKey As String = MemoryProperDataClass.CurType
        Dim remark As String = String.Empty
        Dim ss As String = ""
        ' ss becomes the single characteristic text shared by every CalcResult: element
        ' characteristics, wall thickness read from the element type, junction type, height in
        ' metres (tlen 3000 gives 3) and the annotation.
        AddCharacteristic(curEle, ss)

        Dim strCT As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), ProjectSettingLib.ProjectSettingClass.strWallThickness, PubModule.m_doc)
        AddCharacteristic(ProjectSettingLib.ProjectSettingClass.strWallThickness, strCT, ss)  '墙厚 

        ' A CurGraphy that is neither PolyLineBlock nor ArcBlock adds no junction entry.
        If TypeOf CurGraphy Is PolyLineBlock Then
            AddCharacteristic(ProjectSettingLib.ProjectSettingClass.strWallJunctionType, ProjectSettingLib.ProjectSettingClass.strWallJunctionTypeNone, ss) '交接处理方式
        ElseIf TypeOf CurGraphy Is ArcBlock Then
            AddCharacteristic(ProjectSettingLib.ProjectSettingClass.strWallJunctionType, ProjectSettingLib.ProjectSettingClass.strWallJunctionTypeArc, ss) '交接处理方式
        End If

        AddCharacteristic(ProjectSettingLib.ProjectSettingClass.strDecorateHeight, CTDbl(tlen / 1000), ss)   '墙高  
        AddAnnotation(curEle, ss)  '添加备注


        ' Each item starts two results: csQD for the DedMcmPRECISION data and cs for the
        ' DedMcmPRECISIONQD data, both carrying ss, the same remark and the same pfid.
        For Each itemName As String In dedectionsArrayRecord
            Dim l_collRemark As New Collection
            Dim csQD As New CptLib.CalcResult
            csQD.characteristic = ss
            csQD.remark = GetRemark(curEle, curValue.cptClass, itemName)
            Dim cs As New CptLib.CalcResult
            cs.characteristic = ss
            cs.remark = GetRemark(curEle, curValue.cptClass, itemName)
            csQD.pfid = intPFID
            cs.pfid = intPFID
            Select Case itemName
                ' Pattern shared by the computed items: GetUserDefineRule always runs first and
                ' fills conMulti and addMinus, because AndAlso evaluates it before the precision
                ' test. If it succeeds and the precisions are equal, only csQD is computed and
                ' that one object goes into both collections. Otherwise csQD is computed with
                ' conMulti on the DedMcmPRECISION data and cs with addMinus on the
                ' DedMcmPRECISIONQD data.
                Case ZHUANG  '墙计算工程量 对应值是 墙的 净长 面积   
                    ' The remark gets a suffix chosen by the CurGraphy type; other types leave it
                    ' unchanged.
                    If TypeOf CurGraphy Is PolyLineBlock Then
                        csQD.remark += CadLib.GraphyClass4.PLINE_CAB
                        cs.remark += CadLib.GraphyClass4.PLINE_CAB
                    ElseIf TypeOf CurGraphy Is ArcBlock Then
                        csQD.remark += CadLib.GraphyClass4.PLINE_ARC
                        cs.remark += CadLib.GraphyClass4.PLINE_ARC
                    End If
                    If isQDDERule Then
                        Dim conMulti As ArrayList = Nothing  '平均长度、平均面积   *  连接块
                        Dim addMinus As ArrayList = Nothing  '平均长度、平均面积   +  （-）连接块
                        If GetUserDefineRule(dedKindKey, itemName, conMulti, addMinus) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                            CalcTjxLen(calclenTJX, isRect, conMulti, decimalNum, allLen, setTJX, csQD, itemName)
                            collResultQD.Add(csQD, itemName)
                            collResult.Add(csQD, itemName)
                        Else
                            CalcTjxLen(calclenTJX, isRect, conMulti, decimalNum, allLen, setTJX, csQD, itemName)
                            CalcTjxLen(calclenTJX, isRect, addMinus, decimalNumTJX, allLenQD, setTJXQD, cs, itemName)
                            collResultQD.Add(csQD, itemName)
                            collResult.Add(cs, itemName)
                        End If
                    Else
                        ' Without isQDDERule, GetDedectionsCheckContent fills csQD, and the same
                        ' object is stored under itemName in both collections.
                        GetDedectionsCheckContent(curEle, l_collRemark, MemoryProperDataClass.CurType, itemName, csQD)

                        collResultQD.Add(csQD, itemName)
                        collResult.Add(csQD, itemName)
                    End If

                ' csQD's formula and result are reset before any calculation; cs is not reset.
                Case SHUADONGHE   '计算工程量 对应值是 面积
                    csQD.formula = ""
                    csQD.result = 0
                    If TypeOf CurGraphy Is PolyLineBlock Then
                        csQD.remark += CadLib.GraphyClass4.PLINE_CAB
                        cs.remark += CadLib.GraphyClass4.PLINE_CAB
                    ElseIf TypeOf CurGraphy Is ArcBlock Then
                        csQD.remark += CadLib.GraphyClass4.PLINE_ARC
                        cs.remark += CadLib.GraphyClass4.PLINE_ARC
                    End If
                    If isQDDERule Then
                        Dim conMulti As ArrayList = Nothing  '平均长度、平均面积   *  连接块
                        Dim addMinus As ArrayList = Nothing  '平均长度、平均面积   +  （-）连接块
                        If GetUserDefineRule(dedKindKey, itemName, conMulti, addMinus) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                            ' The area call uses the side solid and face, the related walls, the
                            ' ten-item records, length, height, face area, and the thickness and
                            ' name from the last record.
                            CalcTjxArea(sideSolid, sideCurFace, tmpWalls, reposition, calclenTJX, tlen, areaCurFace, isRect, conMulti, cjThickness, imNamePole, allLen, setTJX, csQD, itemName)
                            collResultQD.Add(csQD, itemName)
                            collResult.Add(csQD, itemName)
                        Else
                            CalcTjxArea(sideSolid, sideCurFace, tmpWalls, reposition, calclenTJX, tlen, areaCurFace, isRect, conMulti, cjThickness, imNamePole, allLen, setTJX, csQD, itemName)
                            ' The DedMcmPRECISIONQD call passes calcHPoleQD where the other call
                            ' passes tlen, so each side uses the height from its own records.
                            CalcTjxArea(sideSolidQD, sideCurFaceQD, tmpWallQDs, collCharacteristicQD, calclenTJX, calcHPoleQD, areaCurFace, isRect, addMinus, cjthicknessQD, imNamePoleQD, allLenQD, setTJXQD, cs, itemName)

                            collResultQD.Add(csQD, itemName)

                            collResult.Add(cs, itemName)
                        End If
                    Else
                        GetDedectionsCheckContent(curEle, l_collRemark, MemoryProperDataClass.CurType, itemName, csQD)

                        collResultQD.Add(csQD, itemName)
                        collResult.Add(csQD, itemName)
                    End If

                ' This item stores Collections, not CalcResult objects: GetXsPly builds collArr1
                ' and collArr2 from csQD, cs and ss, and collArr2 goes to collResultQD while
                ' collArr1 goes to collResult. Without isQDDERule, csQD and cs reach GetXsPly
                ' holding only characteristic, remark and pfid.
                Case KANTAI  '坎台
                    Dim collArr1 As New Collection
                    Dim collArr2 As New Collection
                    If isQDDERule Then

                        Dim conMulti As ArrayList = Nothing  '平均面积   *  连接块
                        Dim addMinus As ArrayList = Nothing  '平均面积   +  （-）连接块
                        If GetUserDefineRule(dedKindKey, itemName, conMulti, addMinus) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                            CalcTjxArea(sideSolid, sideCurFace, tmpWalls, reposition, calclenTJX, tlen, areaCurFace, isRect, conMulti, cjThickness, imNamePole, allLen, setTJX, csQD, itemName)
                            ' With a single computation, cs takes csQD.Copy's result instead of
                            ' being computed a second time.
                            cs = csQD.Copy
                        Else
                            CalcTjxArea(sideSolid, sideCurFace, tmpWalls, reposition, calclenTJX, tlen, areaCurFace, isRect, conMulti, cjThickness, imNamePole, allLen, setTJX, csQD, itemName)
                            CalcTjxArea(sideSolidQD, sideCurFaceQD, tmpWallQDs, collCharacteristicQD, calclenTJX, calcHPoleQD, areaCurFace, isRect, addMinus, cjthicknessQD, imNamePoleQD, allLenQD, setTJXQD, cs, itemName)
                        End If

                    End If
                    GetXsPly(itemName, csQD, cs, collArr1, collArr2, ss)
                    collResultQD.Add(collArr2, itemName)
                    collResult.Add(collArr1, itemName)
                ' The area here comes from the side solid and face and areaCurFace only; the
                ' ten-item records and the length are not passed.
                Case KANKUANKLAXIETI  '坎宽  
                    csQD.formula = ""
                    csQD.result = 0
                    If TypeOf CurGraphy Is PolyLineBlock Then
                        csQD.remark += CadLib.GraphyClass4.PLINE_CAB
                        cs.remark += CadLib.GraphyClass4.PLINE_CAB
                    ElseIf TypeOf CurGraphy Is ArcBlock Then
                        csQD.remark += CadLib.GraphyClass4.PLINE_ARC
                        cs.remark += CadLib.GraphyClass4.PLINE_ARC
                    End If
                    If isQDDERule Then
                        Dim conMulti As ArrayList = Nothing  '平均长度*平均高度  *  连接块
                        Dim addMinus As ArrayList = Nothing  '平均长度*平均高度  +  （-）连接块
                        If GetUserDefineRule(dedKindKey, itemName, conMulti, addMinus) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                            CalcTjxKlArea(sideSolid, sideCurFace, tmpWalls, areaCurFace, isRect, conMulti, csQD, itemName)
                            collResultQD.Add(csQD, itemName)
                            collResult.Add(csQD, itemName)
                        Else
                            CalcTjxKlArea(sideSolid, sideCurFace, tmpWalls, areaCurFace, isRect, conMulti, csQD, itemName)
                            CalcTjxKlArea(sideSolidQD, sideCurFaceQD, tmpWallQDs, areaCurFace, isRect, addMinus, cs, itemName)

                            collResultQD.Add(csQD, itemName)
                            collResult.Add(cs, itemName)
                        End If
                    Else
                        ' Without isQDDERule, cs goes to collResultQD and csQD to collResult;
                        ' neither carries a calculated value.
                        collResultQD.Add(cs, itemName)
                        collResult.Add(csQD, itemName)
                    End If
                ' Uses CalcTjxKLLen, which gets neither area nor length, only the side geometry,
                ' walls and rectangle flag.
                Case QIANGSHENKUAN  '墙身宽  
                    csQD.formula = ""
                    csQD.result = 0
                    If TypeOf CurGraphy Is PolyLineBlock Then
                        csQD.remark += CadLib.GraphyClass4.PLINE_CAB
                        cs.remark += CadLib.GraphyClass4.PLINE_CAB
                    ElseIf TypeOf CurGraphy Is ArcBlock Then
                        csQD.remark += CadLib.GraphyClass4.PLINE_ARC
                        cs.remark += CadLib.GraphyClass4.PLINE_ARC
                    End If
                    If isQDDERule Then
                        Dim conMulti As ArrayList = Nothing  '平均长度*平均高度  *  连接块
                        Dim addMinus As ArrayList = Nothing  '平均长度*平均高度  +  （-）连接块
                        If GetUserDefineRule(dedKindKey, itemName, conMulti, addMinus) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                            CalcTjxKLLen(sideSolid, sideCurFace, tmpWalls, isRect, conMulti, csQD, itemName)
                            collResultQD.Add(csQD, itemName)
                            collResult.Add(csQD, itemName)
                        Else
                            CalcTjxKLLen(sideSolid, sideCurFace, tmpWalls, isRect, conMulti, csQD, itemName)
                            CalcTjxKLLen(sideSolidQD, sideCurFaceQD, tmpWallQDs, isRect, addMinus, cs, itemName)
                            collResultQD.Add(csQD, itemName)
                            collResult.Add(cs, itemName)
                        End If
                    Else
                        collResultQD.Add(cs, itemName)
                        collResult.Add(csQD, itemName)
                    End If

                ' Unlisted item names are cleared but never added, so they appear in neither
                ' collection.
                Case Else
                    csQD.formula = ""
                    csQD.result = 0
            End Select
        Next

        ' Only under isQDDERule are the collections used: collResultQD is processed in ZDYDE mode
        ' and collResult in ZDYQD mode, then both go to GetQDResult, and collResult goes on to
        ' GetEnterpriseResult; otherwise the built results are discarded when the method ends.
        If PubModule.isQDDERule = True Then
            GetItemResult(collResultQD, BaseGraphy.Mode.ZDYDE)
            GetItemResult(collResult, BaseGraphy.Mode.ZDYQD)
            GetQDResult(collResultQD, collResult)
            GetEnterpriseResult(collResult)
        End If

    End Sub

End Class
