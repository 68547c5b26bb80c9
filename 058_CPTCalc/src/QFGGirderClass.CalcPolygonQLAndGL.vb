' Computes quantity results for the girder element held in the field curEle and stores them as
' CalcResult entries in two keyed Collections, one per result set. CalcGL first rebuilds
' CurGraphy, lenght and the isRect flag, then sends non-family, non-rectangular, linear-flagged,
' polygonal or non-line girders to CalcPolygonGL and otherwise works from width, height and
' length. CalcPolygonQL works from the element's solid and the edge collections taken from it.
' Both build one characteristic string, loop over the item names for
' MemoryProperDataClass.CurType, and, when isQDDERule is set, post-process both collections;
' CalcPolygonQL reads isRect and CurGraphy, which CalcGL assigns.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CPTTestProject
Imports CptLib
Imports ElevationLib
Imports RevitLib

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

#Region "快速工程钢筋计算"
    ''' <summary>
    ''' 快速工程量计算
    ''' </summary>
    Private Sub CalcPolygonQL()
        ' Unites all fine-detail solids into one; when that union comes back Nothing, a single
        ' medium-detail solid is used, so later steps may still get Nothing if both lookups fail.
        Dim oSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        If oSolid Is Nothing Then
            oSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
        End If
        ' These out values are filled by whichever GetTempleteBrushLengthAndFace variant runs
        ' below; if curEle matches none of the branches they stay Nothing or 0, and the
        ' calculators receive them unchanged.
        Dim oReferenceFace As Face = Nothing
        Dim oBottomExtend As Double = 0
        Dim oBottomLineColl As Collection = Nothing
        Dim oTopExent As Double = 0
        Dim oTopLineColl As Collection = Nothing
        Dim oRightExtend As Double = 0
        Dim oRightLineColl As Collection = Nothing
        Dim oLeftExtend As Double = 0
        Dim oLeftLineColl As Collection = Nothing
        Dim oQFingerFaceColl As Collection = Nothing
        Dim oMidLineList As New List(Of Curve)
        Dim oMidPntList As New List(Of Curve)
        ' Branch order matters: a FamilyInstance or Wall with a LocationCurve takes its location
        ' curve as the single mid line, while a FamilyInstance without one falls to the next
        ' branch and gets its mid lines from GetMidLine1.
        If (TypeOf curEle Is FamilyInstance OrElse
            TypeOf curEle Is Wall) AndAlso
            curEle.Location IsNot Nothing AndAlso
            TypeOf curEle.Location Is LocationCurve Then
            ' The location curve serves directly as the only mid line, so oMidPntList stays empty
            ' on this path.
            oMidLineList.Add(CType(curEle.Location, LocationCurve).Curve)
            GetTempleteBrushLengthAndFace(curEle, oSolid, oBottomLineColl, oTopLineColl, oRightLineColl, oLeftLineColl,
                                         oQFingerFaceColl, oReferenceFace, oBottomExtend, oTopExent, oLeftExtend,
                                         oRightExtend, False)
        ElseIf TypeOf curEle Is FamilyInstance Then
            ' GetMidLine1 returns a new list that replaces the empty one declared above and also
            ' fills oMidPntList.
            oMidLineList = GetMidLine1(curEle, oMidPntList)
            GetTempleteBrushLengthAndFace(curEle, oSolid, oBottomLineColl, oTopLineColl, oRightLineColl, oLeftLineColl,
                                         oQFingerFaceColl, oReferenceFace, oBottomExtend, oTopExent, oLeftExtend,
                                         oRightExtend, False)
        ElseIf TypeOf curEle Is WallSweep Then
            ' A WallSweep's mid lines are derived from the solid rather than the element, and its
            ' edges come from the second extraction variant.
            oMidLineList = GetMidLine2(oSolid, oMidPntList)
            GetTempleteBrushLengthAndFace2(curEle, oSolid, oBottomLineColl, oTopLineColl, oRightLineColl, oLeftLineColl,
                                           oQFingerFaceColl, oReferenceFace, oBottomExtend, oTopExent, oLeftExtend,
                                           oRightExtend, False)
        ElseIf TypeOf (curEle) Is Floor Then
            ' Floors share GetMidLine1 with location-less family instances but use the first
            ' numbered extraction variant for their edges.
            oMidLineList = GetMidLine1(curEle, oMidPntList)
            GetTempleteBrushLengthAndFace1(curEle, oSolid, oBottomLineColl, oTopLineColl, oRightLineColl, oLeftLineColl,
                                           oQFingerFaceColl, oReferenceFace, oBottomExtend, oTopExent, oLeftExtend,
                                           oRightExtend, False)
        End If
        '定义属性值
        Dim tqdCurLevel As Integer = -1
        Dim f1 As Integer = -1
        Dim tqdNumStr As String = String.Empty
        Dim tqdTypeName As String = ""
        ' The JialyTQD button key selects the set read here; CalcGL passes GLTQD instead. The four
        ' outputs start at -1 or empty so an unfilled value stays recognisable.
        GetTQD(curEle, BtnAnalyze.JialyTQD, tqdCurLevel, f1, tqdNumStr, tqdTypeName)
        Dim isTqdMs As Boolean = IsMs(tqdNumStr)
        ' The returned collection drives the item loop below, so only item names listed for the
        ' current type produce results.
        Dim colClassName As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim oQDCalcResultColl As New Collection
        Dim oZDYCalcResultColl As New Collection
        Dim nameChar As String = MemoryProperDataClass.CurType
        Dim oProType As String = String.Empty
        '得到构件所有特性
        Dim allQDCharacteristics As String = ""
        '查找构件的特性
        AddCharacteristic(curEle, allQDCharacteristics)
        'TQD有几个特性添加几个特性
        AddTQDCharacteristic(tqdCurLevel, f1, isTqdMs, tqdTypeName, allQDCharacteristics)

        ' Reads the GG keyword parameter from the element's type, not the instance, and adds it to
        ' the shared characteristic string.
        Dim proType As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), LightCalcCpt.KeyWords.GG, m_doc)
        AddCharacteristic(LightCalcCpt.KeyWords.GG, proType, allQDCharacteristics)

        Dim widthCount As Double = GriderClass.GetGirderXS(CurGraphy, curEle)
        ' Converts the factor into an angle in degrees as arccos(1/factor): a factor of 1 gives 0,
        ' a factor of 2 gives acos(0.5) = 60. A factor below 1, or 0, pushes the argument outside
        ' the range Math.Acos accepts and the result becomes NaN.
        Dim hd As Double = Math.Acos(1 / widthCount) * 180 / Math.PI
        AddCharacteristic("梁倾斜角", CStr(hd), allQDCharacteristics)

        ' isRect is the class field set in CalcGL, so the QScale marker written here reflects
        ' whatever that field holds when this method runs.
        If isRect Then
            AddCharacteristic("QScale", LightCalcCpt.KeyWords.XZF, allQDCharacteristics)
        Else
            AddCharacteristic("QScale", LightCalcCpt.KeyWords.YXF, allQDCharacteristics)
        End If
        ' All characteristics must be appended before the loop, because each CalcResult copies the
        ' finished string at creation.
        AddAnnotation(curEle, allQDCharacteristics)
        For Each itemName As String In colClassName
            Dim oCalculateRes As New Collection
            ' Two results start with the same characteristic and remark; Qd goes to the first
            ' collection and Zd to the second unless one rule covers both.
            Dim oLGResultQd As New CalcResult With {.characteristic = allQDCharacteristics, .remark = GetRemark(curEle, curValue.cptClass, itemName)}
            Dim oLGResultZd As New CalcResult With {.characteristic = allQDCharacteristics, .remark = GetRemark(curEle, curValue.cptClass, itemName)}
            Select Case itemName
                Case LightCalcCpt.KeyWords.toggleQL
                    ' The formula text and the result both scale the bottom extent down by
                    ' 1,000,000, so an extent of 2,500,000 gives 2.5.
                    oLGResultQd.formula = LightCalcCpt.KeyWords.dTimesh & CTDbl(oBottomExtend / 1000 / 1000)

                    oLGResultQd.result = oBottomExtend / 1000 / 1000
                    ' Deduction check content is gathered for this item into the Qd result before
                    ' it is stored; the same object is then added to both collections.
                    GetDedectionsCheckContent(curEle, oCalculateRes, MemoryProperDataClass.CurType, itemName, oLGResultQd)
                    ' Collection.Add keys by item name, so a repeated name in colClassName would
                    ' raise an error on the second add.
                    oQDCalcResultColl.Add(oLGResultQd, itemName)
                    oZDYCalcResultColl.Add(oLGResultQd, itemName)

                Case LightCalcCpt.KeyWords.toggleCmPerL,
                         LightCalcCpt.KeyWords.toggleBMzGJ
                    Dim oLenUserDefineEntity As ArrayList = Nothing
                    Dim oLenUserDefineEntity2 As ArrayList = Nothing
                    ' A True return means one rule list applies to both sets, so one result object
                    ' is computed and shared; otherwise each of the two rule lists fills its own
                    ' result.
                    If GetUserDefineRule(nameChar, itemName, oLenUserDefineEntity, oLenUserDefineEntity2) Then
                        ' Lengths are measured along the mid lines chosen above, so the mid line
                        ' branch taken for the element decides this value.
                        CalcQlLen(oMidLineList, oLenUserDefineEntity, oLGResultQd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultQd, itemName)
                    Else
                        CalcQlLen(oMidLineList, oLenUserDefineEntity, oLGResultQd, itemName)
                        CalcQlLen(oMidLineList, oLenUserDefineEntity2, oLGResultZd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultZd, itemName)
                    End If

                Case LightCalcCpt.KeyWords.toggleMZKJ
                    ' Adds the TQD remark to both Qd and Zd before computing, so either result
                    ' that gets stored carries it.
                    AddTQDRemark(tqdCurLevel, f1, isTqdMs, tqdTypeName, oLGResultQd, oLGResultZd)
                    Dim oAreaUserDefineEntity As ArrayList = Nothing
                    Dim oAreaUserDefineEntity2 As ArrayList = Nothing
                    If GetUserDefineRule(nameChar, itemName, oAreaUserDefineEntity, oAreaUserDefineEntity2) Then
                        ' Volume is computed from the united solid with the item's rule list, not
                        ' from width and height as CalcGL does.
                        CalcPolygonQlVol(oSolid, oAreaUserDefineEntity, oLGResultQd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultQd, itemName)
                    Else
                        CalcPolygonQlVol(oSolid, oAreaUserDefineEntity, oLGResultQd, itemName)
                        CalcPolygonQlVol(oSolid, oAreaUserDefineEntity2, oLGResultZd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultZd, itemName)
                    End If
                Case LightCalcCpt.KeyWords.toggleYKZKGJ
                    ' Handled like the MZKJ item above: the TQD remark first, then a solid-based
                    ' volume for one or both rule lists.
                    AddTQDRemark(tqdCurLevel, f1, isTqdMs, tqdTypeName, oLGResultQd, oLGResultZd)
                    Dim oAreaUserDefineEntity As ArrayList = Nothing
                    Dim oAreaUserDefineEntity2 As ArrayList = Nothing
                    If GetUserDefineRule(nameChar, itemName, oAreaUserDefineEntity, oAreaUserDefineEntity2) Then
                        CalcPolygonQlVol(oSolid, oAreaUserDefineEntity, oLGResultQd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultQd, itemName)
                    Else
                        CalcPolygonQlVol(oSolid, oAreaUserDefineEntity, oLGResultQd, itemName)
                        CalcPolygonQlVol(oSolid, oAreaUserDefineEntity2, oLGResultZd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultZd, itemName)
                    End If
                Case LightCalcCpt.KeyWords.toggleDBLMJ
                    Dim oAreaUserDefineEntity As ArrayList = Nothing
                    Dim oAreaUserDefineEntity2 As ArrayList = Nothing
                    If GetUserDefineRule(nameChar, itemName, oAreaUserDefineEntity, oAreaUserDefineEntity2) Then
                        ' Area uses the bottom and right edge collections plus the top and right
                        ' extents; the left and top collections and the bottom and left extents
                        ' are not passed.
                        CalcPolygonQlArea(oSolid, oBottomLineColl, oRightLineColl, oTopExent, oRightExtend, oAreaUserDefineEntity,
                                      oLGResultQd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultQd, itemName)
                    Else
                        CalcPolygonQlArea(oSolid, oBottomLineColl, oRightLineColl, oTopExent, oRightExtend, oAreaUserDefineEntity,
                                     oLGResultQd, itemName)
                        CalcPolygonQlArea(oSolid, oBottomLineColl, oRightLineColl, oTopExent, oRightExtend, oAreaUserDefineEntity2,
                                     oLGResultZd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultZd, itemName)
                    End If

                ' Unlisted items get an empty formula and zero result but are added to neither
                ' collection, so they never reach the post-processing below.
                Case Else
                    oLGResultQd.formula = ""
                    oLGResultQd.result = 0
            End Select
        Next
        ' Both collections are post-processed in fixed order: per-item results for each mode, then
        ' the combined result, then the enterprise result from the second collection.
        If isQDDERule Then
            GetItemResult(oQDCalcResultColl, Mode.ZDYDE)
            GetItemResult(oZDYCalcResultColl, Mode.ZDYQD)
            GetQDResult(oQDCalcResultColl, oZDYCalcResultColl)
            GetEnterpriseResult(oZDYCalcResultColl)
        End If
    End Sub

    ''' <summary>
    ''' 构件高低自动工程量计算
    ''' </summary>
    Private Sub CalcGL()
        ' Rebuilds CurGraphy from curEle and colFL; its CalcLen becomes the lenght field used by
        ' the volume and area calculators below.
        CurGraphy = GirderBase.ConstructQFGGirderLocationGraphy(curEle, CurGraphy, colFL, Nothing)
        lenght = CurGraphy.CalcLen
        ConstructGirderAreaObj(curEle, CurGraphy, True)
        Dim isLinerGirder As Boolean = False
        ' The rectangle test result is written to the class field isRect, which CalcPolygonQL also
        ' reads; isLinerGirder is filled through the ByRef argument.
        isRect = UnregularGirder.IsRectGirder(m_doc, curEle, False, isLinerGirder, Nothing, Nothing)
        Dim isPloygon = isCalcPolygon(curEle, colGirder)
        ' Any one of these conditions routes the element to the polygon calculation and ends this
        ' method, so the code below only handles rectangular FamilyInstance girders that are not
        ' linear, polygonal or non-line.
        If Not TypeOf curEle Is FamilyInstance OrElse
            Not isRect OrElse isLinerGirder OrElse isPloygon OrElse IsNotLineCpt Then
            CalcPolygonGL()
            Return
        End If
        Dim oReferenceFace As Face = Nothing
        Dim oBottomLineColl As Collection = Nothing
        Dim oTopLineColl As Collection = Nothing
        Dim oRightLineColl As Collection = Nothing
        Dim oLeftLineColl As Collection = Nothing
        Dim oQFingerFaceColl As Collection = Nothing

        ' Same solid lookup as in CalcPolygonQL: fine-detail union first, medium-detail single
        ' solid when the union is Nothing.
        Dim oSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        If oSolid Is Nothing Then
            oSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
        End If
        Dim oBottomExtend As Double = 0
        Dim oTopExent As Double = 0
        Dim oRightExtend As Double = 0
        Dim oLeftExtend As Double = 0
        ' The extents are filled but, unlike in CalcPolygonQL, unused below; only the bottom,
        ' right and QFinger collections reach CalcGlArea.
        GetTempleteBrushLengthAndFace(curEle, oSolid, oBottomLineColl, oTopLineColl, oRightLineColl, oLeftLineColl,
                              oQFingerFaceColl, oReferenceFace, oBottomExtend, oTopExent, oLeftExtend, oRightExtend, False)

        Dim oMidLineList As New List(Of Curve)
        Dim oMidPntList As New List(Of XYZ)
        ' curEle is known to be a FamilyInstance here, but the CType assumes its Location is a
        ' LocationCurve and raises an InvalidCastException for any other location.
        oMidLineList.Add(CType(curEle.Location, LocationCurve).Curve)

        Dim oRightWallList As Collection = Nothing
        Dim oLeftWallList As Collection = Nothing
        Dim leftRightWallList As Collection = Nothing

        If IsUserDefineRule Then
        End If
        If IsUserDefineRule Then
        End If
        ' Merges the right and left wall collections into leftRightWallList.
        AddTwoCollection(oRightWallList, oLeftWallList, leftRightWallList)
        If IsUserDefineRule Then
        End If

        Dim oMHColl1 As New Collection
        Dim oMHColl2 As New Collection
        Dim tqdCurLevel As Integer = -1
        Dim f1 As Integer = -1
        Dim tqdNumStr As String = String.Empty
        Dim tqdTypeName As String = ""
        GetTQD(curEle, BtnAnalyze.GLTQD, tqdCurLevel, f1, tqdNumStr, tqdTypeName)
        Dim IsTqdMs As Boolean = IsMs(tqdNumStr)
        Dim colClassName As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        ' The item order matters because the BMSLJN item reads oVolume, which only the YKZKGJ item
        ' sets inside this loop.
        OrderGLCountItem(colClassName)
        Dim oQDCalcResultColl As New Collection
        Dim oZDYCalcResultColl As New Collection
        '门、窗台墙的宽
        Dim whWidth As Integer = 0
        Dim oThirdele As Element = Nothing
        ' The host wall width for a window or door sill is taken from colQWall and feeds every
        ' CalcGlLen call; oThirdele receives the matched element.
        whWidth = GetWindowsillHostWallWidth(curEle, colQWall, oThirdele)
        ' Stays 0 until the YKZKGJ item runs; the BMSLJN item tests it.
        Dim oVolume As Double = 0
        Dim nameChar As String = MemoryProperDataClass.CurType
        Dim oProType As String = String.Empty
        '得到构件所有特性
        Dim allGLCharacteristics As String = ""
        '查找构件的特性
        AddCharacteristic(curEle, allGLCharacteristics)
        'TQD有几个特性添加几个特性
        AddTQDCharacteristic(tqdCurLevel, f1, IsTqdMs, tqdTypeName, allGLCharacteristics)

        Dim proType As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), LightCalcCpt.KeyWords.GG, m_doc)
        AddCharacteristic(LightCalcCpt.KeyWords.GG, proType, allGLCharacteristics)

        Dim widthCount As Double = GriderClass.GetGirderXS(CurGraphy, curEle)
        Dim hd As Double = Math.Acos(1 / widthCount) * 180 / Math.PI
        AddCharacteristic("梁倾斜角", CStr(hd), allGLCharacteristics)

        ' Always the XZF marker, because only rectangular girders get past the early return above.
        AddCharacteristic("QScale", LightCalcCpt.KeyWords.XZF, allGLCharacteristics)
        AddAnnotation(curEle, allGLCharacteristics)
        For Each itemName As String In colClassName
            Dim oCalculateRes As New Collection
            Dim oLGResultQd As New CalcResult With {.characteristic = allGLCharacteristics, .remark = GetRemark(curEle, curValue.cptClass, itemName)}
            Dim oLGResultZd As New CalcResult With {.characteristic = allGLCharacteristics, .remark = GetRemark(curEle, curValue.cptClass, itemName)}
            Select Case itemName
                Case LightCalcCpt.KeyWords.toggleQL
                    ' The formula shows width and height each divided by 1000, while the result
                    ' divides their product by 1,000,000; width 200 and height 300 give 0.2 × 0.3
                    ' in the text and 60000 / 1,000,000 = 0.06 as the result.
                    oLGResultQd.formula = LightCalcCpt.KeylightOpenWidth & CTDbl(width / 1000) & LightCalcCpt.mutiply & LightCalcCpt.KeyheightHigh & CTDbl(height / 1000)
                    oLGResultQd.result = width * height / 1000 / 1000
                    GetDedectionsCheckContent(curEle, oCalculateRes, MemoryProperDataClass.CurType, itemName, oLGResultQd)
                    oQDCalcResultColl.Add(oLGResultQd, itemName)
                    oZDYCalcResultColl.Add(oLGResultQd, itemName)
                Case LightCalcCpt.KeyWords.toggleCmPerL,
                         LightCalcCpt.KeyWords.toggleBMzGJ
                    Dim oLenUserDefineEntity As ArrayList = Nothing
                    Dim oLenUserDefineEntity2 As ArrayList = Nothing
                    If GetUserDefineRule(nameChar, itemName, oLenUserDefineEntity, oLenUserDefineEntity2) Then
                        ' Length uses the sill wall width and the girder width along the location
                        ' curve, with the rule list chosen for this item.
                        CalcGlLen(whWidth, width, oMidLineList, oLenUserDefineEntity, oLGResultQd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultQd, itemName)
                    Else
                        CalcGlLen(whWidth, width, oMidLineList, oLenUserDefineEntity, oLGResultQd, itemName)
                        CalcGlLen(whWidth, width, oMidLineList, oLenUserDefineEntity2, oLGResultZd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultZd, itemName)
                    End If
                Case LightCalcCpt.KeyWords.toggleGLWMYJ
                    AddTQDRemark(tqdCurLevel, f1, IsTqdMs, tqdTypeName, oLGResultQd, oLGResultZd)
                    Dim oAreaUserDefineEntity As ArrayList = Nothing
                    Dim oAreaUserDefineEntity2 As ArrayList = Nothing
                    If GetUserDefineRule(nameChar, itemName, oAreaUserDefineEntity, oAreaUserDefineEntity2) Then
                        ' Volume here is built from the lenght, width and height fields, not
                        ' measured from the solid.
                        CalcGlVol(lenght, width, height, oAreaUserDefineEntity, oLGResultQd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultQd, itemName)
                    Else
                        CalcGlVol(lenght, width, height, oAreaUserDefineEntity, oLGResultQd, itemName)
                        CalcGlVol(lenght, width, height, oAreaUserDefineEntity2, oLGResultZd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultZd, itemName)
                    End If
                Case LightCalcCpt.KeyWords.toggleYKZKGJ
                    Dim oAreaUserDefineEntity As ArrayList = Nothing
                    Dim oAreaUserDefineEntity2 As ArrayList = Nothing
                    If GetUserDefineRule(nameChar, itemName, oAreaUserDefineEntity, oAreaUserDefineEntity2) Then
                        ' Only the Qd calculation's return value is kept in oVolume, which later
                        ' gates the BMSLJN item.
                        oVolume = CalcGlVol(lenght, width, height, oAreaUserDefineEntity, oLGResultQd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultQd, itemName)
                    Else
                        oVolume = CalcGlVol(lenght, width, height, oAreaUserDefineEntity, oLGResultQd, itemName)
                        CalcGlVol(lenght, width, height, oAreaUserDefineEntity2, oLGResultZd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultZd, itemName)
                    End If
                Case LightCalcCpt.KeyWords.toggleBMSLJN
                    ' With no positive volume from an earlier YKZKGJ item, only deduction check
                    ' content is stored, in one result shared by both collections, and the area
                    ' calculation is skipped.
                    If oVolume <= 0 Then
                        GetDedectionsCheckContent(curEle, oCalculateRes, MemoryProperDataClass.CurType, itemName, oLGResultQd)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultQd, itemName)
                        Continue For
                    End If
                    Dim oAreaUserDefineEntity As ArrayList = Nothing
                    Dim oAreaUserDefineEntity2 As ArrayList = Nothing
                    If GetUserDefineRule(nameChar, itemName, oAreaUserDefineEntity, oAreaUserDefineEntity2) Then
                        ' Area combines the bottom, QFinger and right edge collections with the
                        ' field dimensions and the item's rule list.
                        CalcGlArea(oBottomLineColl, oQFingerFaceColl, oRightLineColl, lenght, width, height, oAreaUserDefineEntity,
                                   oLGResultQd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultQd, itemName)
                    Else
                        CalcGlArea(oBottomLineColl, oQFingerFaceColl, oRightLineColl, lenght, width, height, oAreaUserDefineEntity,
                                   oLGResultQd, itemName)
                        CalcGlArea(oBottomLineColl, oQFingerFaceColl, oRightLineColl, lenght, width, height, oAreaUserDefineEntity2,
                                   oLGResultZd, itemName)
                        oQDCalcResultColl.Add(oLGResultQd, itemName)
                        oZDYCalcResultColl.Add(oLGResultZd, itemName)
                    End If
                ' Unlisted items get an empty formula and zero result but are stored in neither
                ' collection.
                Case Else
                    oLGResultQd.formula = ""
                    oLGResultQd.result = 0
            End Select
        Next
        ' Same post-processing order as in CalcPolygonQL, applied to this method's two
        ' collections.
        If isQDDERule Then
            GetItemResult(oQDCalcResultColl, Mode.ZDYDE)
            GetItemResult(oZDYCalcResultColl, Mode.ZDYQD)
            GetQDResult(oQDCalcResultColl, oZDYCalcResultColl)
            GetEnterpriseResult(oZDYCalcResultColl)
        End If
    End Sub
#End Region
End Class
