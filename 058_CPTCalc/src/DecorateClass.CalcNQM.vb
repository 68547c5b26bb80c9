' Computes the quantity results of the current element, curEle, for each class name that applies
' to it, and builds two result sets side by side: one from the DedMcmPRECISION settings and one
' from the DedMcmPRECISIONQD settings. CalcNQM first collects the related walls, the side face and
' solid, and the per-side records from GetNQMParam for each precision. It then sums those records,
' which are flat 17-slot groups, and sends each class name to a Calc* helper or to a local formula
' builder. Every outcome is stored in colqdCalcAreaResult and zdyqdCalcAreaResult under the class
' name. Those two collections go to GetItemResult, GetQDResult and GetEnterpriseResult only when
' PubModule.isQDDERule is set.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports RevitLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Works only on class state: curEle, CurGraphy, the colXxx element collections, the precision
    ''' and hole-condition fields. Nothing is returned; results leave through the final
    ''' GetItem/GetQD/GetEnterprise calls. All per-class work is skipped when the computed element
    ''' height is zero or negative.
    ''' </summary>
    Private Sub CalcNQM()
        ' height starts at zero and goes to IsRectangularWall. Without any further assignment in
        ' this method, it is then passed to every area helper below.
        Dim height As Double = 0.0
        Dim m_doc = PubModule.m_doc
        Dim ele = curEle

        Dim wallLength As Double = 0.0
        ' isRectWall decides how eleheight is measured. In several branches it also decides
        ' whether a formula and result survive at all.
        Dim isRectWall As Boolean = IsRectangularWall(m_doc, ele, height, wallLength)
        Dim relationWalls As List(Of Wall) = Nothing
        Dim relationWallsQD As List(Of Wall) = Nothing
        ' When both precisions match, the related-wall lookup runs only once. Otherwise
        ' GetRelationWall runs once per precision, each with its own precision value.
        If DedMcmPRECISION = DedMcmPRECISIONQD Then
            '要扣的精度、清单精度都相等
            relationWalls = GetRelationWall(PubModule.m_doc, colWallLB, curEle, CurGraphy, DedMcmPRECISION)
            ' Assigning the list shares the same List object, so both result sets work from
            ' identical walls.
            relationWallsQD = relationWalls
        Else
            relationWalls = GetRelationWall(PubModule.m_doc, colWallLB, curEle, CurGraphy, DedMcmPRECISION)
            relationWallsQD = GetRelationWall(PubModule.m_doc, colWallLB, curEle, CurGraphy, DedMcmPRECISIONQD)
        End If
        Dim srcSideFace As Face = Nothing
        Dim srcSideSolid As Solid = Nothing
        Dim srcSideFaceQD As Face = Nothing
        Dim srcSideSolidQD As Solid = Nothing
        ' GetSideFace returns the face and hands back the matching solid through its second
        ' argument. This is done separately for the main wall list and the QD wall list.
        srcSideFace = GetSideFace(relationWalls, srcSideSolid)
        srcSideFaceQD = GetSideFace(relationWallsQD, srcSideSolidQD)
        ' When no side solid was found for the main walls, the union of the element's own
        ' fine-detail solids is used instead. This keeps the bounding-box height measurement below
        ' from reading a missing solid.
        If srcSideSolid Is Nothing Then
            srcSideSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        End If

        Dim houdu As Double = 0.0
        Dim koudu2 As Double = 0.0
        ' The condition string is split by GetConditionValue into two numbers, houdu and koudu2,
        ' through its last two arguments.
        Dim houduString As String = baowen02.KeyStr18360
        GetConditionValue(houduString, houdu, koudu2)
        ' Both values are scaled by the same factor. Later the code compares them for equality to
        ' decide whether one ceiling-area pass can serve both result sets.
        houdu *= 1000000
        koudu2 *= 1000000

        ' Variables without a QD suffix hold data for the main precision; their QD twins hold data
        ' for DedMcmPRECISIONQD. Many of them are reset again inside the height check.
        Dim sumNum As Integer = 0
        Dim sidelen As Double = 0.0
        Dim sideLenQD As Double = 0.0
        Dim sumarea As Double = 0.0
        Dim sumareaqd As Double = 0.0
        Dim collSel As Collection = Nothing
        Dim collSelQD As Collection = Nothing
        Dim collockgird As New Collection
        Dim collongirderQD As New Collection
        Dim collSide As Collection = Nothing
        Dim collSideQD As Collection = Nothing
        Dim countmcdgirder As Integer = 0
        Dim countqqgirder As Integer = 0
        Dim havegirderqqheight As Double = 0.0
        Dim havecongithkqqheight2 As Double = 0.0
        Dim havegirderqqheightString As String = ""
        Dim havegirderqqheightQD As String = ""
        Dim havecongithkqqheightString2 As String = ""
        Dim havecongithkqqheight2QD As String = ""
        Dim havegirderheightmax As Double = 0.0
        Dim havegirderheightmaxQD As Double = 0.0
        Dim girdertype As String = ""
        Dim congithktypeQD As String = ""
        Dim havegirderpfid As Double = 0.0
        Dim havegirderpfidQD As Double = 0.0
        Dim collken As New Collection
        Dim collkenqd As New Collection
        Dim qqover As Boolean = False
        Dim qqoverQD As Boolean = False
        Dim havegirdertype As String = ""
        Dim havegirdertypeQD As String = ""
        ' For a rectangular wall the height comes from GetWallHeight. Otherwise it is the solid's
        ' bounding-box Z extent converted from Revit's internal feet to millimetres by 304.8.
        ' Example: Min.Z 0 and Max.Z 10 give 3048.
        Dim eleheight As Double
        If isRectWall Then
            eleheight = GetWallHeight(PubModule.m_doc, curEle)
        Else
            eleheight = srcSideSolid.GetBoundingBox().Max.Z * 304.8 - srcSideSolid.GetBoundingBox().Min.Z * 304.8
        End If

        ' Each QM3DCheckIdClass gathers element ids in lists (colQQ, colPoleSide, colBoard,
        ' colMCD, colgirder). The non-rule branches below copy these into deduction notes.
        Dim colqqqd As New QM3DCheckIdClass()
        Dim colqqqdQD As New QM3DCheckIdClass()
        ' Maps a side source index to a height. The non-rule MCD branch subtracts that height from
        ' the matching side, selection or MCD entry.
        Dim havesidemcdQQ As New Dictionary(Of Integer, Double)
        Dim havesidemcdQQQD As New Dictionary(Of Integer, Double)
        Dim collMcd As New Collection()
        Dim collMcdQD As New Collection()

        ' Sharing needs both the precision and the hole condition to match. GetNQMParam then runs
        ' once, and every QD output is pointed at the same object or value, collections and
        ' dictionary included.
        If DedMcmPRECISION = DedMcmPRECISIONQD And linearDecoHoleConditionQD = linearDecoHoleCondition Then
            GetNQMParam(relationWalls, CurGraphy, collken, sumarea, havegirderqqheightString, havecongithkqqheightString2, havegirderheightmax, havegirdertype, girdertype, havegirderpfid, collMcd, qqover, havesidemcdQQ, colqqqd, True)
            collkenqd = collken
            sumareaqd = sumarea
            havegirderqqheightQD = havegirderqqheightString
            havecongithkqqheight2QD = havecongithkqqheightString2
            havegirderheightmaxQD = havegirderheightmax
            havegirdertypeQD = havegirdertype
            congithktypeQD = girdertype
            havegirderpfidQD = havegirderpfid
            collMcdQD = collMcd
            qqoverQD = qqover
            havesidemcdQQQD = havesidemcdQQ
            colqqqdQD = colqqqd
        Else
            ' The last argument, True for the main pass and False for the QD pass, is the only
            ' flag that tells GetNQMParam which of the two passes it is serving.
            GetNQMParam(relationWalls, CurGraphy, collken, sumarea, havegirderqqheightString, havecongithkqqheightString2, havegirderheightmax, havegirdertype, girdertype, havegirderpfid, collMcd, qqover, havesidemcdQQ, colqqqd, True)
            GetNQMParam(relationWallsQD, CurGraphy, collkenqd, sumareaqd, havegirderqqheightQD, havecongithkqqheight2QD, havegirderheightmaxQD, havegirdertypeQD, congithktypeQD, havegirderpfidQD, collMcdQD, qqoverQD, havesidemcdQQQD, colqqqdQD, False)
        End If

        Dim stairArea As Double = 0
        ' The stair area is calculated once with the main id set. The same stairArea value is
        ' given to both result sets in every helper call below.
        GetStairsArea(curEle, Nothing, colStair, stairArea, colqqqd)
        ' A zero or negative height produces no results for any class name. The two result
        ' collections are then never created or passed on.
        If Not (eleheight <= 0) Then
            sumNum = 0
            ' CalcColumeSideLen gives the starting side length for each precision. The record
            ' loops below add offset 1 of each record on top of it.
            If DedMcmPRECISION = DedMcmPRECISIONQD Then
                sidelen = CalcColumeSideLen(curEle, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, colqqqd)
                sideLenQD = sidelen
            Else
                sidelen = CalcColumeSideLen(curEle, DedMcmPRECISION, colPole, colRoom, colWall, colLineDecorate, colqqqd)
                sideLenQD = CalcColumeSideLen(curEle, DedMcmPRECISIONQD, colPole, colRoom, colWall, colLineDecorate, colqqqdQD)
            End If
            Dim totalarea As Double = 0
            Dim havegirderheight As Double = 0
            Dim haveMCDHeight As Double = 0
            countmcdgirder = 0
            Dim havegirderarea As Double = 0
            collockgird = New Collection()
            collSel = New Collection()
            collSide = New Collection()
            Dim totalareaQD As Double = 0
            Dim havegirderheightQD As Double = 0
            Dim haveMCDHeightQD As Double = 0
            countqqgirder = 0
            Dim havegirderareaQD As Double = 0
            collongirderQD = New Collection()
            collSelQD = New Collection()
            collSideQD = New Collection()
            havegirderqqheight = 0
            Dim bayWindowArea As Double = 0
            Dim bayWindowFormula As String = ""
            ' SubBayWindowsHole supplies a single bayWindowArea and bayWindowFormula. Both result
            ' sets and every helper that takes them share these values.
            SubBayWindowsHole(curEle, colBayWindow, bayWindowArea, bayWindowFormula)
            Dim maxgirderheight As Double = 0
            Dim eleheightQD As Double = 0
            Dim maxgirderheightQD As Double = 0
            ' collken is a flat Collection with one side record per 17 consecutive slots, so i
            ' takes 1, 18, 35 and so on. Offsets 0 to 13 and 16 are read here. Example: with 34
            ' entries the loop runs for i = 1 and i = 18.
            For i = 1 To collken.Count Step 17
                ' Offsets 0, 1, 4, 5, 7 and 16 are summed. Offsets 2 and 3 are overwritten on each
                ' pass, so maxgirderheight keeps the last record's value. CInt rounds each value
                ' to a whole number with banker's rounding.
                sumNum += CInt(collken(i))
                sidelen += CDbl(collken(i + 1))
                eleheight = CInt(collken(i + 2))
                maxgirderheight = CInt(collken(i + 3))
                totalarea += CInt(collken(i + 4))
                havegirderheight += CInt(collken(i + 5))
                haveMCDHeight += CInt(collken(i + 16))
                ' Offset 6 holds a nested Collection or Nothing. Its items are appended in order
                ' to collockgird, which gathers the items of all records.
                Dim girdercoll As Collection = CType(collken(i + 6), Collection)
                Dim sidecoll As Collection
                Dim selcoll As Collection
                If girdercoll IsNot Nothing Then
                    For j = 1 To girdercoll.Count
                        collockgird.Add(girdercoll(j))
                    Next
                End If
                countmcdgirder += CInt(collken(i + 7))
                Dim itemValue8 As Double = CInt(collken(i + 8))
                Dim itemValue9 As Double = CInt(collken(i + 9))
                ' Offsets 10 and 11 are also nested collections. Flattening them into collSide and
                ' collSel keeps their inner groups of 7 and 6 entries contiguous for the MCD
                ' formula loops.
                sidecoll = CType(collken(i + 10), Collection)
                If sidecoll IsNot Nothing Then
                    For j = 1 To sidecoll.Count
                        collSide.Add(sidecoll(j))
                    Next
                End If
                selcoll = CType(collken(i + 11), Collection)
                If selcoll IsNot Nothing Then
                    For j = 1 To selcoll.Count
                        collSel.Add(selcoll(j))
                    Next
                End If
                ' Offsets 12 and 13 go through CDbl rather than CInt, so their fractional parts
                ' are kept in the sums.
                havegirderarea += CDbl(collken(i + 12))
                havegirderqqheight += CDbl(collken(i + 13))
            Next

            ' The QD records use the same 17-slot layout. Unlike the main loop, offset 2 lands in
            ' eleheightQD, and that value is kept as the QD height for the helpers.
            For i = 1 To collkenqd.Count Step 17
                sumNum += CInt(collkenqd(i))
                sideLenQD += CDbl(collkenqd(i + 1))
                eleheightQD = CInt(collkenqd(i + 2))
                maxgirderheightQD = CInt(collkenqd(i + 3))
                totalareaQD += CInt(collkenqd(i + 4))
                havegirderheightQD += CInt(collkenqd(i + 5))
                haveMCDHeightQD += CInt(collkenqd(i + 16))
                ' Items from QD records are flattened into the QD collections in the same way, so
                ' collSideQD and collSelQD keep their group sizes.
                Dim girdercollQD As Collection = CType(collkenqd(i + 6), Collection)
                Dim sidecollQD As Collection
                Dim selcollQD As Collection
                If girdercollQD IsNot Nothing Then
                    For j = 1 To girdercollQD.Count
                        collongirderQD.Add(girdercollQD(j))
                    Next
                End If
                countqqgirder += CInt(collkenqd(i + 7))
                Dim itemValue8QD As Double = CInt(collkenqd(i + 8))
                Dim itemValue9QD As Double = CInt(collkenqd(i + 9))
                sidecollQD = CType(collkenqd(i + 10), Collection)
                If sidecollQD IsNot Nothing Then
                    For j = 1 To sidecollQD.Count
                        collSideQD.Add(sidecollQD(j))
                    Next
                End If
                selcollQD = CType(collkenqd(i + 11), Collection)
                If selcollQD IsNot Nothing Then
                    For j = 1 To selcollQD.Count
                        collSelQD.Add(selcollQD(j))
                    Next
                End If
                ' Offset 12 of the QD records feeds havegirderareaQD, which later goes to the QD
                ' passes of the board-bottom and girder-bottom helpers.
                havegirderareaQD += CDbl(collkenqd(i + 12))
                havecongithkqqheight2 += CDbl(collkenqd(i + 13))
            Next
            havegirderqqheight = 0
            Dim mingCao = PubModule.IsUserDefineRule
            Dim qqdd As Collection = Nothing
            Dim tjdd As Collection = Nothing
            ' GetSubQQ and GetSubTJX fill qqdd and tjdd. Both are passed unchanged to the
            ' board-bottom, girder, girder-bottom and KL helpers for both result sets.
            GetSubQQ(qqdd)
            GetSubTJX(tjdd)

            ' sumNum is set to the length of CurGraphy, rounded by CInt. This length goes to every
            ' helper and to the local area formula below.
            sumNum = CInt(CurGraphy.CalcLen())
            ' The main height is measured again the same way as before the record loops. This is
            ' the eleheight that the main passes and the formulas receive.
            If isRectWall Then
                eleheight = GetWallHeight(PubModule.m_doc, curEle)
            Else
                eleheight = srcSideSolid.GetBoundingBox().Max.Z * 304.8 - srcSideSolid.GetBoundingBox().Min.Z * 304.8
            End If
            Dim AddTotalArea = New Collection()
            Dim AddTotalAreaQD = New Collection()
            ' One pfid value is put on both results of every class name.
            Dim intWallpfid As Integer = GetIntWallpfid()
            ' Only class names that also appear in appliedList are calculated. Any other name is
            ' skipped without adding an entry.
            Dim classnamecount As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
            Dim colqdCalcAreaResult As Collection = New Collection()
            Dim zdyqdCalcAreaResult As Collection = New Collection()
            Dim projectClassName As String = MemoryProperDataClass.CurType
            Dim preStr As String = String.Empty
            Dim appliedList As Collection = GetAppliedCountItem()
            '获取特性值
            Dim attributevalue As String = ""
            ' attributevalue passes through each AddCharacteristic and AddAnnotation call in turn.
            ' The resulting text becomes the characteristic of every result created in the loop.
            AddCharacteristic(curEle, attributevalue)
            Dim familyname As String = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), baowen02.KeyStr4556, PubModule.m_doc)
            AddCharacteristic(baowen02.KeyStr4556, familyname, attributevalue)
            ' The shape of CurGraphy picks one of two values for the same characteristic. A graphy
            ' of any other type adds no entry for it.
            If TypeOf CurGraphy Is PolyLineBlock Then
                AddCharacteristic(baowen02.KeyStr17274, baowen02.KeyStr17286, attributevalue)
            ElseIf TypeOf CurGraphy Is ArcBlock Then
                AddCharacteristic(baowen02.KeyStr17274, baowen02.KeyStr17294, attributevalue)
            End If
            ' The height is recorded in metres. Example: an eleheight of 3000 becomes 3.
            AddCharacteristic(baowen02.KeyStr17302, CTDbl(eleheight / 1000), attributevalue)
            AddAnnotation(curEle, attributevalue)
            For Each className As String In classnamecount
                If appliedList.Contains(className) Then
                    ' counnotesd collects element ids, keyed by their text, for
                    ' GetDedectionsCheckContent in the non-rule branches. A fresh one per class
                    ' name keeps notes from leaking between names.
                    Dim counnotesd As New Collection()
                    '青单的真实计算结果
                    Dim qdresult As CalcResult = New CalcResult() With {.characteristic = attributevalue, .remark = GetRemark(curEle, curValue.cptClass, className)}
                    qdresult.pfid = intWallpfid
                    '定额的真实计算结果
                    Dim zdresult As CalcResult = New CalcResult() With {.characteristic = attributevalue, .remark = GetRemark(curEle, curValue.cptClass, className)}
                    zdresult.pfid = intWallpfid
                    ' Results are stored with className as the Collection key. Collection.Add
                    ' throws on a duplicate key, so each name may reach these Add calls only once
                    ' per collection.
                    Select Case className
                        Case baowen02.KeyStr6534
                            qdresult.formula = ""
                            qdresult.result = 0
                            ' The same graphy-type suffix is added to both remarks. This happens
                            ' before any calculation, so the helpers receive results that already
                            ' carry it.
                            If TypeOf CurGraphy Is PolyLineBlock Then
                                qdresult.remark += baowen02.KeyStr6368
                                zdresult.remark += baowen02.KeyStr6368
                            ElseIf TypeOf CurGraphy Is ArcBlock Then
                                qdresult.remark += baowen02.KeyStr6378
                                zdresult.remark += baowen02.KeyStr6378
                            End If
                            ' GetUserDefineRule is evaluated first in each AndAlso chain. Both
                            ' rule lists are therefore filled even when the precision check fails,
                            ' and the Else branch uses them.
                            If PubModule.isQDDERule Then
                                Dim qqMCDGirdderRule As ArrayList = Nothing
                                Dim zdyqqMCDGirdderRule As ArrayList = Nothing
                                If GetUserDefineRule(projectClassName, className, qqMCDGirdderRule, zdyqqMCDGirdderRule) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD AndAlso linearDecoHoleCondition = linearDecoHoleConditionQD Then
                                    ' In the shared case one CalcResult object is stored in both
                                    ' collections. Any later change to it through one collection
                                    ' shows in the other.
                                    CalcNqmToBoardBottomArea(srcSideSolid, srcSideFace, collken, relationWalls, sumNum, eleheight, height, isRectWall, qqMCDGirdderRule, qqdd, tjdd, sidelen, maxgirderheight, havegirderarea, havegirdertype, stairArea, totalarea, havegirderqqheightString, bayWindowArea, bayWindowFormula, colqqqd, qdresult, className)
                                    colqdCalcAreaResult.Add(qdresult, className)
                                    zdyqdCalcAreaResult.Add(qdresult, className)
                                Else
                                    CalcNqmToBoardBottomArea(srcSideSolid, srcSideFace, collken, relationWalls, sumNum, eleheight, height, isRectWall, qqMCDGirdderRule, qqdd, tjdd, sidelen, maxgirderheight, havegirderarea, havegirdertype, stairArea, totalarea, havegirderqqheightString, bayWindowArea, bayWindowFormula, colqqqd, qdresult, className)
                                    ' The QD pass swaps in the QD solid, face, records, walls,
                                    ' height, side length and girder values. Length, height, qqdd,
                                    ' tjdd, stair and bay-window values stay common to both
                                    ' passes.
                                    CalcNqmToBoardBottomArea(srcSideSolidQD, srcSideFaceQD, collkenqd, relationWallsQD, sumNum, eleheightQD, height, isRectWall, zdyqqMCDGirdderRule, qqdd, tjdd, sideLenQD, maxgirderheightQD, havegirderareaQD, havegirdertypeQD, stairArea, totalareaQD, havegirderqqheightQD, bayWindowArea, bayWindowFormula, colqqqdQD, zdresult, className)
                                    colqdCalcAreaResult.Add(qdresult, className)
                                    zdyqdCalcAreaResult.Add(zdresult, className)
                                End If
                            Else
                                ' Without the rule flag, only the id notes are checked, and
                                ' qdresult, with its empty formula and zero result, is stored for
                                ' both sets.
                                GetDedectionsCheckContent(curEle, counnotesd, MemoryProperDataClass.CurType, className, qdresult)
                                colqdCalcAreaResult.Add(qdresult, className)
                                zdyqdCalcAreaResult.Add(qdresult, className)
                            End If
                        ' This case adds no remark suffix. Whatever the rule outcome, GetXsPly
                        ' receives both results and fills the two note collections, which are what
                        ' get stored.
                        Case baowen02.KeyStr16784
                            qdresult.formula = ""
                            qdresult.result = 0
                            Dim qdcollNotes = New Collection()
                            Dim zdcollNotes = New Collection()
                            If PubModule.isQDDERule Then
                                Dim qqMCDGirdderRule As ArrayList = Nothing
                                Dim zdyqqMCDGirdderRule As ArrayList = Nothing
                                If GetUserDefineRule(projectClassName, className, qqMCDGirdderRule, zdyqqMCDGirdderRule) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD AndAlso linearDecoHoleCondition = linearDecoHoleConditionQD Then
                                    CalcNqmToBoardBottomArea(srcSideSolid, srcSideFace, collken, relationWalls, sumNum, eleheight, height, isRectWall, qqMCDGirdderRule, qqdd, tjdd, sidelen, maxgirderheight, havegirderarea, havegirdertype, stairArea, totalarea, havegirderqqheightString, bayWindowArea, bayWindowFormula, colqqqd, qdresult, className)
                                    ' Copy gives zdresult its own object with the same values, so
                                    ' GetXsPly can treat the two independently.
                                    zdresult = qdresult.Copy()
                                Else
                                    CalcNqmToBoardBottomArea(srcSideSolid, srcSideFace, collken, relationWalls, sumNum, eleheight, height, isRectWall, qqMCDGirdderRule, qqdd, tjdd, sidelen, maxgirderheight, havegirderarea, havegirdertype, stairArea, totalarea, havegirderqqheightString, bayWindowArea, bayWindowFormula, colqqqd, qdresult, className)
                                    CalcNqmToBoardBottomArea(srcSideSolidQD, srcSideFaceQD, collkenqd, relationWallsQD, sumNum, eleheightQD, height, isRectWall, zdyqqMCDGirdderRule, qqdd, tjdd, sideLenQD, maxgirderheightQD, havegirderareaQD, havegirdertypeQD, stairArea, totalareaQD, havegirderqqheightQD, bayWindowArea, bayWindowFormula, colqqqdQD, zdresult, className)
                                End If
                            End If
                            GetXsPly(className, qdresult, zdresult, qdcollNotes, zdcollNotes, attributevalue)
                            ' The stored values for this class name are the note collections built
                            ' by GetXsPly, not the CalcResult objects themselves.
                            colqdCalcAreaResult.Add(zdcollNotes, className)
                            zdyqdCalcAreaResult.Add(qdcollNotes, className)
                        ' The side height comes from an element property. If the text contains the
                        ' marker key, GetNQMDDHeight works it out from colTp and may clear re;
                        ' plain numeric text is parsed; any other text leaves it at zero.
                        Case baowen02.KeyStr18384
                            Dim sideheight As Double = 0
                            If TypeOf CurGraphy Is PolyLineBlock Then
                                qdresult.remark += baowen02.KeyStr6368
                                zdresult.remark += baowen02.KeyStr6368
                            ElseIf TypeOf CurGraphy Is ArcBlock Then
                                qdresult.remark += baowen02.KeyStr6378
                                zdresult.remark += baowen02.KeyStr6378
                            End If
                            Dim collNotesZD0 = New Collection()
                            Dim collNotesQD0 = New Collection()
                            qdresult.formula = ""
                            qdresult.result = 0
                            Dim re As Boolean = True
                            Dim sideheightString As String = RevitDBOClass.GetProperValue(curEle, PubModule.m_doc, baowen02.KeyStr17622)
                            If sideheightString.Contains(baowen02.KeyStr18300) Then
                                sideheight = GetNQMDDHeight(colTp, curEle, re)
                            ElseIf IsNumeric(sideheightString) Then
                                sideheight = CDbl(sideheightString)
                            End If

                            ' A side height below 0.0001 counts as missing. It falls back to the
                            ' element height, and re is cleared so CalcNqmToCeilingArea is told
                            ' the height did not come from the property.
                            If Math.Abs(sideheight) < 0.0001 Then
                                sideheight = eleheight
                                re = False
                            End If
                            If PubModule.isQDDERule Then
                                Dim heiAddValue As Collection = Nothing
                                Dim heiSubValue As Collection = Nothing
                                ' GetItemAddValue fills two flat collections of pairs. Slot k
                                ' holds a height value, converted with CDbl, and slot k+1 holds
                                ' the key under which that height's result is stored.
                                GetItemAddValue(MemoryProperDataClass.CurType, className, baowen02.KeyStr18488, heiAddValue, heiSubValue)
                                Dim higMCDGirdderRule As ArrayList = Nothing
                                Dim zdyhigMCDGirdderRule As ArrayList = Nothing
                                ' This case shares one pass only when the precisions match and
                                ' houdu equals koudu2, instead of comparing the hole conditions.
                                If GetUserDefineRule(projectClassName, className, higMCDGirdderRule, zdyhigMCDGirdderRule) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD AndAlso houdu = koudu2 Then
                                    ' colNotesHighQD caches results by height text, so a repeated
                                    ' height is calculated once. Example: pairs (2.8,"a",2.8,"b")
                                    ' compute once and store copies under "a" and "b". In this
                                    ' shared branch the add and sub lists use the same cache.
                                    Dim colNotesHighQD = New Collection()
                                    If heiAddValue.Count > 0 Then
                                        For k = 1 To heiAddValue.Count Step 2
                                            If colNotesHighQD.Contains(CStr(heiAddValue(k))) Then
                                                zdresult = CType(colNotesHighQD(heiAddValue(k)), CalcResult).Copy()
                                                ' Copies are stored because zdresult and qdresult
                                                ' are reused on every iteration. Storing the live
                                                ' object would let the next CalcNqmToCeilingArea
                                                ' call overwrite earlier entries.
                                                collNotesQD0.Add(zdresult.Copy(), heiAddValue(k + 1), Nothing, Nothing)
                                            Else
                                                Dim tmdd As Double = CDbl(heiAddValue(k))
                                                ' Heights in the add list are calculated with the
                                                ' main solid, records, walls and side length, and
                                                ' the results land in collNotesQD0.
                                                CalcNqmToCeilingArea(tmdd, sideheight, srcSideSolid, srcSideFace, collken, relationWalls, sumNum, height, isRectWall, re, higMCDGirdderRule, houdu, sidelen, havegirderheightmax, havecongithkqqheightString2, bayWindowArea, bayWindowFormula, stairArea, colqqqd, zdresult, className)
                                                collNotesQD0.Add(zdresult.Copy(), heiAddValue(k + 1), Nothing, Nothing)
                                                colNotesHighQD.Add(zdresult.Copy(), heiAddValue(k), Nothing, Nothing)
                                            End If
                                        Next
                                    End If

                                    If heiSubValue.Count > 0 Then
                                        For k = 1 To heiSubValue.Count Step 2
                                            If colNotesHighQD.Contains(CStr(heiSubValue(k))) Then
                                                qdresult = CType(colNotesHighQD(heiSubValue(k)), CalcResult).Copy()
                                                collNotesZD0.Add(qdresult.Copy(), heiSubValue(k + 1), Nothing, Nothing)
                                            Else
                                                Dim tmdd As Double = CDbl(heiSubValue(k))
                                                ' Heights in the sub list use the QD geometry and
                                                ' records, with results in collNotesZD0. houdu is
                                                ' passed here, which is correct only because this
                                                ' branch requires houdu to equal koudu2.
                                                CalcNqmToCeilingArea(tmdd, sideheight, srcSideSolidQD, srcSideFaceQD, collkenqd, relationWallsQD, sumNum, height, isRectWall, re, zdyhigMCDGirdderRule, houdu, sideLenQD, havegirderheightmaxQD, havecongithkqqheight2QD, bayWindowArea, bayWindowFormula, stairArea, colqqqdQD, qdresult, className)
                                                collNotesZD0.Add(qdresult.Copy(), heiSubValue(k + 1), Nothing, Nothing)
                                                colNotesHighQD.Add(qdresult.Copy(), heiSubValue(k), Nothing, Nothing)
                                            End If
                                        Next
                                    End If
                                    colqdCalcAreaResult.Add(collNotesQD0, className)
                                    zdyqdCalcAreaResult.Add(collNotesZD0, className)
                                Else
                                    ' In the separate branch the add and sub lists get their own
                                    ' caches, qdnotes1 and qdnotesHigh. A height calculated for
                                    ' one list is never reused for the other.
                                    Dim qdnotes1 = New Collection()
                                    If heiAddValue.Count > 0 Then
                                        For k = 1 To heiAddValue.Count Step 2
                                            If qdnotes1.Contains(CStr(heiAddValue(k))) Then
                                                zdresult = CType(qdnotes1(heiAddValue(k)), CalcResult).Copy()
                                                collNotesQD0.Add(zdresult.Copy(), heiAddValue(k + 1), Nothing, Nothing)
                                            Else
                                                Dim tmdd As Double = CDbl(heiAddValue(k))
                                                CalcNqmToCeilingArea(tmdd, sideheight, srcSideSolid, srcSideFace, collken, relationWalls, sumNum, height, isRectWall, re, higMCDGirdderRule, houdu, sidelen, havegirderheightmax, havecongithkqqheightString2, bayWindowArea, bayWindowFormula, stairArea, colqqqd, zdresult, className)
                                                collNotesQD0.Add(zdresult.Copy(), heiAddValue(k + 1), Nothing, Nothing)
                                                qdnotes1.Add(zdresult.Copy(), heiAddValue(k), Nothing, Nothing)
                                            End If
                                        Next
                                    End If
                                    Dim qdnotesHigh = New Collection()
                                    If heiSubValue.Count > 0 Then
                                        For k = 1 To heiSubValue.Count Step 2
                                            If qdnotesHigh.Contains(CStr(heiSubValue(k))) Then
                                                qdresult = CType(qdnotesHigh(heiSubValue(k)), CalcResult).Copy()
                                                collNotesZD0.Add(qdresult.Copy(), heiSubValue(k + 1), Nothing, Nothing)
                                            Else
                                                Dim tmdd As Double = CDbl(heiSubValue(k))
                                                ' The separate QD pass receives koudu2, because here
                                                ' the two values may differ.
                                                CalcNqmToCeilingArea(tmdd, sideheight, srcSideSolidQD, srcSideFaceQD, collkenqd, relationWallsQD, sumNum, height, isRectWall, re, zdyhigMCDGirdderRule, koudu2, sideLenQD, havegirderheightmaxQD, havecongithkqqheight2QD, bayWindowArea, bayWindowFormula, stairArea, colqqqdQD, qdresult, className)
                                                collNotesZD0.Add(qdresult.Copy(), heiSubValue(k + 1), Nothing, Nothing)
                                                qdnotesHigh.Add(qdresult.Copy(), heiSubValue(k), Nothing, Nothing)
                                            End If
                                        Next
                                    End If
                                    colqdCalcAreaResult.Add(collNotesQD0, className)
                                    zdyqdCalcAreaResult.Add(collNotesZD0, className)
                                End If
                            Else
                                ' Without the rule flag, both note collections are stored empty
                                ' for this class name.
                                colqdCalcAreaResult.Add(collNotesQD0, className)
                                zdyqdCalcAreaResult.Add(collNotesZD0, className)
                            End If
                        Case baowen02.KeyStr18404
                            qdresult.formula = ""
                            qdresult.result = 0
                            If TypeOf CurGraphy Is PolyLineBlock Then
                                qdresult.remark += baowen02.KeyStr6368
                                zdresult.remark += baowen02.KeyStr6368
                            ElseIf TypeOf CurGraphy Is ArcBlock Then
                                qdresult.remark += baowen02.KeyStr6378
                                zdresult.remark += baowen02.KeyStr6378
                            End If
                            If PubModule.isQDDERule Then
                                Dim girderRule As ArrayList = Nothing
                                Dim zdygirderRule As ArrayList = Nothing
                                ' The girder case shares one pass whenever the precisions match;
                                ' the hole condition is not checked here.
                                If GetUserDefineRule(projectClassName, className, girderRule, zdygirderRule) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                                    CalcNqmToGirderArea(srcSideSolid, srcSideFace, collken, relationWalls, sumNum, eleheight, height, isRectWall, girderRule, qqdd, tjdd, sidelen, maxgirderheight, stairArea, totalarea, havegirderqqheightString, bayWindowArea, bayWindowFormula, colqqqd, qdresult, className)
                                    colqdCalcAreaResult.Add(qdresult, className)
                                    zdyqdCalcAreaResult.Add(qdresult, className)
                                Else
                                    CalcNqmToGirderArea(srcSideSolid, srcSideFace, collken, relationWalls, sumNum, eleheight, height, isRectWall, girderRule, qqdd, tjdd, sidelen, maxgirderheight, stairArea, totalarea, havegirderqqheightString, bayWindowArea, bayWindowFormula, colqqqd, qdresult, className)
                                    CalcNqmToGirderArea(srcSideSolidQD, srcSideFaceQD, collkenqd, relationWallsQD, sumNum, eleheightQD, height, isRectWall, zdygirderRule, qqdd, tjdd, sideLenQD, maxgirderheightQD, stairArea, totalareaQD, havegirderqqheightQD, bayWindowArea, bayWindowFormula, colqqqdQD, zdresult, className)
                                    colqdCalcAreaResult.Add(qdresult, className)
                                    zdyqdCalcAreaResult.Add(zdresult, className)
                                End If
                            Else
                                GetDedectionsCheckContent(curEle, counnotesd, MemoryProperDataClass.CurType, className, qdresult)
                                colqdCalcAreaResult.Add(qdresult, className)
                                zdyqdCalcAreaResult.Add(qdresult, className)
                            End If
                        Case baowen02.KeyStr18212
                            qdresult.formula = ""
                            qdresult.result = 0
                            Dim mcdNotesQD = New Collection()
                            Dim mcdNotesZD = New Collection()
                            If PubModule.isQDDERule Then
                                Dim montrlqd As ArrayList = Nothing
                                Dim montrlzd As ArrayList = Nothing
                                If GetUserDefineRule(projectClassName, className, montrlqd, montrlzd) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                                    ' The rule-based MCD side area uses the flattened side,
                                    ' selection and MCD collections together with the side-height
                                    ' map. The QD pass below keeps the main solid and face but
                                    ' swaps in all QD collections.
                                    CalcNqmMcdSideArea(srcSideSolid, srcSideFace, collSide, collSel, collMcd, isRectWall, montrlqd, havesidemcdQQ, colqqqd, qdresult, className)
                                    colqdCalcAreaResult.Add(qdresult, className)
                                    zdyqdCalcAreaResult.Add(qdresult, className)
                                Else
                                    CalcNqmMcdSideArea(srcSideSolid, srcSideFace, collSide, collSel, collMcd, isRectWall, montrlqd, havesidemcdQQ, colqqqd, qdresult, className)
                                    CalcNqmMcdSideArea(srcSideSolid, srcSideFace, collSideQD, collSelQD, collMcdQD, isRectWall, montrlzd, havesidemcdQQQD, colqqqdQD, zdresult, className)
                                    colqdCalcAreaResult.Add(qdresult, className)
                                    zdyqdCalcAreaResult.Add(zdresult, className)
                                End If
                            Else
                                Dim tempstringcharhei As String = String.Empty
                                Dim tempstingheigncad As String = String.Empty
                                Dim tempstringmcd As String = String.Empty
                                Dim tempstringsum As String = String.Empty
                                ' This overload returns the rule list directly. When it holds the
                                ' marker key, each colQQ id is added once to counnotesd; the
                                ' Contains check avoids a duplicate-key error.
                                Dim montrl As ArrayList = GetUserDefineRule(projectClassName, className)
                                If montrl IsNot Nothing AndAlso montrl.Count > 0 AndAlso montrl.Contains(baowen02.KeyStr14938) Then
                                    For Each qdkey As Integer In colqqqd.colQQ
                                        If Not counnotesd.Contains(CStr(qdkey)) Then
                                            counnotesd.Add(qdkey, qdkey.ToString())
                                        End If
                                    Next
                                End If
                                tempstringcharhei = String.Empty
                                tempstingheigncad = String.Empty
                                tempstringsum = String.Empty
                                Dim width = 0.0
                                qdresult.formula = ""
                                qdresult.result = 0
                                ' collSide holds groups of 7: width is half of offset 0 minus
                                ' offset 2, offset 1 is the height, offsets 4 and 5 appear only in
                                ' the formula, and offset 6 is the source index. Example: 600 and
                                ' 200 give width 200; with height 3000 and no MCD height the area
                                ' is 0.2 × 3 = 0.6.
                                If collSide IsNot Nothing Then
                                    For i = 1 To collSide.Count Step 7
                                        width = (collSide(i) - collSide(i + 2)) / 2
                                        Dim sideSourceIndex As Integer = CInt(collSide(i + 6))
                                        Dim canconMcdHeight = 0.0
                                        If havesidemcdQQ.ContainsKey(sideSourceIndex) Then canconMcdHeight = havesidemcdQQ(sideSourceIndex)
                                        tempstringcharhei += baowen02.KeyStr15090 + CTDbl(collSide(i + 4) / 1000) + baowen02.KeyStr18248 + CTDbl(CInt(collSide(i + 5)) / 1000) + baowen02.KeyStr18262 + baowen02.KeyStr15038 + CTDbl(canconMcdHeight / 1000) + baowen02.KeyStr5344 + baowen02.KeyStr5434 + CTDbl(CInt(width) / 1000) & baowen02.KeyStr4908
                                        ' The width is rounded by CInt before use, and both
                                        ' factors are divided by 1000, so the area is added in
                                        ' square metres.
                                        qdresult.result += CInt(width) / 1000 * (CInt(collSide(i + 1)) - canconMcdHeight) / 1000
                                    Next
                                End If
                                ' collSel holds groups of 6. The height term is offset 1 minus
                                ' (offset 4 minus the MCD height). Example: width (600−200)/2 =
                                ' 200, offset 1 3000, offset 4 900, no MCD height gives 0.2 × (3.0
                                ' − 0.9) = 0.42.
                                If collSel IsNot Nothing Then
                                    For i = 1 To collSel.Count Step 6
                                        width = (collSel(i) - collSel(i + 2)) / 2
                                        Dim selSourceIndex As Integer = CInt(collSel(i + 5))
                                        Dim canconMcdHeight1 = 0.0
                                        If havesidemcdQQ.ContainsKey(selSourceIndex) Then canconMcdHeight1 = havesidemcdQQ(selSourceIndex)
                                        tempstingheigncad &= baowen02.KeyStr15120 & CTDbl(CInt(collSel(i + 1)) / 1000) & baowen02.KeyStr15136 & CTDbl(CInt(collSel(i + 4)) / 1000) & baowen02.KeyStr15038 & CTDbl(canconMcdHeight1 / 1000) & baowen02.KeyStr15150 & CTDbl(CInt(width) / 1000) & baowen02.KeyStr4908
                                        qdresult.result += CInt(width) / 1000 * (CInt(collSel(i + 1)) / 1000 - CInt(collSel(i + 4) - canconMcdHeight1) / 1000)
                                    Next
                                End If
                                ' collMcd holds groups of 4: width is half of offset 0 minus
                                ' offset 1, offset 2 is the height, and offset 3 is the source
                                ' index. Width is not rounded here. Example: (500−100)/2 = 200
                                ' with height 2100 gives 2.1 × 0.2 = 0.42.
                                If collMcd IsNot Nothing Then
                                    For i = 1 To collMcd.Count Step 4
                                        width = (collMcd(i) - collMcd(i + 1)) / 2
                                        Dim mcdSourceIndex As Integer = CInt(collMcd(i + 3))
                                        Dim canconMcdHeight2 = 0.0
                                        If havesidemcdQQ.ContainsKey(mcdSourceIndex) Then canconMcdHeight2 = havesidemcdQQ(mcdSourceIndex)
                                        tempstringmcd += baowen02.KeyStr15168 + CTDbl(collMcd(i + 2) / 1000) + baowen02.KeyStr15038 + CTDbl(canconMcdHeight2 / 1000) + baowen02.KeyStr5344 + baowen02.KeyStr5434 + CTDbl(CInt(width) / 1000) & baowen02.KeyStr4908
                                        qdresult.result += (collMcd(i + 2) / 1000 - canconMcdHeight2 / 1000) * width / 1000
                                    Next
                                End If

                                ' Every piece is appended with a trailing separator. Substring
                                ' drops that last character before the part is wrapped in the
                                ' prefix and suffix keys, and empty parts add nothing.
                                If tempstingheigncad.Length > 0 Then
                                    tempstingheigncad = baowen02.KeyStr15186 & tempstingheigncad.Substring(0, tempstingheigncad.Length - 1) & baowen02.KeyStr5344
                                End If
                                If tempstringcharhei.Length > 0 Then
                                    tempstringcharhei = baowen02.KeyStr15186 & tempstringcharhei.Substring(0, tempstringcharhei.Length - 1) & baowen02.KeyStr5344
                                End If
                                If tempstringmcd.Length > 0 Then
                                    tempstringmcd = baowen02.KeyStr15186 & tempstringmcd.Substring(0, tempstringmcd.Length - 1) & baowen02.KeyStr5344
                                End If
                                ' The parts join in a fixed order: selection entries, then side
                                ' entries, then MCD entries.
                                tempstringsum = tempstingheigncad & tempstringcharhei & tempstringmcd
                                qdresult.formula = tempstringsum
                                ' When the first character of the joined formula equals
                                ' KeyStr4908, only that character is removed.
                                If (qdresult.formula.Length > 0) AndAlso (qdresult.formula.Substring(0, 1) = baowen02.KeyStr4908) Then
                                    qdresult.formula = qdresult.formula.Substring(1, qdresult.formula.Length - 1)
                                End If
                                ' For a non-rectangular wall, the formula and area are cleared.
                                ' The collected ids still go through GetDedectionsCheckContent
                                ' below.
                                If Not isRectWall Then
                                    qdresult.formula = ""
                                    qdresult.result = 0
                                End If

                                GetDedectionsCheckContent(curEle, counnotesd, MemoryProperDataClass.CurType, className, qdresult)
                                colqdCalcAreaResult.Add(qdresult, className)
                                zdyqdCalcAreaResult.Add(qdresult, className)
                            End If
                        Case baowen02.KeyStr18424
                            qdresult.formula = ""
                            qdresult.result = 0
                            If TypeOf CurGraphy Is PolyLineBlock Then
                                qdresult.remark += baowen02.KeyStr6368
                                zdresult.remark += baowen02.KeyStr6368
                            ElseIf TypeOf CurGraphy Is ArcBlock Then
                                qdresult.remark += baowen02.KeyStr6378
                                zdresult.remark += baowen02.KeyStr6378
                            End If
                            If PubModule.isQDDERule Then
                                Dim cxwbwrq As ArrayList = Nothing
                                Dim zdycxwbwrq As ArrayList = Nothing
                                ' The girder-bottom case follows the girder case: the precisions
                                ' alone decide sharing, and the QD pass swaps in the QD geometry
                                ' and records.
                                If GetUserDefineRule(projectClassName, className, cxwbwrq, zdycxwbwrq) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                                    CalcNqmAddGirderBottomArea(srcSideSolid, srcSideFace, collken, relationWalls, sumNum, eleheight, height, isRectWall, cxwbwrq, qqdd, tjdd, sidelen, maxgirderheight, havegirderarea, havegirdertype, stairArea, totalarea, havegirderqqheightString, bayWindowArea, bayWindowFormula, colqqqd, qdresult, className)
                                    colqdCalcAreaResult.Add(qdresult, className)
                                    zdyqdCalcAreaResult.Add(qdresult, className)
                                Else
                                    CalcNqmAddGirderBottomArea(srcSideSolid, srcSideFace, collken, relationWalls, sumNum, eleheight, height, isRectWall, cxwbwrq, qqdd, tjdd, sidelen, maxgirderheight, havegirderarea, havegirdertype, stairArea, totalarea, havegirderqqheightString, bayWindowArea, bayWindowFormula, colqqqd, qdresult, className)
                                    CalcNqmAddGirderBottomArea(srcSideSolidQD, srcSideFaceQD, collkenqd, relationWallsQD, sumNum, eleheightQD, height, isRectWall, zdycxwbwrq, qqdd, tjdd, sideLenQD, maxgirderheightQD, havegirderareaQD, havegirdertypeQD, stairArea, totalareaQD, havegirderqqheightQD, bayWindowArea, bayWindowFormula, colqqqdQD, zdresult, className)
                                    colqdCalcAreaResult.Add(qdresult, className)
                                    zdyqdCalcAreaResult.Add(zdresult, className)
                                End If
                            Else
                                GetDedectionsCheckContent(curEle, counnotesd, MemoryProperDataClass.CurType, className, qdresult)
                                colqdCalcAreaResult.Add(qdresult, className)
                                zdyqdCalcAreaResult.Add(qdresult, className)
                            End If
                        Case baowen02.KeyStr18440
                            If PubModule.isQDDERule Then
                                Dim robtmrqqrule As ArrayList = Nothing
                                Dim robtmzdyrule As ArrayList = Nothing
                                If GetUserDefineRule(projectClassName, className, robtmrqqrule, robtmzdyrule) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                                    ' Both passes of CalcNqmJsjArea use the main solid and face.
                                    ' Only the walls, height, rule, girder height and id set
                                    ' differ between them.
                                    CalcNqmJsjArea(srcSideSolid, srcSideFace, relationWalls, height, sumNum, eleheight, isRectWall, robtmrqqrule, maxgirderheight, colqqqd, qdresult, className)
                                    colqdCalcAreaResult.Add(qdresult, className)
                                    zdyqdCalcAreaResult.Add(qdresult, className)
                                Else
                                    CalcNqmJsjArea(srcSideSolid, srcSideFace, relationWalls, height, sumNum, eleheight, isRectWall, robtmrqqrule, maxgirderheight, colqqqd, qdresult, className)
                                    CalcNqmJsjArea(srcSideSolid, srcSideFace, relationWallsQD, height, sumNum, eleheightQD, isRectWall, robtmzdyrule, maxgirderheightQD, colqqqdQD, zdresult, className)
                                    colqdCalcAreaResult.Add(qdresult, className)
                                    zdyqdCalcAreaResult.Add(zdresult, className)
                                End If
                            Else
                                ' In the non-rule branch, keys in the user rule pick which colqqqd
                                ' id groups enter counnotesd and whether a girder height is
                                ' deducted.
                                Dim userRule As ArrayList = GetUserDefineRule(projectClassName, className)
                                Dim girderDeductHeight As Double = 0
                                Dim heightFormula As String = String.Empty
                                Dim mcdFormula As String = String.Empty
                                Dim mcdArea As Double = 0
                                Dim girderFormula As String = String.Empty
                                If userRule IsNot Nothing AndAlso userRule.Count > 0 Then
                                    If userRule.Contains(baowen02.KeyStr5272) Then
                                        For Each poleId As Integer In colqqqd.colPoleSide
                                            If Not counnotesd.Contains(CStr(poleId)) Then
                                                counnotesd.Add(poleId, poleId.ToString())
                                            End If
                                        Next
                                    End If
                                    ' Either of two keys deducts maxgirderheight, the offset-3
                                    ' value of the last main record, from the element height.
                                    If userRule.Contains(baowen02.KeyStr4670) OrElse userRule.Contains(baowen02.KeyStr4678) Then
                                        girderDeductHeight = maxgirderheight
                                        For Each boardId As Integer In colqqqd.colBoard
                                            If Not counnotesd.Contains(CStr(boardId)) Then
                                                counnotesd.Add(boardId, boardId.ToString())
                                            End If
                                        Next
                                    End If
                                    If userRule.Contains(baowen02.KeyStr4690) Then
                                        heightFormula = havegirderqqheightString & bayWindowFormula
                                        mcdFormula = havecongithkqqheightString2 & bayWindowFormula
                                        mcdArea += bayWindowArea
                                        For Each mcdId As Integer In colqqqd.colMCD
                                            If Not counnotesd.Contains(CStr(mcdId)) Then
                                                counnotesd.Add(mcdId, mcdId.ToString())
                                            End If
                                        Next
                                    End If
                                    ' Two different keys, as well as the separate key checked
                                    ' further down, all add the colgirder ids. The Contains checks
                                    ' keep any id from being added twice.
                                    If userRule.Contains(baowen02.KeyStr14926) OrElse userRule.Contains(baowen02.KeyStr4702) Then
                                        For Each girderId As Integer In colqqqd.colgirder
                                            If Not counnotesd.Contains(CStr(girderId)) Then
                                                counnotesd.Add(girderId, girderId.ToString())
                                            End If
                                        Next
                                    End If
                                    If userRule.Contains(baowen02.KeyStr14938) Then
                                        For Each qqId As Integer In colqqqd.colQQ
                                            If Not counnotesd.Contains(CStr(qqId)) Then
                                                counnotesd.Add(qqId, qqId.ToString())
                                            End If
                                        Next
                                    End If
                                    If userRule.Contains(baowen02.KeyStr4722) Then
                                        For Each girderId2 As Integer In colqqqd.colgirder
                                            If Not counnotesd.Contains(CStr(girderId2)) Then
                                                counnotesd.Add(girderId2, girderId2.ToString())
                                            End If
                                        Next
                                    End If
                                    havegirderqqheight = 0
                                End If
                                qdresult.formula = ""
                                qdresult.result = 0
                                ' An area appears only when the remaining height exceeds 3600 and
                                ' the wall is rectangular. CLng rounds the remaining height to a
                                ' whole value. Example: sumNum 5000, eleheight 4200, no deduction
                                ' gives 5 × 4.2 = 21; with a deduction of 700 the remaining 3500
                                ' gives zero.
                                If eleheight - girderDeductHeight > 3600 Then
                                    If Not isRectWall Then
                                        qdresult.formula = ""
                                        qdresult.result = 0
                                    Else
                                        qdresult.formula = baowen02.KeyStr5798 & CTDbl(sumNum / 1000) & baowen02.KeyStr5808 & CTDbl(eleheight / 1000) & baowen02.KeyStr5504 & CTDbl(girderDeductHeight / 1000) & baowen02.KeyStr15030
                                        qdresult.result = sumNum * CLng(eleheight - girderDeductHeight) / 1000 / 1000
                                    End If
                                End If
                                ' GetDedectionsCheckContent always runs, so the collected ids are
                                ' recorded even when the area is zero.
                                GetDedectionsCheckContent(curEle, counnotesd, MemoryProperDataClass.CurType, className, qdresult)
                                colqdCalcAreaResult.Add(qdresult, className)
                                zdyqdCalcAreaResult.Add(qdresult, className)
                            End If
                        Case baowen02.KeyStr18458
                            If PubModule.isQDDERule Then
                                Dim jsjcgdd As ArrayList = Nothing
                                Dim Jsjcgqqdd As ArrayList = Nothing
                                If GetUserDefineRule(projectClassName, className, jsjcgdd, Jsjcgqqdd) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                                    ' CalcNqmJsjCGArea needs no solid or face. It works only from
                                    ' the length, height, rule, girder height and id set.
                                    CalcNqmJsjCGArea(sumNum, eleheight, isRectWall, jsjcgdd, maxgirderheight, colqqqd, qdresult, className)
                                    colqdCalcAreaResult.Add(qdresult, className)
                                    zdyqdCalcAreaResult.Add(qdresult, className)
                                Else
                                    CalcNqmJsjCGArea(sumNum, eleheight, isRectWall, jsjcgdd, maxgirderheight, colqqqd, qdresult, className)
                                    CalcNqmJsjCGArea(sumNum, eleheightQD, isRectWall, Jsjcgqqdd, maxgirderheightQD, colqqqdQD, zdresult, className)
                                    colqdCalcAreaResult.Add(qdresult, className)
                                    zdyqdCalcAreaResult.Add(zdresult, className)
                                End If
                            Else
                                GetDedectionsCheckContent(curEle, counnotesd, MemoryProperDataClass.CurType, className, qdresult)
                                colqdCalcAreaResult.Add(qdresult, className)
                                zdyqdCalcAreaResult.Add(qdresult, className)
                            End If
                        ' The KL case does not depend on isQDDERule. It shares one pass only when
                        ' both precision and hole condition match, and both passes use the main
                        ' solid and face.
                        Case baowen02.KeyStr16800
                            Dim klRule As ArrayList = Nothing
                            Dim klRuleQD As ArrayList = Nothing
                            If GetUserDefineRule(projectClassName, className, klRule, klRuleQD) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD AndAlso linearDecoHoleConditionQD = linearDecoHoleCondition Then
                                CalcNqmKLArea(srcSideSolid, srcSideFace, relationWalls, height, isRectWall, klRule, DedMcmPRECISION, qqdd, tjdd, stairArea, bayWindowArea, bayWindowFormula, qdresult, className, True)
                                colqdCalcAreaResult.Add(qdresult, className)
                                zdyqdCalcAreaResult.Add(qdresult, className)
                            Else
                                CalcNqmKLArea(srcSideSolid, srcSideFace, relationWalls, height, isRectWall, klRule, DedMcmPRECISION, qqdd, tjdd, stairArea, bayWindowArea, bayWindowFormula, qdresult, className, True)
                                CalcNqmKLArea(srcSideSolid, srcSideFace, relationWallsQD, height, isRectWall, klRuleQD, DedMcmPRECISIONQD, qqdd, tjdd, stairArea, bayWindowArea, bayWindowFormula, zdresult, className, False)
                                colqdCalcAreaResult.Add(qdresult, className)
                                zdyqdCalcAreaResult.Add(zdresult, className)
                            End If
                        ' Two class names share the MCD length helper. Between its passes, only
                        ' the precision value and the rule list change.
                        Case baowen02.KeyStr18224, baowen02.KeyStr18236
                            Dim mcczqd As ArrayList = Nothing
                            Dim mccczd As ArrayList = Nothing
                            If GetUserDefineRule(projectClassName, className, mcczqd, mccczd) AndAlso DedMcmPRECISION = DedMcmPRECISIONQD Then
                                CalcNqmMCDLenght(srcSideSolid, srcSideFace, DedMcmPRECISION, mcczqd, qdresult, className)
                                colqdCalcAreaResult.Add(qdresult, className)
                                zdyqdCalcAreaResult.Add(qdresult, className)
                            Else
                                CalcNqmMCDLenght(srcSideSolid, srcSideFace, DedMcmPRECISION, mcczqd, qdresult, className)
                                CalcNqmMCDLenght(srcSideSolid, srcSideFace, DedMcmPRECISIONQD, mccczd, zdresult, className)
                                colqdCalcAreaResult.Add(qdresult, className)
                                zdyqdCalcAreaResult.Add(zdresult, className)
                            End If
                        ' A class name with no matching case is given an empty formula and zero
                        ' result. It is not added to either collection.
                        Case Else
                            qdresult.formula = ""
                            qdresult.result = 0
                    End Select
                End If
            Next
            ' Only with the rule flag are the collections processed: GetItemResult runs once per
            ' set with its own mode, then GetQDResult combines both sets, then GetEnterpriseResult
            ' reads the second set.
            If PubModule.isQDDERule Then
                GetItemResult(colqdCalcAreaResult, BaseGraphy.Mode.ZDYDE)
                GetItemResult(zdyqdCalcAreaResult, BaseGraphy.Mode.ZDYQD)
                GetQDResult(colqdCalcAreaResult, zdyqdCalcAreaResult)
                GetEnterpriseResult(zdyqdCalcAreaResult)
            End If
        End If
    End Sub

End Class
