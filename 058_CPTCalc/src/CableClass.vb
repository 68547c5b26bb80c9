' Computes trench quantities for the current Revit element (curEle) and hands them to the base
' class for rule and bill processing. Calc first resets the three neighbour collections and fills
' them by class name. CalcTrench then splits the element's solids by height and derives an axis
' curve, side faces, template faces and brush faces. It walks the calculation items configured for
' the current type, and for each item builds a pair of CalcResult values, one per rule set, stored
' in two keyed collections. Volume, length and area items subtract the overlap with the collected
' neighbours, and Revit feet are converted to millimetres (×304.8) or to square and cubic metres
' (×0.3048 per dimension).
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib

''' <summary>
''' Trench calculator for one element at a time. It overrides Calc and InitIntersectComponent of
''' BaseGraphy and works on the element, document and current graphic that the base class holds
''' (curEle, m_doc, CurGraphy).
''' </summary>
Public Class CableClass : Inherits BaseGraphy
    Public Shared MFno As Integer = 901
    ''' <summary>
    ''' Neighbours classified as CableTunnelClass by GetAllDGInterElems. The volume, length and area
    ''' routines subtract overlap with them when a rule lists "底板实体".
    ''' </summary>
    Public colDG As Collection
    ''' <summary>
    ''' Neighbours classified as GIRDERClass whose element id is lower than the current element's
    ''' id.
    ''' </summary>
    Public colDLG As Collection
    ''' <summary>
    ''' Neighbours classified as TXJCclass. They are subtracted when a rule lists "套管实体" or
    ''' "穿越结构实体".
    ''' </summary>
    Public colTXJC As Collection
    ''' <summary>
    ''' The same three class names that GetAllDGInterElems matches when it sorts neighbours into
    ''' colDG, colDLG and colTXJC.
    ''' </summary>
    Public Shared NeedSubClassNames As String() = {"CableTunnelClass", "GIRDERClass", "TXJCclass"}
    ''' <summary>
    ''' Order matters here. The collections must exist before GetAllDGInterElems adds to them, and
    ''' CalcTrench reads them through the filter and intersect helpers, so it runs last.
    ''' </summary>
    Public Overrides Sub Calc()
        InitIntersectComponent()
        GetAllDGInterElems(curEle.Document, curEle)
        SetPosValue(True)
        CalcTrench()

    End Sub

    ''' <summary>
    ''' Gives each run fresh collections, so neighbours found for a previous element do not carry
    ''' over into this one.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colDG = New Collection
        colDLG = New Collection
        colTXJC = New Collection
    End Sub

#Region "其他方法"

#Region "体积方法"

#Region "挖槽"
    ''' <summary>
    ''' Drives the whole calculation for one element. Geometry and type parameters are gathered once
    ''' up front. Then every item name from GetClassnameCount is computed in turn. Finally both
    ''' result collections go through the base-class rule steps when isQDDERule is set.
    ''' </summary>
    Private Sub CalcTrench()
        ' Starting length in millimetres. GetTrenchInfo below replaces it with the length of the
        ' element's own axis curve whenever it finds one.
        Dim len As Double = CurGraphy.CalcLen
        ' TransAreaobjToLineObj turns the largest-area outline from CalcGeometry2D into line
        ' objects. A Nothing or empty result leaves templateLen at 0.
        Dim listAreaObj As Collection = TransAreaobjToLineObj(CalcGeometry2D.GetMaxAreaGraphy(m_doc, m_app, curEle))
        Dim templateLen As Double = 0
        If listAreaObj IsNot Nothing AndAlso listAreaObj.Count > 0 Then
            ' templateLen keeps the length of the last outline line that is not parallel to
            ' CurGraphy. With several such lines only the last one counts.
            For Each oneObj As CadLib.GraphicsBlock In listAreaObj

                If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(oneObj, CurGraphy) Then
                    templateLen = oneObj.CalcLen
                End If
            Next
        End If
        Dim pd As Double = 0
        Dim pg As Double = 0
        Dim ph As Double = 0
        ' Type parameters are read in millimetres (feet × 304.8). Any exception stops the
        ' remaining reads and leaves their values at 0 rather than failing the calculation.
        Try
            Dim pDiameter As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "OuterDiameter")
            If pDiameter IsNot Nothing Then
                ' CInt rounds to the nearest whole millimetre. For example, 0.3609 ft becomes
                ' 110.0 mm and is stored as 110.
                pd = CInt(pDiameter.AsDouble * 304.8)
            End If

            Dim pWidth As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "Width")
            If pWidth IsNot Nothing Then
                pg = CInt(pWidth.AsDouble * 304.8)
            End If

            Dim pOuterHeight As Parameter = RevitLib.RevitVersionClass.GetElemParameter(m_doc.GetElement(curEle.GetTypeId), "OuterHeight")
            If pOuterHeight IsNot Nothing Then
                Dim outerHeight As Double = pOuterHeight.AsDouble * 304.8
            End If

            ' The type parameter "H" is preferred, and "高度" is tried only when "H" is absent.
            ' Unlike pd and pg, ph is not rounded.
            Dim pHight As Parameter = m_doc.GetElement(curEle.GetTypeId).LookupParameter("H")
            If pHight Is Nothing Then
                pHight = m_doc.GetElement(curEle.GetTypeId).LookupParameter("高度")
            End If
            If pHight IsNot Nothing Then
                ph = pHight.AsDouble * 304.8
            End If
        Catch ex As Exception

        End Try

        ' GetTrenchSolid fills trenchSolid, gbSolid and dbSolid from the element's solids grouped
        ' by centroid height. They stay Nothing when the element yields no solids.
        Dim trenchSolid As Solid = Nothing
        Dim gbSolid As Solid = Nothing
        Dim dbSolid As Solid = Nothing
        Dim listSideFace As New List(Of PlanarFace)
        Dim sideFaceArea As Double = 0.0
        Dim templateFaceArea As Double = 0.0
        Dim listTemplateFace As New List(Of Face)
        Dim burshArea As Double = 0.0
        Dim listBurshFace As New List(Of Face)
        Dim listCurve As New List(Of Curve)
        Dim listMidLine As New List(Of Curve)
        GetTrenchSolid(curEle, trenchSolid, gbSolid, dbSolid)
        ' The axis comes from the element's location curve when it has one; otherwise GetMidLine1
        ' derives it from the body solid. With neither, listCurve stays empty and the length item
        ' totals 0.
        If curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
            listCurve.Add(DirectCast(curEle.Location, LocationCurve).Curve)
        ElseIf trenchSolid IsNot Nothing Then
            listCurve = GetMidLine1(trenchSolid, listMidLine, 0)
        End If


        ' Besides collecting faces and their areas in square metres, this overwrites len with the
        ' axis length in millimetres. Every later formula that uses len therefore sees that value
        ' rather than CurGraphy.CalcLen.
        GetTrenchInfo(curEle, len, trenchSolid, gbSolid, listSideFace, sideFaceArea, templateFaceArea, listTemplateFace, burshArea, listBurshFace)

        Dim TQId As Integer = -1
        Dim gjqId As Integer = -1
        Dim TQGD As String = String.Empty
        Dim QDDE As String = ""
        ' GetTQD fills the ids, the TQGD string and QDDE for the element. IsMs then derives a flag
        ' from TQGD, which AddTQDCharacteristic and AddTQDRemark both receive.
        GetTQD(curEle, "", TQId, gjqId, TQGD, QDDE)
        Dim bIsMs As Boolean = IsMs(TQGD)

        ' Item names configured for the current type. Each name becomes the key in both result
        ' collections, so a name repeated in this list would make Collection.Add throw.
        Dim listCalcItem As Collection = GetClassnameCount(MemoryProperDataClass.CurType)

        Dim colModuleResult As New Collection
        Dim colQdResult As New Collection
        Dim CurType As String = MemoryProperDataClass.CurType

        Dim className As String = String.Empty
        Dim gjqName As String = ""
        ' The AddCharacteristic calls and AddAnnotation build up gjqName, which becomes the
        ' characteristic text of every CalcResult created in the loop.
        AddCharacteristic(curEle, gjqName)
        AddTQDCharacteristic(TQId, gjqId, bIsMs, QDDE, gjqName)
        ' The type's "型号" value is added to the characteristic after the TQD part.
        Dim uType As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), "型号", m_doc)
        AddCharacteristic("型号", uType, gjqName)
        AddAnnotation(curEle, gjqName)
        For Each calc As String In listCalcItem
            ' Each item gets two results: calcResultZDY is filled from arrRule and calcResultPQ
            ' from arrRuleQD. When a single rule serves both, the ZDY result is stored in both
            ' collections.
            Dim calcResultZDY As New CptLib.CalcResult With {.characteristic = gjqName, .remark = GetRemark(curEle, curValue.cptClass, calc)}
            Dim calcResultPQ As New CptLib.CalcResult With {.characteristic = gjqName, .remark = GetRemark(curEle, curValue.cptClass, calc)}
            ' colCheckId stays empty; only the "管道天数" case passes it on.
            Dim colCheckId As New Collection

            Select Case calc
                Case "挖槽填方量"
                    ' This item is guarded by IsUserDefineRule, while the items from "挖槽体积"
                    ' through "挖槽刷涂面积" are guarded by isQDDERule. When the guarding flag is off,
                    ' nothing is stored under the item's key.
                    If IsUserDefineRule Then

                        Dim arrRule As ArrayList = Nothing
                        Dim arrRuleQD As ArrayList = Nothing
                        ' A True return means one rule (arrRule) serves both result sets, so the
                        ' same CalcResult object goes into both collections. Otherwise each rule
                        ' list gets its own calculation.
                        If GetUserDefineRule(CurType, calc, arrRule, arrRuleQD) Then
                            CalcTrenchLenght(listCurve, arrRule, calcResultZDY, calc)
                            colModuleResult.Add(calcResultZDY, calc)
                            colQdResult.Add(calcResultZDY, calc)
                        Else
                            CalcTrenchLenght(listCurve, arrRule, calcResultZDY, calc)
                            CalcTrenchLenght(listCurve, arrRuleQD, calcResultPQ, calc)
                            colModuleResult.Add(calcResultZDY, calc)
                            colQdResult.Add(calcResultPQ, calc)
                        End If
                    End If
                Case "底板混凝土量"
                    If IsUserDefineRule Then
                        Dim dVal As Double = 0
                        If gbSolid IsNot Nothing Then
                            ' Converts cubic feet to cubic metres, e.g. 10 ft³ × 0.3048³ ≈ 0.2832
                            ' m³. gbSolid is the union of the solids at the second-lowest centroid
                            ' height.
                            dVal = gbSolid.Volume * 0.3048 * 0.3048 * 0.3048
                        End If
                        calcResultZDY.formula = "实体体积=" + CTDbl(dVal)
                        calcResultZDY.result = dVal
                        colModuleResult.Add(calcResultZDY, calc)
                        colQdResult.Add(calcResultZDY, calc)
                    End If
                Case "回填土量"
                    If IsUserDefineRule Then
                        Dim dVal As Double = 0
                        ' dbSolid is the union of the solids at the lowest centroid height, and
                        ' its volume is converted the same way.
                        If dbSolid IsNot Nothing Then
                            dVal = dbSolid.Volume * 0.3048 * 0.3048 * 0.3048
                        End If
                        calcResultZDY.formula = "实体体积=" + CTDbl(dVal)
                        calcResultZDY.result = dVal
                        colModuleResult.Add(calcResultZDY, calc)
                        colQdResult.Add(calcResultZDY, calc)
                    End If
                Case "挖槽体积"
                    ' The TQD remark is written into both results before CalcTrenchVol sets their
                    ' formula and result.
                    AddTQDRemark(TQId, gjqId, bIsMs, QDDE, calcResultZDY, calcResultPQ)
                    If isQDDERule Then

                        Dim arrRule As ArrayList = Nothing
                        Dim arrRuleQD As ArrayList = Nothing
                        If GetUserDefineRule(CurType, calc, arrRule, arrRuleQD) Then
                            CalcTrenchVol(trenchSolid, arrRule, calcResultZDY, calc)
                            colModuleResult.Add(calcResultZDY, calc)
                            colQdResult.Add(calcResultZDY, calc)
                        Else
                            CalcTrenchVol(trenchSolid, arrRule, calcResultZDY, calc)
                            CalcTrenchVol(trenchSolid, arrRuleQD, calcResultPQ, calc)
                            colModuleResult.Add(calcResultZDY, calc)
                            colQdResult.Add(calcResultPQ, calc)
                        End If
                    End If
                Case "铺装面积"
                    ' Handled exactly like "挖槽体积": the result is the body solid's volume minus
                    ' neighbour overlaps, computed by CalcTrenchVol.
                    If isQDDERule Then

                        Dim arrRule As ArrayList = Nothing
                        Dim arrRuleQD As ArrayList = Nothing
                        If GetUserDefineRule(CurType, calc, arrRule, arrRuleQD) Then
                            CalcTrenchVol(trenchSolid, arrRule, calcResultZDY, calc)
                            colModuleResult.Add(calcResultZDY, calc)
                            colQdResult.Add(calcResultZDY, calc)
                        Else
                            CalcTrenchVol(trenchSolid, arrRule, calcResultZDY, calc)
                            CalcTrenchVol(trenchSolid, arrRuleQD, calcResultPQ, calc)
                            colModuleResult.Add(calcResultZDY, calc)
                            colQdResult.Add(calcResultPQ, calc)
                        End If
                    End If
                Case "挖槽表面积"
                    If isQDDERule Then

                        Dim arrRule As ArrayList = Nothing
                        Dim arrRuleQD As ArrayList = Nothing
                        If GetUserDefineRule(CurType, calc, arrRule, arrRuleQD) Then
                            ' The template faces, side faces and their areas from GetTrenchInfo
                            ' feed the area routine, and pg is passed as its height argument.
                            CalcTrenchArea(trenchSolid, listTemplateFace, listSideFace, templateFaceArea, len, pg, sideFaceArea, arrRule, calcResultZDY, calc)
                            colModuleResult.Add(calcResultZDY, calc)
                            colQdResult.Add(calcResultZDY, calc)
                        Else
                            CalcTrenchArea(trenchSolid, listTemplateFace, listSideFace, templateFaceArea, len, pg, sideFaceArea, arrRule, calcResultZDY, calc)
                            CalcTrenchArea(trenchSolid, listTemplateFace, listSideFace, templateFaceArea, len, pg, sideFaceArea, arrRuleQD, calcResultPQ, calc)
                            colModuleResult.Add(calcResultZDY, calc)
                            colQdResult.Add(calcResultPQ, calc)
                        End If
                    End If
                Case "埋管（DN100）"
                    ' colItemData gathers the ZDY results and colItemData1 the PQ results, each
                    ' keyed by the entry key from GetItemAddValue. When isQDDERule is off, both
                    ' stay empty but are still stored, so the item key exists in both collections.
                    Dim colItemData As New Collection
                    Dim colItemData1 As New Collection
                    If isQDDERule Then

                        Dim collength As Collection = Nothing
                        Dim colshili As Collection = Nothing

                        ' GetItemAddValue returns flat collections read in pairs: a value at each
                        ' odd index and its key right after it, one list per rule set (collength,
                        ' colshili). The width collections are read at the same index, so they
                        ' must line up entry for entry with the length lists.
                        GetItemAddValue(MemoryProperDataClass.CurType, calc, "尺寸长（单位mm）", collength, colshili)

                        Dim collength1 As Collection = Nothing
                        Dim colshili1 As Collection = Nothing

                        GetItemAddValue(MemoryProperDataClass.CurType, calc, "尺寸宽（单位mm）", collength1, colshili1)
                        ' colDN100 caches each computed result under the text of its length value.
                        ' Entries that share a length, even across the PQ and ZDY loops, reuse the
                        ' first result instead of reading their own width.
                        Dim colDN100 As New Collection
                        If collength.Count > 0 Then
                            For i1 As Integer = 1 To collength.Count Step 2
                                If colDN100.Contains(collength(i1)) Then
                                    ' The cached copy replaces calcResultPQ itself, so a later
                                    ' uncached entry in this loop overwrites the formula and
                                    ' result of that copy.
                                    calcResultPQ = colDN100(collength(i1)).Copy
                                    colItemData1.Add(calcResultPQ.Copy, collength(i1 + 1))
                                Else
                                    Dim ilen1 As Double = collength(i1)
                                    Dim iWidth1 As Double = collength1(i1)
                                    calcResultPQ.formula = "单个埋管体积=(埋管直径+埋管壁厚*2)" + CTDbl(templateLen / 1000) + "*埋管高度+((埋管直径+埋管壁厚*2)*" + CTDbl(iWidth1 / 1000) + "+(" + CTDbl(ilen1 / 1000) + ")" + CTDbl(len / 1000)
                                    ' Worked example: templateLen 200 mm, width 50 mm, length 300
                                    ' mm and len 10000 mm give (0.2 + 0.05×2) × 0.3 × 10 = 0.9.
                                    calcResultPQ.result = (templateLen / 1000 + iWidth1 / 1000 * 2) * ilen1 / 1000 * len / 1000
                                    ' A result of zero or less is stored as 0 with an empty
                                    ' formula.
                                    If calcResultPQ.result <= 0 Then
                                        calcResultPQ.formula = ""
                                        calcResultPQ.result = 0
                                    End If
                                    colItemData1.Add(calcResultPQ.Copy, collength(i1 + 1))

                                    colDN100.Add(calcResultPQ.Copy, collength(i1))
                                End If
                            Next
                        End If
                        ' The ZDY loop repeats the same arithmetic for the second rule set's
                        ' entries, taking widths from colshili1.
                        If colshili.Count > 0 Then
                            For i1 As Integer = 1 To colshili.Count Step 2
                                If colDN100.Contains(colshili(i1)) Then
                                    ' Reuses a result already cached by the PQ loop, or by an
                                    ' earlier ZDY entry with the same length value.
                                    calcResultZDY = colDN100(colshili(i1)).Copy
                                    colItemData.Add(calcResultZDY.Copy, colshili(i1 + 1))
                                Else
                                    Dim ilen1 As Double = colshili(i1)
                                    Dim iWidth1 As Double = colshili1(i1)

                                    calcResultZDY.formula = "单个埋管体积=(埋管直径+埋管壁厚*2)" + CTDbl(templateLen / 1000) + "*埋管高度+((埋管直径+埋管壁厚*2)*" + CTDbl(iWidth1 / 1000) + "+(" + CTDbl(ilen1 / 1000) + ")" + CTDbl(len / 1000)
                                    calcResultZDY.result = (templateLen / 1000 + iWidth1 / 1000 * 2) * ilen1 / 1000 * len / 1000
                                    If calcResultZDY.result <= 0 Then
                                        calcResultZDY.formula = ""
                                        calcResultZDY.result = 0
                                    End If

                                    colItemData.Add(calcResultZDY.Copy, colshili(i1 + 1))
                                    colDN100.Add(calcResultZDY.Copy, colshili(i1))
                                End If

                            Next
                        End If
                        ' PQ results go to the module collection and ZDY results to the bill
                        ' collection, each as a nested collection rather than a single CalcResult.
                        colModuleResult.Add(colItemData1, calc)
                        colQdResult.Add(colItemData, calc)
                    Else
                        colModuleResult.Add(colItemData1, calc)
                        colQdResult.Add(colItemData, calc)
                    End If
                Case "埋管（DN150）"
                    Dim colItemData As New Collection
                    Dim colItemData1 As New Collection
                    If isQDDERule Then

                        Dim collength As Collection = Nothing
                        Dim colshili As Collection = Nothing

                        ' Reads the same two attributes as the DN100 case, but from this item's
                        ' own rule entries, and keeps its own cache.
                        GetItemAddValue(MemoryProperDataClass.CurType, calc, "尺寸长（单位mm）", collength, colshili)

                        Dim collength1 As Collection = Nothing
                        Dim colshili1 As Collection = Nothing

                        GetItemAddValue(MemoryProperDataClass.CurType, calc, "尺寸宽（单位mm）", collength1, colshili1)
                        Dim colDN150 As New Collection
                        If collength.Count > 0 Then
                            For i1 As Integer = 1 To collength.Count Step 2
                                If colDN150.Contains(collength(i1)) Then
                                    calcResultPQ = colDN150(collength(i1)).Copy
                                    colItemData1.Add(calcResultPQ.Copy, collength(i1 + 1))
                                Else
                                    Dim ilen1 As Double = collength(i1)
                                    Dim iWidth1 As Double = collength1(i1)
                                    calcResultPQ.formula = "单个埋管体积=" + CTDbl(ilen1 / 1000) + "*2*(" + CTDbl(len / 1000) + "+" + CTDbl(templateLen / 1000) + "+2*" + CTDbl(iWidth1 / 1000) + ")"
                                    ' Worked example: length 300 mm, len 10000 mm, templateLen 200
                                    ' mm and width 50 mm give 0.3 × 2 × (10 + 0.2 + 0.1) = 6.18.
                                    calcResultPQ.result = ilen1 / 1000 * 2 * (len / 1000 + templateLen / 1000 + 2 * iWidth1 / 1000)
                                    If calcResultPQ.result <= 0 Then
                                        calcResultPQ.formula = ""
                                        calcResultPQ.result = 0
                                    End If
                                    colItemData1.Add(calcResultPQ.Copy, collength(i1 + 1))

                                    colDN150.Add(calcResultPQ.Copy, collength(i1))
                                End If
                            Next
                        End If
                        If colshili.Count > 0 Then
                            For i1 As Integer = 1 To colshili.Count Step 2
                                If colDN150.Contains(colshili(i1)) Then
                                    calcResultZDY = colDN150(colshili(i1)).Copy
                                    colItemData.Add(calcResultZDY.Copy, colshili(i1 + 1))
                                Else
                                    Dim ilen1 As Double = colshili(i1)
                                    Dim iWidth1 As Double = colshili1(i1)

                                    calcResultZDY.formula = "单个埋管体积=" + CTDbl(ilen1 / 1000) + "*2*(" + CTDbl(len / 1000) + "+" + CTDbl(templateLen / 1000) + "+2*" + CTDbl(iWidth1 / 1000) + ")"
                                    calcResultZDY.result = ilen1 / 1000 * 2 * (len / 1000 + templateLen / 1000 + 2 * iWidth1 / 1000)
                                    If calcResultZDY.result <= 0 Then
                                        calcResultZDY.formula = ""
                                        calcResultZDY.result = 0
                                    End If

                                    colItemData.Add(calcResultZDY.Copy, colshili(i1 + 1))
                                    colDN150.Add(calcResultZDY.Copy, colshili(i1))
                                End If

                            Next
                        End If
                        colModuleResult.Add(colItemData1, calc)
                        colQdResult.Add(colItemData, calc)
                    Else
                        colModuleResult.Add(colItemData1, calc)
                        colQdResult.Add(colItemData, calc)

                    End If
                Case "过桥管（DN150）"
                    Dim colItemData As New Collection
                    Dim colItemData1 As New Collection
                    If isQDDERule Then

                        Dim collength As Collection = Nothing
                        Dim colshili As Collection = Nothing

                        ' The length comes from this item's "总长度（mm）" attribute, but the width is
                        ' read from the "埋管（DN150）" item. Both lists must therefore hold their
                        ' entries in the same order.
                        GetItemAddValue(MemoryProperDataClass.CurType, calc, "总长度（mm）", collength, colshili)

                        Dim collength1 As Collection = Nothing
                        Dim colshili1 As Collection = Nothing

                        GetItemAddValue(MemoryProperDataClass.CurType, "埋管（DN150）", "尺寸宽（单位mm）", collength1, colshili1)
                        Dim colDN150 As New Collection
                        If collength.Count > 0 Then
                            For i1 As Integer = 1 To collength.Count Step 2
                                If colDN150.Contains(collength(i1)) Then
                                    calcResultPQ = colDN150(collength(i1)).Copy
                                    colItemData1.Add(calcResultPQ.Copy, collength(i1 + 1))
                                Else
                                    Dim ilen1 As Double = collength(i1)
                                    Dim iWidth1 As Double = collength1(i1)
                                    calcResultPQ.formula = "单个埋管体积=(埋管直径+埋管壁厚*2)" + CTDbl(templateLen / 1000) + "*埋管高度+((埋管直径+埋管壁厚*2)*" + CTDbl(iWidth1 / 1000) + "*2)*" + CTDbl(ilen1 / 1000) + ")" + CTDbl(len / 1000)
                                    ' Same arithmetic as the DN100 case: (templateLen + 2 × width)
                                    ' × length × len, with every term turned from millimetres to
                                    ' metres first.
                                    calcResultPQ.result = (templateLen / 1000 + iWidth1 / 1000 * 2) * ilen1 / 1000 * len / 1000
                                    If calcResultPQ.result <= 0 Then
                                        calcResultPQ.formula = ""
                                        calcResultPQ.result = 0
                                    End If
                                    colItemData1.Add(calcResultPQ.Copy, collength(i1 + 1))

                                    colDN150.Add(calcResultPQ.Copy, collength(i1))
                                End If
                            Next
                        End If
                        If colshili.Count > 0 Then
                            For i1 As Integer = 1 To colshili.Count Step 2
                                If colDN150.Contains(colshili(i1)) Then
                                    calcResultZDY = colDN150(colshili(i1)).Copy
                                    colItemData.Add(calcResultZDY.Copy, colshili(i1 + 1))
                                Else
                                    Dim ilen1 As Double = colshili(i1)
                                    Dim iWidth1 As Double = colshili1(i1)

                                    calcResultZDY.formula = "单个埋管体积=(埋管直径+埋管壁厚*2)" + CTDbl(templateLen / 1000) + "*埋管高度+((埋管直径+埋管壁厚*2)*" + CTDbl(iWidth1 / 1000) + "*2)*" + CTDbl(ilen1 / 1000) + ")" + CTDbl(len / 1000)
                                    calcResultZDY.result = (templateLen / 1000 + iWidth1 / 1000 * 2) * ilen1 / 1000 * len / 1000
                                    If calcResultZDY.result <= 0 Then
                                        calcResultZDY.formula = ""
                                        calcResultZDY.result = 0
                                    End If

                                    colItemData.Add(calcResultZDY.Copy, colshili(i1 + 1))
                                    colDN150.Add(calcResultZDY.Copy, colshili(i1))
                                End If

                            Next
                        End If
                        colModuleResult.Add(colItemData1, calc)
                        colQdResult.Add(colItemData, calc)
                    Else
                        colModuleResult.Add(colItemData1, calc)
                        colQdResult.Add(colItemData, calc)
                    End If

                Case "挖槽刷涂面积"
                    If isQDDERule Then

                        Dim arrRule As ArrayList = Nothing
                        Dim arrRuleQD As ArrayList = Nothing
                        If GetUserDefineRule(CurType, calc, arrRule, arrRuleQD) Then
                            ' The brush faces and their summed area take the place of the template
                            ' ones, and pg and ph are passed on as the depth and height arguments.
                            CalcTrenchBrushArea(trenchSolid, listBurshFace, listSideFace, burshArea, len, pg, ph, sideFaceArea, arrRule, calcResultZDY, calc)
                            colModuleResult.Add(calcResultZDY, calc)
                            colQdResult.Add(calcResultZDY, calc)
                        Else
                            CalcTrenchBrushArea(trenchSolid, listBurshFace, listSideFace, burshArea, len, pg, ph, sideFaceArea, arrRule, calcResultZDY, calc)
                            CalcTrenchBrushArea(trenchSolid, listBurshFace, listSideFace, burshArea, len, pg, ph, sideFaceArea, arrRuleQD, calcResultPQ, calc)
                            colModuleResult.Add(calcResultZDY, calc)
                            colQdResult.Add(calcResultPQ, calc)
                        End If
                    End If
                Case "管道天数"
                    If IsUserDefineRule Then
                        ' Worked example: pd 110 mm and len 20000 mm give 0.11 × 20 = 2.2.
                        calcResultZDY.formula = "(总长+" + CTDbl(pd / 1000) + ")" + CTDbl(len / 1000)
                        calcResultZDY.result = pd / 1000 * len / 1000
                    End If
                    ' Deduction checks use gbSolid and the empty colCheckId. Unlike the other
                    ' cases, the result is stored whatever the rule flags are, keeping its default
                    ' values when IsUserDefineRule is off.
                    GetDedectionsCheckContent(gbSolid, colCheckId, MemoryProperDataClass.CurType, calc, calcResultZDY)
                    colModuleResult.Add(calcResultZDY, calc)
                    colQdResult.Add(calcResultZDY, calc)
                Case Else
                    ' An unknown item name gets a zero result that is not stored in either
                    ' collection.
                    calcResultZDY.formula = ""
                    calcResultZDY.result = 0
            End Select
        Next

        ' Post-processing order: each collection is resolved under its own mode, then GetQDResult
        ' combines the two, and only the bill collection goes through GetEnterpriseResult.
        If isQDDERule Then
            GetItemResult(colModuleResult, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colQdResult, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colModuleResult, colQdResult)
            GetEnterpriseResult(colQdResult)
        End If

    End Sub

#Region "计算交集"
    ''' <summary>
    ''' Private overload that reuses the base-class GetIntersectVolume taking a collection. It runs
    ''' once for the TXJC neighbours and once for the DG neighbours against the same solid, and both
    ''' runs share one error collection that is reported once at the end.
    ''' </summary>
    Private Function GetIntersectVolume(curSolid As Solid, colInterTXJC As Collection, colInterDG As Collection, ByRef col3DCheckId As Collection, CalcItem As String) As VolumeModuleInfo
        Dim retVal As New VolumeModuleInfo

        Dim mainSolid As Solid = curSolid
        Dim col3dInterError As New Collection

        ' Divided by 1000 three times, so a cubic-millimetre figure of 3.0e8 comes out as 0.3 m³.
        ' The two groups are kept apart so the volume formula can list them separately.
        retVal.interTXJCVol = GetIntersectVolume(colInterTXJC, mainSolid, col3dInterError, col3DCheckId, False) / 1000 / 1000 / 1000
        retVal.interDGVol = GetIntersectVolume(colInterDG, mainSolid, col3dInterError, col3DCheckId, False) / 1000 / 1000 / 1000

        AddErrorInfo(curEle, col3dInterError, CalcItem)

        Return retVal
    End Function

    ''' <summary>
    ''' 计算面积
    ''' </summary>
    ''' <param name="curSolid"></param>
    ''' <param name="listFace"></param>
    ''' <param name="colInterTXJC"></param>
    ''' <param name="colInterDG"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <param name="CalcItem"></param>
    ''' <returns></returns>
    Private Function GetIntersectArea(curSolid As Solid, listFace As List(Of Face), colInterTXJC As Collection, colInterDG As Collection, ByRef col3DCheckId As Collection, CalcItem As String) As VolumeModuleInfo
        ' Measures, face by face, how much of the given faces is covered by the TXJC neighbours
        ' (priority 1) and the DG neighbours (priority 2). The two totals are returned in square
        ' metres in interTXJCModule and interDGModule. Planar faces are flattened to 2D outlines
        ' and overlapped there; other faces are measured against solid intersections.
        Dim retVal As New VolumeModuleInfo
        ' With no solid, both totals stay 0 and no errors are reported.
        If curSolid Is Nothing Then Return retVal

        Dim mainSolid As Solid = curSolid
        Dim col3dInterError As New Collection
        Dim colInsideObj As New Collection

        Dim listTXJCSolidInfo As New List(Of CptLib.SolidInfo)
        Dim listTXJCDiff As New List(Of CptLib.SolidInfo)
        Dim listTXJCIdentical As New List(Of CptLib.SolidInfo)
        ' Splits each neighbour group into its intersection with the main solid and its difference
        ' parts. GetAreaGraphyParam later tests the flattened faces against those lists.
        GetInterAndDiffSolid(mainSolid, colInterTXJC, listTXJCSolidInfo, listTXJCDiff, col3dInterError, False)

        Dim listDGSolidInfo As New List(Of CptLib.SolidInfo)
        Dim listDGDiff As New List(Of CptLib.SolidInfo)
        Dim listDGIdentical As New List(Of CptLib.SolidInfo)
        GetInterAndDiffSolid(mainSolid, colInterDG, listDGSolidInfo, listDGDiff, col3dInterError, False)
        Dim v1 As Line = Nothing
        Dim v2 As Line = Nothing
        Dim PtRefCalcCoord As XYZ = Nothing
        Dim refVectorX As XYZ = Nothing
        Dim refVectorY As XYZ = Nothing
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        ' xRef and yRef stay 0 and are only copied into axisInfo. The local axes themselves come
        ' from GetRelativeCoordinate for each face.
        Dim xyzRef As String = StrXYRef
        Dim axisInfo As New MTJClass.AxisInformation
        Dim isFirst As Boolean = True
        For Each curFace As Face In listFace
            If TypeOf curFace Is PlanarFace Then
                Dim boolVal As Boolean = False
                ' A face whose normal at its parameter midpoint points straight up or down is
                ' horizontal. For a planar face the normal is the same everywhere, so one sample
                ' is enough.
                If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - -1) < PRECISION Then
                    boolVal = True
                End If
                ' When no local frame can be built, the face adds nothing to either total.
                If CalcGeometry3D.GetRelativeCoordinate(curFace, v1, v2, PtRefCalcCoord, refVectorX, refVectorY, xyzRef) Then
                    axisInfo.axisX = v1
                    axisInfo.axisY = v2
                    axisInfo.originPt = PtRefCalcCoord
                    axisInfo.vectorX = refVectorX
                    axisInfo.vectorY = refVectorY
                    axisInfo.yRef = yRef
                    axisInfo.xRef = xRef
                    axisInfo.xyzRef = xyzRef


                    Dim listAreaGraphy As GraphicsWithHole() = Nothing


                    ' Horizontal faces are converted in plan without a frame; every other planar
                    ' face is converted through axisInfo, in its own plane.
                    If boolVal Then

                        CalcTransform.TransformFaceToAreaGraphy(curFace, listAreaGraphy)
                    Else
                        CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, listAreaGraphy)

                    End If
                    If listAreaGraphy IsNot Nothing Then
                        For Each curAreaGraphy As GraphicsWithHole In listAreaGraphy

                            Dim col1 As List(Of BasicOverObjClass1) = Nothing

                            ' Both groups add to the same col1 list, tagged 1 for TXJC and 2 for
                            ' DG, so GetModuleOverObj can resolve them together against the face
                            ' outline held at priority 0.
                            GetAreaGraphyParam(curAreaGraphy, curFace, boolVal, listTXJCDiff, listTXJCSolidInfo, axisInfo, 1, col1)
                            GetAreaGraphyParam(curAreaGraphy, curFace, boolVal, listDGDiff, listDGSolidInfo, axisInfo, 2, col1)
                            ' Faces with no overlap candidates from either group are skipped.
                            If col1 Is Nothing OrElse col1.Count = 0 Then Continue For

                            Dim curObjInfo As New CptLib.BasicOverObjClass1
                            curObjInfo.priority = 0
                            curObjInfo.obj = curAreaGraphy
                            Dim listModule As List(Of CptLib.BasicOverObjClass) = Nothing
                            GetModuleOverObj(curObjInfo, col1, listModule)
                            If listModule Is Nothing OrElse listModule.Count = 0 Then Continue For

                            For Each obj As CptLib.BasicOverObjClass In listModule
                                ' Areas are divided by 1000 twice, e.g. 2.5e6 mm² becomes 2.5 m².
                                ' Each piece is added to the total for its priority, and other
                                ' priorities are ignored.
                                Dim curCalcVal As Double = obj.obj.CalcArea / 1000 / 1000

                                Select Case obj.priority
                                    Case 1
                                        retVal.interTXJCModule += curCalcVal
                                    Case 2
                                        retVal.interDGModule += curCalcVal
                                End Select
                            Next
                        Next
                    End If
                End If

            Else
                ' Intersections for non-planar faces are computed once, on the first such face,
                ' and reused for the rest. Face lists with only planar faces never compute them.
                If isFirst Then
                    listTXJCIdentical = GetInterSolid(colInterTXJC, mainSolid, col3dInterError, False)
                    listDGIdentical = GetInterSolid(colInterDG, mainSolid, col3dInterError, False)
                    isFirst = False

                End If
                ' Non-planar faces add whatever overlap area GetNeedSubArea finds against those
                ' intersection solids.
                retVal.interTXJCModule += GetNeedSubArea(curFace, listTXJCIdentical, True)
                retVal.interDGModule += GetNeedSubArea(curFace, listDGIdentical, True)

            End If

        Next
        ' All geometry errors from both groups are reported once, under CalcItem.
        AddErrorInfo(curEle, col3dInterError, CalcItem)

        Return retVal
    End Function
#End Region

#End Region

#Region "信息获取"

    ''' <summary>
    ''' 获取挖槽的信息
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="lenght"></param>
    ''' <param name="bodySolid"></param>
    ''' <param name="gbSolid"></param>
    ''' <param name="ListSideFace"></param>
    ''' <param name="sideArea"></param>
    ''' <param name="templateArea"></param>
    ''' <param name="listTemplateFace"></param>
    ''' <param name="burshArea"></param>
    ''' <param name="listBurshFace"></param>
    Private Sub GetTrenchInfo(elem As Element, ByRef lenght As Double, bodySolid As Solid, gbSolid As Solid, ByRef ListSideFace As List(Of PlanarFace), ByRef sideArea As Double, ByRef templateArea As Double,
                              ByRef listTemplateFace As List(Of Face), ByRef burshArea As Double, ByRef listBurshFace As List(Of Face))

        ' Finds the element's axis curve and, from it, the side faces and the faces used for the
        ' template and brush areas. Their areas are added in square metres to the ByRef totals,
        ' and lenght is overwritten with the axis length in millimetres. The ByRef lists and
        ' totals are added to, not cleared, so callers pass fresh ones.
        Dim curGraphy As Curve = Nothing
        If elem.Location IsNot Nothing AndAlso TypeOf elem.Location Is LocationCurve Then
            curGraphy = DirectCast(elem.Location, LocationCurve).Curve
        Else
            ' Without a location curve, the axis is built from planar faces. maxlenface ends up
            ' holding the smallest planar face and minLenFace the second smallest; for face areas
            ' 5, 3 and 4 they end as 3 and 4.
            Dim maxlenface As PlanarFace = Nothing
            Dim minLenFace As PlanarFace = Nothing
            For Each bodyFace As Face In bodySolid.Faces
                If TypeOf bodyFace Is PlanarFace Then
                    If maxlenface Is Nothing Then
                        maxlenface = bodyFace
                    ElseIf maxlenface.Area > bodyFace.Area Then
                        minLenFace = maxlenface
                        maxlenface = bodyFace
                    ElseIf minLenFace Is Nothing Then
                        minLenFace = bodyFace
                    ElseIf minLenFace.Area > bodyFace.Area Then
                        minLenFace = bodyFace
                    End If
                End If
            Next
            ' Each point is the face evaluated at the midpoint of its UV bounding box, and the
            ' line between the two points becomes the axis.
            Dim maxPt As XYZ = maxlenface.Evaluate((maxlenface.GetBoundingBox.Max + maxlenface.GetBoundingBox.Min) / 2)
            Dim minPt As XYZ = minLenFace.Evaluate((minLenFace.GetBoundingBox.Max + minLenFace.GetBoundingBox.Min) / 2)
            curGraphy = Line.CreateBound(maxPt, minPt)
        End If
        If curGraphy IsNot Nothing Then
            ' Feet to millimetres: an axis of 32.8084 ft gives 10000 mm.
            lenght = curGraphy.Length * 304.8
            Dim pt1 As XYZ = curGraphy.GetEndPoint(0)
            Dim pt2 As XYZ = curGraphy.GetEndPoint(1)

            ' A vertical axis has a zero cross product with the Z axis and skips the whole face
            ' search, leaving the face lists and areas untouched.
            If bodySolid IsNot Nothing AndAlso (pt1 - pt2).CrossProduct(XYZ.BasisZ).GetLength >= PRECISION Then
                For Each bodyFace As Face In bodySolid.Faces
                    If TypeOf bodyFace Is PlanarFace Then
                        ' Side faces are planar faces whose normal is parallel or opposite to the
                        ' axis and that lie within a distance of 1 of either axis end point, so
                        ' they sit across the two ends of the axis.
                        If Math.Abs(bodyFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo((pt2 - pt1).Normalize())) < PRECISION OrElse
                            Math.Abs(bodyFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo((pt2 - pt1).Normalize()) - Math.PI) < PRECISION Then
                            If CalcGeometry3D.CalcPointToFaceDistance(bodyFace, pt1) < 1 OrElse CalcGeometry3D.CalcPointToFaceDistance(bodyFace, pt2) < 1 Then
                                sideArea += bodyFace.Area * 0.3048 * 0.3048
                                ListSideFace.Add(bodyFace)
                            End If
                        End If
                    End If

                Next
                ' Only the first side face is used as the profile from which the wall edges are
                ' picked.
                If ListSideFace.Count <> 0 Then
                    Dim curFace As PlanarFace = ListSideFace(0)
                    Dim listCrv1 As New CurveArray
                    Dim nCount As Integer = 0
                    Dim iOldCount As Integer = 0
                    Dim minVal As Double = 2147483647
                    Dim isExistLine As Boolean = False
                    ' Every edge of the profile, across all loops, is copied into listCrv1 in loop
                    ' order. iOldCount keeps the index of the lowest horizontal line, which the
                    ' later loops treat as the bottom edge. Indexes wrap with Mod, so the profile
                    ' is walked as a ring starting from that edge.
                    For Each edges As EdgeArray In curFace.EdgeLoops
                        For Each crv As Edge In edges
                            If TypeOf crv.AsCurve Is Line Then
                                Dim curveLine As Line = crv.AsCurve
                                Dim curPT As XYZ = curveLine.GetEndPoint(0)
                                ' Only lines whose Z component is below 0.00001 can be the bottom
                                ' edge. The strict comparison keeps the first of several equally
                                ' low edges.
                                If Math.Abs(curveLine.Direction.Z) < 0.00001 Then
                                    If curPT.Z < minVal Then
                                        iOldCount = nCount
                                        minVal = curPT.Z
                                    End If
                                End If
                                ' Any straight edge, horizontal or not, switches to the wall
                                ' search below.
                                isExistLine = True
                            End If
                            listCrv1.Append(crv.AsCurve)
                            nCount += 1
                        Next
                    Next
                    Dim listCurve As New List(Of Curve)
                    Dim lstCurve1 As List(Of Curve) = Nothing

                    Dim listCurve2 As New List(Of Curve)

                    If isExistLine Then
                        ' count is the sign of the Z direction of the first non-horizontal line
                        ' after the bottom edge, so it is -1 or 1.
                        Dim count As Integer = 1
                        For c1 As Integer = iOldCount + 1 To iOldCount + (listCrv1.Size - 1)
                            Dim curveLine As Line = TryCast(listCrv1.Item(c1 Mod listCrv1.Size), Line)
                            If curveLine IsNot Nothing Then
                                If curveLine.Direction.Z <> 0.0 Then
                                    count = Math.Sign(curveLine.Direction.Z)
                                    Exit For
                                End If
                            End If
                        Next

                        ' Walking forward from the bottom edge, each line that rises in the count
                        ' direction restarts lstCurve1 with itself, and the first line going the
                        ' other way adds the held line to listCurve. Take a rectangle whose edges
                        ' run bottom, right (up), top, left (down): this walk keeps the right
                        ' edge.
                        For c1 As Integer = iOldCount + 1 To iOldCount + (listCrv1.Size - 1)
                            Dim curveLine As Line = TryCast(listCrv1.Item(c1 Mod listCrv1.Size), Line)
                            If (curveLine?.Direction.Z * count) > 0 Then
                                lstCurve1 = New List(Of Curve)
                                lstCurve1.Add(curveLine)
                            ElseIf (curveLine?.Direction.Z * count) < 0 Then
                                listCurve.AddRange(lstCurve1)
                                lstCurve1 = Nothing
                                Exit For
                            End If
                        Next
                        ' Mirrors the forward walk, starting at the edge just before the bottom
                        ' one and stepping back to the bottom edge. In the rectangle example it
                        ' keeps the left edge, so listCurve ends up holding both walls.
                        For c2 As Integer = iOldCount - 1 + listCrv1.Size To iOldCount Step -1
                            Dim curveLine As Line = TryCast(listCrv1.Item(c2 Mod listCrv1.Size), Line)
                            If (curveLine?.Direction.Z * count) < 0 Then
                                lstCurve1 = New List(Of Curve)
                                lstCurve1.Add(curveLine)
                            ElseIf (curveLine?.Direction.Z * count) > 0 Then
                                listCurve.AddRange(lstCurve1)
                                lstCurve1 = Nothing
                                Exit For
                            End If
                        Next

                        ' Profiles with more than seven edges are searched for a horizontal edge
                        ' whose previous edge descends and whose next edge ascends. The first
                        ' match goes to listCurve2 together with both neighbours, and the
                        ' neighbours also join listCurve. An edge with a neighbour that is not a
                        ' Line is passed over.
                        If listCrv1.Size > 7 Then
                            For c3 As Integer = iOldCount + 2 To iOldCount - 1 + listCrv1.Size
                                If TypeOf listCrv1.Item(c3 Mod listCrv1.Size) Is Line Then
                                    Dim curveLine As Line = DirectCast(listCrv1.Item(c3 Mod listCrv1.Size), Line)
                                    If curveLine.Direction.Z = 0 Then
                                        Dim curveLine1 As Line = TryCast(listCrv1.Item((c3 - 1) Mod listCrv1.Size), Line)
                                        Dim curveLine2 As Line = TryCast(listCrv1.Item((c3 + 1) Mod listCrv1.Size), Line)
                                        If curveLine1 Is Nothing OrElse curveLine2 Is Nothing OrElse curveLine1.Direction.Z >= 0 OrElse curveLine2.Direction.Z <= 0 Then Continue For
                                        listCurve2.Add(curveLine)
                                        listCurve2.Add(curveLine1)
                                        listCurve.Add(curveLine1)
                                        listCurve2.Add(curveLine2)
                                        listCurve.Add(curveLine2)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                    Else
                        ' With no straight edges at all, every profile edge counts as a wall
                        ' curve.
                        For Each curCrv As Curve In listCrv1
                            listCurve.Add(curCrv)
                        Next
                    End If
                    ' Second pass over the body. Faces with holes contribute the outline of each
                    ' matching loop, while single-loop end faces contribute themselves.
                    For Each bodyFace As Face In bodySolid.Faces
                        If bodyFace.EdgeLoops.Size > 1 AndAlso TypeOf bodyFace Is PlanarFace Then
                            Dim listCL As IEnumerator(Of CurveLoop) = bodyFace.GetEdgesAsCurveLoops.GetEnumerator
                            While (listCL.MoveNext())
                                Dim curCurveLoop As CurveLoop = listCL.Current
                                Dim DGBooleanVal As Boolean = False
                                Dim BrushBooleanVal As Boolean = False
                                ' A loop matched by a listCurve2 curve sets both flags and skips
                                ' the listCurve search. A loop matched only by listCurve sets just
                                ' BrushBooleanVal.
                                For Each crvItem As Curve In listCurve2
                                    If UnregularGirder.IsCurveOnFacePath(crvItem, curCurveLoop) Then
                                        DGBooleanVal = True
                                        BrushBooleanVal = True
                                        GoTo L1
                                    End If
                                Next
' The labels mark the end of each search, and GoTo leaves the For Each as soon as one curve lies
' on the loop.
L1:
                                For Each crvItem As Curve In listCurve
                                    If BrushBooleanVal Then Exit For
                                    If UnregularGirder.IsCurveOnFacePath(crvItem, curCurveLoop) Then
                                        BrushBooleanVal = True
                                        GoTo L2

                                    End If
                                Next
L2:

                                ' Only loops matched through listCurve2 produce a face, and that
                                ' face is counted in both the brush and the template totals. Loops
                                ' matched only through listCurve add nothing.
                                If DGBooleanVal Then
                                    If BrushBooleanVal Then
                                        Dim extrudeSolid As Solid = Nothing
                                        Try
                                            ' The loop is extruded one foot against the face
                                            ' normal. GetSolidFace then picks the extrusion face
                                            ' that has the original normal, and a failed extrusion
                                            ' leaves extrudeSolid as Nothing.
                                            extrudeSolid = GeometryCreationUtilities.CreateExtrusionGeometry(New List(Of CurveLoop)({curCurveLoop}), -bodyFace.ComputeNormal(New UV(0.5, 0.5)), 1)
                                        Catch ex As Exception

                                        End Try
                                        Dim cFace As Face = CalcGeometry3D.GetSolidFace(extrudeSolid, bodyFace.ComputeNormal(New UV(0.5, 0.5)))
                                        ' No matching face means this loop contributes nothing.
                                        If cFace Is Nothing Then Continue While
                                        If DGBooleanVal Then
                                            listBurshFace.Add(cFace)
                                            burshArea += cFace.Area * 0.3048 * 0.3048
                                        End If
                                        If BrushBooleanVal Then
                                            listTemplateFace.Add(cFace)
                                            templateArea += cFace.Area * 0.3048 * 0.3048
                                        End If
                                    End If
                                End If
                            End While
                        ElseIf TypeOf bodyFace Is PlanarFace AndAlso (Math.Abs(bodyFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo((pt2 - pt1).Normalize())) < PRECISION OrElse
                            Math.Abs(bodyFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo((pt2 - pt1).Normalize()) - Math.PI) < PRECISION) AndAlso
                                    (CalcGeometry3D.CalcPointToFaceDistance(bodyFace, pt1) < 1 OrElse CalcGeometry3D.CalcPointToFaceDistance(bodyFace, pt2) < 1) Then
                            ' Single-loop end faces are picked by the same end-face test as
                            ' before. Each list gets such a face at most once, on the first
                            ' matching curve.
                            For Each crvItem As Curve In listCurve2
                                If UnregularGirder.IsCurveOnFacePath(crvItem, bodyFace) Then
                                    listBurshFace.Add(bodyFace)
                                    burshArea += bodyFace.Area * 0.3048 * 0.3048
                                    Exit For
                                End If
                            Next
                            For Each crvItem As Curve In listCurve
                                If UnregularGirder.IsCurveOnFacePath(crvItem, bodyFace) Then
                                    listTemplateFace.Add(bodyFace)
                                    templateArea += bodyFace.Area * 0.3048 * 0.3048
                                    Exit For
                                End If
                            Next
                        End If

                    Next
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Splits the element's fine-detail solids by centroid height. Solids at the lowest exact Z
    ''' make dbSolid and those at the second-lowest exact Z make gbSolid. bodySolid is the union of
    ''' every solid except those at the highest Z (within PRECISION), or of all solids if they share
    ''' one height. For centroids at Z 0, 1 and 2, dbSolid is the Z 0 solid, gbSolid the Z 1 solid,
    ''' and bodySolid the union of those two.
    ''' </summary>
    Private Sub GetTrenchSolid(elem As Element, ByRef bodySolid As Solid, ByRef gbSolid As Solid, ByRef dbSolid As Solid)
        Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        ' With no solids, all three ByRef solids keep the values the caller passed.
        If solids Is Nothing Then Return
        Dim bodySolids1 As New List(Of Solid)
        Dim GbSolids1 As New List(Of Solid)
        Dim TzSolids1 As New List(Of Solid)
        Dim bodySolids2 As New List(Of Solid)
        ' The sentinels sit at the Int32 limits so the first real centroid replaces them.
        Dim maxZValue As Double = -2147483648
        Dim minZValueFirst As Double = 2147483647
        Dim minZValueSecond As Double = 2147483647
        For Each oneSolid In solids
            If minZValueFirst > oneSolid.ComputeCentroid.Z Then
                minZValueFirst = oneSolid.ComputeCentroid.Z

            End If
        Next

        For Each oneSolid In solids
            ' The second level is the lowest centroid Z strictly different from the first. When
            ' every solid sits at one height it keeps its sentinel, and GbSolids1 stays empty.
            If minZValueFirst <> oneSolid.ComputeCentroid.Z AndAlso minZValueSecond > oneSolid.ComputeCentroid.Z Then
                minZValueSecond = oneSolid.ComputeCentroid.Z

            End If
        Next
        For Each oneSolid In solids
            If minZValueFirst = oneSolid.ComputeCentroid.Z Then
                TzSolids1.Add(oneSolid)
            End If
        Next
        For Each oneSolid In solids
            If minZValueSecond = oneSolid.ComputeCentroid.Z Then
                GbSolids1.Add(oneSolid)
            End If
        Next
        ' bodySolids1 tracks the solids at the highest Z seen so far. When a higher one appears,
        ' the held group moves to bodySolids2, so after the loop bodySolids2 holds everything
        ' below the top level.
        For Each oneSolid In solids
            If bodySolids1.Count = 0 Then
                bodySolids1.Add(oneSolid)
                maxZValue = oneSolid.ComputeCentroid.Z
            Else
                If Math.Abs(maxZValue - oneSolid.ComputeCentroid.Z) < PRECISION Then
                    bodySolids1.Add(oneSolid)
                ElseIf maxZValue < oneSolid.ComputeCentroid.Z Then
                    bodySolids2.AddRange(bodySolids1)
                    bodySolids1 = New List(Of Solid)
                    bodySolids1.Add(oneSolid)
                    maxZValue = oneSolid.ComputeCentroid.Z
                Else
                    bodySolids2.Add(oneSolid)
                End If
            End If
        Next
        If bodySolids2.Count = 0 Then
            bodySolids2.AddRange(bodySolids1)
            bodySolids1 = Nothing
        End If
        ' The three unions are built independently, so the lowest and second-lowest solids also
        ' belong to bodySolid unless they are at the top level.
        bodySolid = Intersect.GetUnionSolid(bodySolids2)
        gbSolid = Intersect.GetUnionSolid(GbSolids1)
        dbSolid = Intersect.GetUnionSolid(TzSolids1)

    End Sub
    ''' <summary>
    ''' Sorts the elements whose boxes intersect ljy into the three neighbour collections by their
    ''' OSTClass name. The element itself and any other class name are skipped.
    ''' </summary>
    Private Sub GetAllDGInterElems(doc As Document, ljy As Element)
        Dim curEleIsoList As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, ljy, False, False, False)
        If curEleIsoList IsNot Nothing Then
            For Each elem As Element In curEleIsoList
                If elem.Id.IntegerValue <> ljy.Id.IntegerValue Then
                    Select Case MemoryProperDataClass.GetComponentClassName(elem, elem.Document, "OSTClass")
                        Case "CableTunnelClass"
                            colDG.Add(elem)
                        Case "GIRDERClass"
                            ' A girder is kept only when its id is lower than this element's id.
                            ' Between two girders, only the one with the higher id records the
                            ' other.
                            If elem.Id.IntegerValue <= ljy.Id.IntegerValue Then
                                colDLG.Add(elem)
                            End If
                        Case "TXJCclass"
                            colTXJC.Add(elem)
                    End Select
                End If
            Next
        End If

    End Sub
#End Region

#Region "计算挖槽"
    ''' <summary>
    ''' Returns the body solid's volume in cubic metres minus its overlap with the neighbour groups
    ''' that arrRule names. A missing or empty rule list selects no neighbour collections. Example:
    ''' a 2.5 m³ body with 0.3 m³ TXJC and 0.2 m³ DG overlap gives 2.0.
    ''' </summary>
    Private Sub CalcTrenchVol(bodySolid As Solid, arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        Dim colInterTXJC As Collection = Nothing
        Dim colInterDG As Collection = Nothing
        Dim col3DCheckId As New Collection

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("套管实体") OrElse arrRule.Contains("穿越结构实体") Then
                colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)

            End If
            If arrRule.Contains("底板实体") Then
                colInterDG = FilterIntersectElement(curEle, colDG, True)
            End If


        End If

        Dim volModule As VolumeModuleInfo = GetIntersectVolume(bodySolid, colInterTXJC, colInterDG, col3DCheckId, countItem)
        Dim totalVolume As Double = 0
        If bodySolid IsNot Nothing Then
            totalVolume = bodySolid.Volume * 0.3048 * 0.3048 * 0.3048
        End If

        calcResult.formula = "实体体积=" + CTDbl(totalVolume) + "-" + CTDbl(volModule.interTXJCVol) + "-" + CTDbl(volModule.interDGVol)
        calcResult.result = totalVolume - (volModule.interTXJCVol + volModule.interDGVol)
        ' Deduction check content is attached after the formula and result are set.
        GetDedectionsCheckContent(bodySolid, col3DCheckId, MemoryProperDataClass.CurType, countItem, calcResult)


    End Sub
    ''' <summary>
    ''' Sums the axis curves in metres and subtracts the parts that overlap colDG neighbours when
    ''' the rule lists "底板实体". The local colDG hides the field and is Nothing otherwise. Example: a
    ''' 12 m curve with 1.5 m covered gives 10.5.
    ''' </summary>
    Private Sub CalcTrenchLenght(listCurve As List(Of Curve), arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        Dim col3d As New Collection
        Dim colDG As Collection = Nothing
        If arrRule.Contains("底板实体") Then
            colDG = Me.colDG
        End If
        Dim totalLen As Double = 0
        For Each crvItem As Curve In listCurve
            totalLen += crvItem.Length * 0.3048
            Dim listModuleLine As New List(Of LineOverLineInfo3D)
            GetLineParam(crvItem, 1, colDG, listModuleLine)
            Dim listModuleNoRepeat As List(Of BaseGraphy.LineOverLineInfo3D) = Nothing
            ' Only the list returned by GetOrderObjParamWithoutRepeat is subtracted; the raw
            ' listModuleLine is not.
            GetOrderObjParamWithoutRepeat(crvItem, listModuleLine, listModuleNoRepeat)
            If listModuleNoRepeat Is Nothing OrElse listModuleNoRepeat.Count <= 0 Then Continue For
            For Each svd As LineOverLineInfo3D In listModuleNoRepeat
                Select Case svd.priority
                    Case 1
                        totalLen -= svd.curve.Length * 0.3048

                End Select
                ' Each overlapping element id is recorded once, keyed by its text, for the
                ' deduction check.
                If Not col3d.Contains(svd.elem.Id.IntegerValue.ToString) Then
                    col3d.Add(svd.elem.Id.IntegerValue, svd.elem.Id.IntegerValue.ToString)
                End If
            Next
        Next

        calcResult.formula = CTDbl(totalLen)
        calcResult.result = totalLen
        GetDedectionsCheckContent(listCurve, col3d, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
    ''' <summary>
    ''' Returns the template area plus, when the rule lists "埋管开孔", the side area, minus the TXJC
    ''' and DG overlap found on those same faces. The formula is appended to any text already in
    ''' calcResult. Example: 4.0 m² template + 0.6 m² side − 0.5 − 0.3 gives 3.8.
    ''' </summary>
    Private Sub CalcTrenchArea(bodySolid As Solid, listTemplateFace As List(Of Face), listSideFace As List(Of PlanarFace), templateArea As Double, len As Double, height As Double, sideArea As Double, arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        Dim colInterTXJC As Collection = Nothing
        Dim colInterDG As Collection = Nothing
        Dim isContainsSide As Boolean = False
        Dim sideAreaTotal As Double = 0
        Dim col3d As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("套管实体") OrElse arrRule.Contains("穿越结构实体") Then
                colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)

            End If
            If arrRule.Contains("底板实体") Then
                colInterDG = FilterIntersectElement(curEle, colDG, True)
            End If
            If arrRule.Contains("埋管开孔") Then
                isContainsSide = True
                sideAreaTotal = sideArea
            End If

        End If
        Dim listFace As New List(Of Face)
        If listTemplateFace IsNot Nothing Then
            listFace.AddRange(listTemplateFace)
        End If
        ' Side faces join the measured faces only when their area is also added, so the deductions
        ' cover exactly the faces counted.
        If isContainsSide And listSideFace IsNot Nothing Then
            listFace.AddRange(listSideFace)
        End If

        Dim volModule As VolumeModuleInfo = GetIntersectArea(bodySolid, listFace, colInterTXJC, colInterDG, col3d, countItem)
        calcResult.formula &= "模型面积=" & CTDbl(templateArea) + "+" + CTDbl(sideAreaTotal) + "-" + CTDbl(volModule.interTXJCModule) + "-" + CTDbl(volModule.interDGModule)

        calcResult.result = templateArea + sideAreaTotal - (volModule.interTXJCModule + volModule.interDGModule)
        GetDedectionsCheckContent(listFace, col3d, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
    ''' <summary>
    ''' Same steps as CalcTrenchArea, but it starts from the brush faces and burshArea instead of
    ''' the template ones.
    ''' </summary>
    Private Sub CalcTrenchBrushArea(bodySolid As Solid, listBurshFace As List(Of Face), listSideFace As List(Of PlanarFace), burshArea As Double, len As Double, gDeep As Double, height As Double, sideArea As Double, arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        Dim colInterTXJC As Collection = Nothing
        Dim colInterDG As Collection = Nothing
        Dim isContainsSide As Boolean = False
        Dim sideAreaTotal As Double = 0
        Dim col3d As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("套管实体") OrElse arrRule.Contains("穿越结构实体") Then
                colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)

            End If
            If arrRule.Contains("底板实体") Then
                colInterDG = FilterIntersectElement(curEle, colDG, True)
            End If

            If arrRule.Contains("埋管开孔") Then
                isContainsSide = True
                sideAreaTotal = sideArea
            End If

        End If

        Dim listFace As New List(Of Face)
        If listBurshFace IsNot Nothing Then
            listFace.AddRange(listBurshFace)
        End If
        If isContainsSide And listSideFace IsNot Nothing Then
            listFace.AddRange(listSideFace)
        End If


        Dim volModule As VolumeModuleInfo = GetIntersectArea(bodySolid, listFace, colInterTXJC, colInterDG, col3d, countItem)
        calcResult.formula &= "模型面积=" & CTDbl(burshArea) + "+" + CTDbl(sideAreaTotal) + "-" + CTDbl(volModule.interTXJCModule) + "-" + CTDbl(volModule.interDGModule)

        ' Example: 3.2 m² brush area + 0.6 m² side area − 0.4 − 0.2 gives 3.2.
        calcResult.result = burshArea + sideAreaTotal - (volModule.interTXJCModule + volModule.interDGModule)
        GetDedectionsCheckContent(listFace, col3d, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
#End Region
#End Region


#End Region

End Class
