' Computes quantity results for the current element curEle along two parallel paths, CalcPolygonCT
' and CalcPolygonYD, each filling a pair of keyed collections of CalcResult. Each method first
' gets a solid, then derives centre lines and template, brush, length and volume figures according
' to the element's type, and reads TQD parameters into one characteristic string that every result
' of the element shares. It then walks the keys returned by GetClassnameCount for
' MemoryProperDataClass.CurType, computing each key under a first rule list and, unless
' GetUserDefineRule returns True, a separate Qd rule list. When isQDDERule is set, both
' collections go through the item, QD and enterprise result steps.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports RevitLib.RevitDBOClass
Imports RevitGeometryLib.Geometry
Imports ElevationLib.ElevationOperate
Imports ElevationLib.ForElevation
Imports CPTCalc.CPTOperator
Imports CPTCalc.GriderClass
Imports CPTCalc.CalcOperator
Imports CPTCalc.ElevCalcOperate
Imports CPTCalc.CalcGeometry3D
Imports CPTCalc.QFParallelFace
Imports ElevationLib.ProperData
Imports ElevationLib
Imports CptLib
Imports LockClassCommon.LockOperator
Imports RevitLib.RevitOperator

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Runs the CT path. Unlike CalcPolygonYD it passes colCT to ClassifyGirder, takes MBKChu from
    ''' a host wall width, and adds the JJ angle and the square or round shape to the
    ''' characteristic. Results under the first rule list go into colCTLen and those under the Qd
    ''' rule list into colCTLenTemplete. It reads class state: curEle, curValue, m_doc, colCT,
    ''' colQWall, width, isRect, CurGraphy and isQDDERule.
    ''' </summary>
    Private Sub CalcPolygonCT()

        ' The Fine-detail solids are merged into one. Only when that union is Nothing is a single
        ' Medium-detail solid used instead; if that is Nothing too, solid is passed on as Nothing
        ' to every geometry call below.
        Dim solid As Solid = GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        If solid Is Nothing Then solid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)

        ' These keep their initial Nothing or 0 unless set by the calls in the branches below.
        ' When curEle matches no branch, volume stays 0, so the volume key yields 0.
        Dim aeraFace As Face = Nothing
        Dim volume As Double = 0

        Dim colAreaTemplete As Collection = Nothing
        Dim length As Double = 0

        'brush
        Dim lengthOnFace As Double = 0
        Dim colLenBrushOnFace As Collection = Nothing

        Dim areaOnFace As Double = 0
        Dim colAreaBrushOnFace As Collection = Nothing

        Dim colBrushLens As Collection = Nothing
        Dim colBrushAreas As Collection = Nothing
        Dim lines As New List(Of Curve)
        '装饰线
        Dim linesCover As New List(Of Curve)

        ' Branch order matters. A FamilyInstance or Wall with a LocationCurve uses that curve as
        ' its only line. A FamilyInstance without one falls to GetMidLine1. A Wall without a
        ' LocationCurve matches no branch, so lines stays empty. A WallSweep takes its lines from
        ' the solid and uses variant 2, and a Floor uses variant 1.
        If (TypeOf curEle Is FamilyInstance OrElse TypeOf curEle Is Wall) AndAlso Not curEle.Location Is Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
            lines.Add(CType(curEle.Location, LocationCurve).Curve)
            GetTempleteBrushLengthAndFace(curEle, solid, colAreaTemplete, colLenBrushOnFace, colAreaBrushOnFace, colBrushLens, colBrushAreas, aeraFace, volume, length, lengthOnFace, areaOnFace, True)
        ElseIf TypeOf curEle Is FamilyInstance Then
            lines = GetMidLine1(curEle, linesCover)
            GetTempleteBrushLengthAndFace(curEle, solid, colAreaTemplete, colLenBrushOnFace, colAreaBrushOnFace, colBrushLens, colBrushAreas, aeraFace, volume, length, lengthOnFace, areaOnFace, True)
        ElseIf TypeOf curEle Is WallSweep Then
            lines = GetMidLine2(solid, linesCover)
            GetTempleteBrushLengthAndFace2(curEle, solid, colAreaTemplete, colLenBrushOnFace, colAreaBrushOnFace, colBrushLens, colBrushAreas, aeraFace, volume, length, lengthOnFace, areaOnFace, True)
        ElseIf TypeOf curEle Is Floor Then
            lines = GetMidLine1(curEle, linesCover)
            GetTempleteBrushLengthAndFace1(curEle, solid, colAreaTemplete, colLenBrushOnFace, colAreaBrushOnFace, colBrushLens, colBrushAreas, aeraFace, volume, length, lengthOnFace, areaOnFace, True)
        End If
        Dim colSCLen, colSCVol As Collection
        colSCLen = Nothing
        colSCVol = Nothing
        ' colSCLen and colSCVol start as Nothing and are handed to ClassifyGirder together with
        ' colCT. colSCLen is then passed to every CT length, volume, area and brush calculation in
        ' the loop.
        ClassifyGirder(colCT, colSCLen, colSCVol)

        '计算砼截面模板扣除洞口面积。
        Dim floorThickness As Integer = -1
        Dim flagCQK As Integer = -1
        Dim enumTemp As String = String.Empty
        Dim enumCQK As String = ""
        ' GetTQD reads the element with the C_PARAM_CJKD parameter. floorThickness and flagCQK
        ' start at -1, and enumTemp and enumCQK start empty. Whatever comes back feeds both the
        ' characteristic and the TQD remarks on the solid-based keys.
        GetTQD(curEle, Global.CommonLib.CAD.C_PARAM_CJKD, floorThickness, flagCQK, enumTemp, enumCQK)
        Dim bTemplateMs As Boolean = IsMs(enumTemp)
        '获取扣除模板计算扣除宽度，小于等于此宽度不平行,精确到整数（毫米）
        Dim MBKChu As Integer = 0
        Dim hostWall As Element = Nothing
        ' CInt rounds to the nearest integer with ties to even: 240.5 gives 240 and 241.5 gives
        ' 242. The result is used only by CalcCtLen.
        MBKChu = CInt(GetWindowsillHostWallWidth(curEle, colQWall, hostWall))

        Dim colCTKeys As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colCTLen As New Collection
        Dim colCTLenTemplete As New Collection

        Dim curTypeName As String = MemoryProperDataClass.CurType
        Dim materialName As String = String.Empty
        Dim characteristic As String = ""

        ' The characteristic is built before the loop in a fixed order: element, TQD values,
        ' category, JJ angle, shape, then annotation. Every CalcResult of this element therefore
        ' carries the same text.
        AddCharacteristic(curEle, characteristic)
        AddTQDCharacteristic(floorThickness, flagCQK, bTemplateMs, enumCQK, characteristic)

        Dim category As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), C_CATEGORY, m_doc)
        AddCharacteristic(C_CATEGORY, category, characteristic)
        '获取腰线交角
        Dim jj = GetGirderXS(CurGraphy, curEle)
        ' jj acts as the reciprocal of a cosine. jj = 2 gives Acos(0.5) = 60 degrees, jj = 1 gives
        ' 0 degrees and jj = -2 gives 120 degrees. For any jj whose absolute value is below 1,
        ' including 0, 1/jj lies outside [-1, 1] and Math.Acos returns NaN.
        Dim CalcJJ = System.Math.Acos(1 / jj) * 180 / Math.PI

        AddCharacteristic(C_GIRDER_JJ, CalcJJ, characteristic)

        ' isRect alone picks between the two shape values recorded under C_GIRDER_SXB.
        If isRect Then
            AddCharacteristic(C_GIRDER_SXB, C_GIRDER_Square, characteristic)
        Else
            AddCharacteristic(C_GIRDER_SXB, C_GIRDER_Round, characteristic)
        End If

        AddAnnotation(curEle, characteristic)

        ' Each key drives one pass. A key must occur only once in colCTKeys, because
        ' Collection.Add raises an error for a key that is already present.
        For Each key As String In colCTKeys
            ' This fresh collection is used only by GetDedectionsCheckContent in the volume case.
            Dim Collection As New Collection

            ' Both results start with the same characteristic and remark. calcResult takes the
            ' first rule list and calcResultQd the Qd rule list when the two lists are applied
            ' separately.
            Dim calcResult As New CalcResult With {
                .characteristic = characteristic,
                .remark = GetRemark(curEle, curValue.cptClass, key)
            }
            Dim calcResultQd As New CalcResult With {
                .characteristic = characteristic,
                .remark = GetRemark(curEle, curValue.cptClass, key)
            }
            Select Case key
                Case C_CE_VALUMEOFGANG
                    ' volume is divided by 1000 twice, so 2,500,000 becomes 2.5. No rule list is
                    ' applied here, and the same calcResult goes into both collections.
                    calcResult.formula = C_CE_VALUMEOFGANG & "=" & CTDbl(volume / 1000 / 1000)
                    calcResult.result = volume / 1000 / 1000
                    GetDedectionsCheckContent(curEle, Collection, MemoryProperDataClass.CurType, key, calcResult)
                    colCTLen.Add(calcResult, key)
                    colCTLenTemplete.Add(calcResult, key)
                Case C_CE_LENGTHOFGANG, C_CE_LENGTHOF_COVERING
                    Dim ctLengthRule As ArrayList = Nothing, ctLengthQdRule As ArrayList = Nothing

                    ' When GetUserDefineRule returns True, only the first rule list is applied and
                    ' that one result goes into both collections. Otherwise each rule list
                    ' produces its own result, so the two collections can differ for this key.
                    If GetUserDefineRule(curTypeName, key, ctLengthRule, ctLengthQdRule) = True Then
                        ' Length uses the centre lines together with MBKChu, the class-level width
                        ' and the classification in colSCLen.
                        CalcCtLen(MBKChu, width, lines, ctLengthRule, colSCLen, calcResult, key)
                        colCTLen.Add(calcResult, key)
                        colCTLenTemplete.Add(calcResult, key)
                    Else
                        CalcCtLen(MBKChu, width, lines, ctLengthRule, colSCLen, calcResult, key)
                        CalcCtLen(MBKChu, width, lines, ctLengthQdRule, colSCLen, calcResultQd, key)
                        colCTLen.Add(calcResult, key)
                        colCTLenTemplete.Add(calcResultQd, key)
                    End If

                Case C_CE_POLYGON_LUMPS_VOLUME
                    ' Only the two solid-based CT keys get the TQD remark, written on both results
                    ' before either rule list is applied.
                    AddTQDRemark(floorThickness, flagCQK, bTemplateMs, enumCQK, calcResult, calcResultQd)
                    'CT
                    Dim ctVolumeRule As ArrayList = Nothing, ctVolumeQdRule As ArrayList = Nothing
                    If GetUserDefineRule(curTypeName, key, ctVolumeRule, ctVolumeQdRule) = True Then
                        CalcPolygonCtVol(solid, ctVolumeRule, colSCLen, calcResult, key)
                        colCTLen.Add(calcResult, key)
                        colCTLenTemplete.Add(calcResult, key)
                    Else
                        CalcPolygonCtVol(solid, ctVolumeRule, colSCLen, calcResult, key)
                        CalcPolygonCtVol(solid, ctVolumeQdRule, colSCLen, calcResultQd, key)
                        colCTLen.Add(calcResult, key)
                        colCTLenTemplete.Add(calcResultQd, key)
                    End If
                Case C_CE_POLYGON_LUMPS_ZMJDLTMB
                    AddTQDRemark(floorThickness, flagCQK, bTemplateMs, enumCQK, calcResult, calcResultQd)
                    'MBMJ
                    Dim ctTemplateRule As ArrayList = Nothing, ctTemplateQdRule As ArrayList = Nothing
                    ' This key goes through the same CalcPolygonCtVol call as the volume key; only
                    ' the key and the rule lists passed differ.
                    If GetUserDefineRule(curTypeName, key, ctTemplateRule, ctTemplateQdRule) = True Then
                        CalcPolygonCtVol(solid, ctTemplateRule, colSCLen, calcResult, key)
                        colCTLen.Add(calcResult, key)
                        colCTLenTemplete.Add(calcResult, key)
                    Else
                        CalcPolygonCtVol(solid, ctTemplateRule, colSCLen, calcResult, key)
                        CalcPolygonCtVol(solid, ctTemplateQdRule, colSCLen, calcResultQd, key)
                        colCTLen.Add(calcResult, key)
                        colCTLenTemplete.Add(calcResultQd, key)
                    End If
                Case C_CE_LENGTHOF_TEMPLETE
                    Dim ctTempleteRule As ArrayList = Nothing, ctTempleteQdRule As ArrayList = Nothing
                    If GetUserDefineRule(curTypeName, key, ctTempleteRule, ctTempleteQdRule) = True Then
                        ' Template area draws on the template and brush-face collections, length
                        ' and areaOnFace, all gathered before the loop.
                        CalcPolygonCtArea(solid, colAreaTemplete, colAreaBrushOnFace, length, areaOnFace, ctTempleteRule, colSCLen, calcResult, key)
                        colCTLen.Add(calcResult, key)
                        colCTLenTemplete.Add(calcResult, key)
                    Else
                        CalcPolygonCtArea(solid, colAreaTemplete, colAreaBrushOnFace, length, areaOnFace, ctTempleteRule, colSCLen, calcResult, key)
                        CalcPolygonCtArea(solid, colAreaTemplete, colAreaBrushOnFace, length, areaOnFace, ctTempleteQdRule, colSCLen, calcResultQd, key)
                        colCTLen.Add(calcResult, key)
                        colCTLenTemplete.Add(calcResultQd, key)
                    End If
                Case C_CE_TEM_BRUSH_AREA
                    Dim ctBrushRule As ArrayList = Nothing, ctBrushQdRule As ArrayList = Nothing
                    If GetUserDefineRule(curTypeName, key, ctBrushRule, ctBrushQdRule) = True Then
                        ' Brush area uses the brush length and area figures on faces rather than
                        ' the template collection.
                        CalcPolygonCtBrushArea(solid, colLenBrushOnFace, colAreaBrushOnFace, lengthOnFace, areaOnFace, ctBrushRule, colSCLen, calcResult, key)
                        colCTLen.Add(calcResult, key)
                        colCTLenTemplete.Add(calcResult, key)
                    Else
                        CalcPolygonCtBrushArea(solid, colLenBrushOnFace, colAreaBrushOnFace, lengthOnFace, areaOnFace, ctBrushRule, colSCLen, calcResult, key)
                        CalcPolygonCtBrushArea(solid, colLenBrushOnFace, colAreaBrushOnFace, lengthOnFace, areaOnFace, ctBrushQdRule, colSCLen, calcResultQd, key)
                        colCTLen.Add(calcResult, key)
                        colCTLenTemplete.Add(calcResultQd, key)
                    End If
                ' An unmatched key gets an empty formula and a zero result, but that result is
                ' added to neither collection, so it never reaches the steps after the loop.
                Case Else
                    calcResult.formula = ""
                    calcResult.result = 0
            End Select
        Next key
        ' Each collection is first turned into item results in its own mode, ZDYDE for the first
        ' and ZDYQD for the Qd one. Both then go to GetQDResult together, and the Qd collection
        ' goes last to GetEnterpriseResult.
        If isQDDERule Then
            Call GetItemResult(colCTLen, Mode.ZDYDE)
            Call GetItemResult(colCTLenTemplete, Mode.ZDYQD)
            Call GetQDResult(colCTLen, colCTLenTemplete)
            Call GetEnterpriseResult(colCTLenTemplete)
        End If
    End Sub

    '<summary>
    '地圈梁
    '</summary>
    Private Sub CalcPolygonYD()
        ' Runs the YD path with the same solid fallback, line branches and template set-up as
        ' CalcPolygonCT. It has no girder classification, no MBKChu, and no JJ angle or shape
        ' characteristic. Keys that no Case names can still be computed from check faces, and
        ' results go into colYDLen and colYDLenTemplete.
        Dim solid As Solid = GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        If solid Is Nothing Then solid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)

        Dim colAreaTemplete As Collection = Nothing
        Dim length As Double = 0
        Dim aeraFace As Face = Nothing
        Dim volume As Double = 0

        'brush
        Dim areaOnFace As Double = 0
        Dim colAreaBrushOnFace As Collection = Nothing

        Dim lengthOnFace As Double = 0
        Dim colLenBrushOnFace As Collection = Nothing

        Dim colBrushLens As Collection = Nothing
        Dim colBrushAreas As Collection = Nothing
        Dim lines As New List(Of Curve)
        '装饰线
        Dim linesCover As New List(Of Curve)

        ' Same branch order as the CT path. A Wall without a LocationCurve, or any other type,
        ' leaves lines empty and the template and brush outputs at their initial values.
        If (TypeOf curEle Is FamilyInstance OrElse TypeOf curEle Is Wall) AndAlso Not curEle.Location Is Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
            lines.Add(CType(curEle.Location, LocationCurve).Curve)
            GetTempleteBrushLengthAndFace(curEle, solid, colAreaTemplete, colLenBrushOnFace, colAreaBrushOnFace, colBrushLens, colBrushAreas, aeraFace, volume, length, lengthOnFace, areaOnFace, True)
        ElseIf TypeOf curEle Is FamilyInstance Then
            lines = GetMidLine1(curEle, linesCover)
            GetTempleteBrushLengthAndFace(curEle, solid, colAreaTemplete, colLenBrushOnFace, colAreaBrushOnFace, colBrushLens, colBrushAreas, aeraFace, volume, length, lengthOnFace, areaOnFace, True)
        ElseIf TypeOf curEle Is WallSweep Then
            lines = GetMidLine2(solid, linesCover)
            GetTempleteBrushLengthAndFace2(curEle, solid, colAreaTemplete, colLenBrushOnFace, colAreaBrushOnFace, colBrushLens, colBrushAreas, aeraFace, volume, length, lengthOnFace, areaOnFace, True)
        ElseIf TypeOf curEle Is Floor Then
            lines = GetMidLine1(curEle, linesCover)
            GetTempleteBrushLengthAndFace1(curEle, solid, colAreaTemplete, colLenBrushOnFace, colAreaBrushOnFace, colBrushLens, colBrushAreas, aeraFace, volume, length, lengthOnFace, areaOnFace, True)
        End If

        '计算砼截面模板扣除洞口面积。
        Dim floorThickness As Integer = -1
        Dim flagCQK As Integer = -1
        Dim enumTemp As String = String.Empty
        Dim enumCQK As String = ""
        ' The TQD values are read with C_PARAM_DQLP instead of the CT parameter, with the same -1
        ' and empty-string starting values.
        GetTQD(curEle, Global.CommonLib.CAD.C_PARAM_DQLP, floorThickness, flagCQK, enumTemp, enumCQK)
        Dim bTemplateMs As Boolean = IsMs(enumTemp)

        Dim colYDKeys As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colYDLen As New Collection
        Dim colYDLenTemplete As New Collection

        Dim curTypeName As String = MemoryProperDataClass.CurType
        Dim materialName As String = String.Empty
        Dim characteristic As String = ""

        ' Here the characteristic has only the element, TQD, category and annotation parts, added
        ' in that order before the loop.
        AddCharacteristic(curEle, characteristic)
        AddTQDCharacteristic(floorThickness, flagCQK, bTemplateMs, enumCQK, characteristic)
        Dim category As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), C_CATEGORY, m_doc)
        AddCharacteristic(C_CATEGORY, category, characteristic)
        AddAnnotation(curEle, characteristic)

        ' As on the CT path, a repeated key in colYDKeys would make Collection.Add raise an error.
        For Each key As String In colYDKeys
            Dim Collection As New Collection

            Dim calcResult As New CalcResult With {
                .characteristic = characteristic,
                .remark = GetRemark(curEle, curValue.cptClass, key)
            }
            Dim calcResultQd As New CalcResult With {
                .characteristic = characteristic,
                .remark = GetRemark(curEle, curValue.cptClass, key)
            }
            Select Case key
                Case C_CE_VALUMEOFGANG
                    ' Same scaling as the CT volume: 2,500,000 becomes 2.5, and one result is
                    ' stored in both collections.
                    calcResult.formula = C_CE_VALUMEOFGANG & "=" & CTDbl(volume / 1000 / 1000)
                    calcResult.result = volume / 1000 / 1000
                    GetDedectionsCheckContent(curEle, Collection, MemoryProperDataClass.CurType, key, calcResult)
                    colYDLen.Add(calcResult, key)
                    colYDLenTemplete.Add(calcResult, key)
                Case C_CE_LENGTHOFGANG, C_CE_LENGTHOF_COVERING
                    Dim ydLengthRule As ArrayList = Nothing, ydLengthQdRule As ArrayList = Nothing
                    If GetUserDefineRule(curTypeName, key, ydLengthRule, ydLengthQdRule) = True Then
                        ' YD length depends only on the lines and the rule list, so an element
                        ' that matched no branch above is measured from an empty list.
                        CalcYdLen(lines, ydLengthRule, calcResult, key)
                        colYDLen.Add(calcResult, key)
                        colYDLenTemplete.Add(calcResult, key)
                    Else
                        CalcYdLen(lines, ydLengthRule, calcResult, key)
                        CalcYdLen(lines, ydLengthQdRule, calcResultQd, key)
                        colYDLen.Add(calcResult, key)
                        colYDLenTemplete.Add(calcResultQd, key)
                    End If
                Case C_CE_POLYGON_LUMPS_VOLUME
                    ' On this path only the volume key adds TQD remarks; the MBMJ key below does
                    ' not.
                    AddTQDRemark(floorThickness, flagCQK, bTemplateMs, enumCQK, calcResult, calcResultQd)
                    'CT
                    Dim ydVolumeRule As ArrayList = Nothing, ydVolumeQdRule As ArrayList = Nothing
                    If GetUserDefineRule(curTypeName, key, ydVolumeRule, ydVolumeQdRule) = True Then
                        CalcPolygonYdVol(solid, ydVolumeRule, calcResult, key)
                        colYDLen.Add(calcResult, key)
                        colYDLenTemplete.Add(calcResult, key)
                    Else
                        CalcPolygonYdVol(solid, ydVolumeRule, calcResult, key)
                        CalcPolygonYdVol(solid, ydVolumeQdRule, calcResultQd, key)
                        colYDLen.Add(calcResult, key)
                        colYDLenTemplete.Add(calcResultQd, key)
                    End If
                Case C_CE_POLYGON_LUMPS_MBMJ
                    'MBMJ
                    Dim ydVolumeRule As ArrayList = Nothing, ydVolumeQdRule As ArrayList = Nothing
                    ' MBMJ goes through CalcPolygonYdVol like the volume key; only the key and the
                    ' rule lists passed differ.
                    If GetUserDefineRule(curTypeName, key, ydVolumeRule, ydVolumeQdRule) = True Then
                        CalcPolygonYdVol(solid, ydVolumeRule, calcResult, key)
                        colYDLen.Add(calcResult, key)
                        colYDLenTemplete.Add(calcResult, key)
                    Else
                        CalcPolygonYdVol(solid, ydVolumeRule, calcResult, key)
                        CalcPolygonYdVol(solid, ydVolumeQdRule, calcResultQd, key)
                        colYDLen.Add(calcResult, key)
                        colYDLenTemplete.Add(calcResultQd, key)
                    End If
                Case C_CE_LENGTHOF_TEMPLETE
                    Dim ydTempleteRule As ArrayList = Nothing, ydTempleteQdRule As ArrayList = Nothing
                    If GetUserDefineRule(curTypeName, key, ydTempleteRule, ydTempleteQdRule) = True Then
                        ' Template area takes the same inputs as the CT template case, minus
                        ' colSCLen.
                        CalcPolygonArea(solid, colAreaTemplete, colAreaBrushOnFace, length, areaOnFace, ydTempleteRule, calcResult, key)
                        colYDLen.Add(calcResult, key)
                        colYDLenTemplete.Add(calcResult, key)
                    Else
                        CalcPolygonArea(solid, colAreaTemplete, colAreaBrushOnFace, length, areaOnFace, ydTempleteRule, calcResult, key)
                        CalcPolygonArea(solid, colAreaTemplete, colAreaBrushOnFace, length, areaOnFace, ydTempleteQdRule, calcResultQd, key)
                        colYDLen.Add(calcResult, key)
                        colYDLenTemplete.Add(calcResultQd, key)
                    End If
                Case C_CE_TEM_BRUSH_AREA
                    Dim ydBrushRule As ArrayList = Nothing, ydBrushQdRule As ArrayList = Nothing
                    If GetUserDefineRule(curTypeName, key, ydBrushRule, ydBrushQdRule) = True Then
                        ' Brush area uses the brush length and area figures on faces rather than
                        ' the template collection.
                        CalcPolygonYdBrushArea(solid, colLenBrushOnFace, colAreaBrushOnFace, lengthOnFace, areaOnFace, ydBrushRule, calcResult, key)
                        colYDLen.Add(calcResult, key)
                        colYDLenTemplete.Add(calcResult, key)
                    Else
                        CalcPolygonYdBrushArea(solid, colLenBrushOnFace, colAreaBrushOnFace, lengthOnFace, areaOnFace, ydBrushRule, calcResult, key)
                        CalcPolygonYdBrushArea(solid, colLenBrushOnFace, colAreaBrushOnFace, lengthOnFace, areaOnFace, ydBrushQdRule, calcResultQd, key)
                        colYDLen.Add(calcResult, key)
                        colYDLenTemplete.Add(calcResultQd, key)
                    End If
                Case Else
                    ' Any other key is looked up as a check face under the type name followed by
                    ' the key, so type "T" and key "K" are looked up as "TK".
                    Dim checkfaceXML = GetCheckFaceValue(curTypeName & key)
                    If checkfaceXML IsNot Nothing Then
                        Dim offset As Double = 0
                        ' offset starts at 0, is handed to GetCheckFace and then goes to
                        ' CalcYdCheckFaceArea together with the faces returned.
                        Dim colCheckFace = GetCheckFace(m_doc, curEle, checkfaceXML, offset)
                        If colCheckFace IsNot Nothing Then
                            ' Count is an Integer used as a Boolean: any non-zero count is True,
                            ' and 0 falls through to the zero result.
                            If colCheckFace.Count Then
                                Dim ydCheckFaceRule1 As ArrayList = Nothing, ydCheckFaceRule2 As ArrayList = Nothing
                                ' The same single-or-paired rule handling as the named keys
                                ' applies to check-face areas.
                                If GetUserDefineRule(curTypeName, key, ydCheckFaceRule1, ydCheckFaceRule2) = True Then
                                    CalcYdCheckFaceArea(solid, colCheckFace, offset, ydCheckFaceRule1, calcResult, key)
                                    colYDLen.Add(calcResult, key)
                                    colYDLenTemplete.Add(calcResult, key)
                                Else
                                    CalcYdCheckFaceArea(solid, colCheckFace, offset, ydCheckFaceRule1, calcResult, key)
                                    CalcYdCheckFaceArea(solid, colCheckFace, offset, ydCheckFaceRule2, calcResultQd, key)
                                    colYDLen.Add(calcResult, key)
                                    colYDLenTemplete.Add(calcResultQd, key)
                                End If
                                ' Continue For skips the zeroing fallback below for this key.
                                Continue For
                            End If
                        End If
                    End If
                    ' Reached when there is no check-face XML, or GetCheckFace returns Nothing or
                    ' an empty collection. The zeroed result is added to neither collection.
                    calcResult.formula = ""
                    calcResult.result = 0
            End Select
        Next key
        ' Same post-processing order as the CT path: item results per mode, then GetQDResult on
        ' the pair, then GetEnterpriseResult on the Qd collection.
        If isQDDERule Then
            Call GetItemResult(colYDLen, Mode.ZDYDE)
            Call GetItemResult(colYDLenTemplete, Mode.ZDYQD)
            Call GetQDResult(colYDLen, colYDLenTemplete)
            Call GetEnterpriseResult(colYDLenTemplete)
        End If

    End Sub

End Class
