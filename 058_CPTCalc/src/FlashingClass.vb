' Computes flashing quantities, a length and an area, for the current Revit element and converts
' Revit's internal feet to millimetres, then to metres and square metres for the results. Calc
' clears colWall, fills it with intersecting elements of five class names, then runs CalcFlashing.
' CalcFlashing asks a GetParamByBottomObj overload for records of four items each, built by
' pairing parallel bottom-face edges that run beside a host or intersecting element. The length
' comes from the record centre lines, or from a wall sweep's curve, and the area is that length
' times the first record's edge spacing. When no record is found, or a family instance has no
' curve location, CalcPolygonFlashing instead uses the element's bottom faces.
Option Explicit On
Option Strict Off
Imports Autodesk.Revit.DB

Imports GraphicsMathLib
Imports GraphicsMathLib.LayerObjectClass
Imports Graphics2DLib
Imports ElevationLib
Imports CadLib

Public Class FlashingClass : Inherits OtherBase

    Public Shared MFno As Integer = 890
    ''' <summary>
    ''' Elements found by GetAllFlashingInterElems for the current element; it starts as Nothing, so
    ''' InitIntersectComponent must run before anything is added to it.
    ''' </summary>
    Dim colWall As Collection = Nothing

    ''' <summary>
    ''' Lists the same five class names that GetAllFlashingInterElems tests inline.
    ''' </summary>
    Public Shared NeedSubClassNames() As String = {"墙", "楼板", "空间", "柱", "梁"}

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The order matters: colWall is recreated empty, then filled with intersecting elements, then
    ''' read by CalcFlashing through the three-argument GetParamByBottomObj. Skipping
    ''' InitIntersectComponent would leave colWall as Nothing, so the first Add would throw.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)
        InitIntersectComponent()
        GetAllFlashingInterElems(curEle.Document, curEle)
        CalcFlashing()
    End Sub


    ''' <summary>
    ''' A fresh collection on each call keeps elements gathered for a previously processed element
    ''' out of this calculation.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()

        colWall = New Collection

    End Sub

    ''' <summary>
    ''' 计算泛水
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcFlashing()
        '计算结果
        Dim FlashLenght As Double
        ' Lengths here are in millimetres and areas in square millimetres; they are divided by
        ' 1000 or by 1000*1000 only when written into results.
        Dim FlashArea As Double
        '结果集
        Dim CalcValue As Collection
        Dim CalcItemValue As Collection
        ' Holds the spacing between the first matched pair of edges, converted to Integer, so a
        ' fractional distance is rounded.
        Dim ToWallHeight As Integer

        '定义变量
        Dim ResultCol As Collection
        Dim ClassnameCount As Collection
        Dim QDCount As Collection
        Dim EnCount As Collection
        Dim Rs As CptLib.CalcResult
        Dim Rs1 As CptLib.CalcResult
        Dim ComponentsName As String = ""
        Dim ComponentsCharacter As String = ""
        Dim ConsistsKey As String = ""
        Dim BottomObjCol As Collection = Nothing

        ' A wall sweep is matched only against its own host walls. A family instance is matched
        ' against the elements collected into colWall.
        If TypeOf curEle Is WallSweep Then
            Dim hostIds = CType(CType(curEle, WallSweep).GetHostIds(), List(Of ElementId))
            BottomObjCol = GetParamByBottomObj(m_doc, m_app, curEle, hostIds)
        ElseIf TypeOf curEle Is FamilyInstance Then
            BottomObjCol = GetParamByBottomObj(m_doc, m_app, curEle)
        End If


        ' Falls back to the face-based calculation when there are no edge records, or when a
        ' family instance has no location or only a point location, since such an element has no
        ' curve along which to pair edges.
        If BottomObjCol Is Nothing OrElse BottomObjCol.Count = 0 OrElse (TypeOf curEle Is FamilyInstance AndAlso (curEle.Location Is Nothing OrElse TypeOf curEle.Location Is LocationPoint)) Then
            CalcPolygonFlashing()
            Exit Sub
        End If

        ' Records come in groups of four: centre line, edge spacing, first edge, second edge. Item
        ' 2 is therefore the spacing of the first record only.
        ToWallHeight = BottomObjCol(2)
        FlashLenght = 0
        Dim colWallCols As New Collection
        Dim FistSideArea As Double = 0
        Dim SecondSideArea As Double = 0

        ' Sums the centre-line lengths of every record, and separately sums the lengths of the
        ' third and fourth items of each record.
        For i = 1 To BottomObjCol.Count Step 4
            FlashLenght += CType(BottomObjCol.Item(i), GraphicsBlock).CalcLen
            colWallCols.Add(BottomObjCol.Item(i))
            SecondSideArea += CType(BottomObjCol.Item(i + 2), GraphicsBlock).CalcLen
            FistSideArea += CType(BottomObjCol.Item(i + 3), GraphicsBlock).CalcLen
        Next

        If TypeOf curEle Is WallSweep Then
            ' For a wall sweep the summed centre lines are replaced by the sweep's own curve
            ' length, converted from feet to millimetres; for example, 10 ft gives 3048 mm.
            FlashLenght = curEle.Parameter(BuiltInParameter.CURVE_ELEM_LENGTH).AsDouble * 304.8
        End If
        ' Example: a length of 5000 mm and a spacing of 300 give 1,500,000 mm², which is stored as
        ' 1.5 m² below.
        FlashArea = FlashLenght * ToWallHeight

        Dim calcListInfo As New Collection
        Dim calcListInfoCh As New Collection

        ' Both lists hold the same two values under the same keys; the second list passes each
        ' value through CTDbl first.
        calcListInfo.Add(FlashLenght / 1000, "泛水长度", Nothing, Nothing)
        calcListInfoCh.Add(CTDbl(FlashLenght / 1000), "泛水长度", Nothing, Nothing)

        calcListInfo.Add(FlashArea / 1000 / 1000, "墙面面积", Nothing, Nothing)
        calcListInfoCh.Add(CTDbl(FlashArea / 1000 / 1000), "墙面面积", Nothing, Nothing)

        ' Only the quantity kinds "长度" and "面积" get values in the loop below; any other kind is
        ' zeroed and stored nowhere.
        ClassnameCount = GetClassnameCount(MemoryProperDataClass.CurType)

        CalcValue = New Collection
        CalcItemValue = New Collection
        ComponentsName = MemoryProperDataClass.CurType
        ConsistsKey = ""
        ComponentsCharacter = ""

        ' Both calls receive ComponentsCharacter before any result is built, and every CalcResult
        ' below carries that string as its characteristic.
        AddCharacteristic(curEle, ComponentsCharacter)
        AddAnnotation(curEle, ComponentsCharacter)

        For Each ly As String In ClassnameCount

            Dim colStr As New Collection
            ' Rs and Rs1 are created fresh for each quantity kind. In the area case, Rs feeds
            ' CalcExItemValue and Rs1 feeds CalcExValue.
            Rs = New CptLib.CalcResult With {.characteristic = ComponentsCharacter, .remark = GetRemark(curEle, curValue.cptClass, ly)}
            Rs1 = New CptLib.CalcResult With {.characteristic = ComponentsCharacter, .remark = GetRemark(curEle, curValue.cptClass, ly)}

            Select Case ly
                Case "长度"
                    ' Without the user-defined rule, the length result carries only its
                    ' characteristic and remark when it reaches GetDedectionsCheckContent.
                    If IsUserDefineRule Then
                        Rs.formula = CTDbl(FlashLenght / 1000)
                        Rs.result = FlashLenght / 1000
                    End If
                    Call GetDedectionsCheckContent(curEle, colStr, MemoryProperDataClass.CurType, ly, Rs)
                    CalcValue.Add(Rs, ly)
                    CalcItemValue.Add(Rs, ly)
                Case "面积"
                    Dim CalcExItemValue As New Collection
                    Dim CalcExValue As New Collection
                    If isQDDERule Then
                        Dim CalcItemExCol As Collection = Nothing
                        Dim CalcQDExCol As Collection = Nothing
                        ' Fills two collections of (value, key) pairs: one for item entries and
                        ' one for QD entries. Each value is multiplied by the flashing length to
                        ' give an area.
                        GetItemAddValue(MemoryProperDataClass.CurType, ly, "自定义", CalcItemExCol, CalcQDExCol)
                        ' Caches each computed result by its value, so a value that repeats in
                        ' either list reuses the first result instead of being recalculated.
                        Dim CalcEx As New Collection

                        If CalcItemExCol.Count > 0 Then
                            For i As Integer = 1 To CalcItemExCol.Count Step 2
                                If CalcEx.Contains(CalcItemExCol.Item(i)) Then
                                    ' The cached result is copied into Rs1, so changing Rs1 on a
                                    ' later pass cannot alter the cached entry.
                                    Rs1 = CalcEx.Item(CalcItemExCol.Item(i)).Copy
                                    CalcExValue.Add(Rs1.Copy, CalcItemExCol.Item(i + 1))
                                Else
                                    Dim vv As Double = CalcItemExCol.Item(i)
                                    Rs1.formula = "*" & CTDbl(FlashLenght / 1000) & "*" & CTDbl(vv / 1000)
                                    ' Example: a length of 5000 and a value of 250 give
                                    ' 5000*250/1000/1000 = 1.25. A zero or negative product is
                                    ' stored as 0 with an empty formula.
                                    Rs1.result = FlashLenght * vv / 1000 / 1000
                                    If Rs1.result <= 0 Then
                                        Rs1.formula = ""
                                        Rs1.result = 0
                                    End If
                                    CalcExValue.Add(Rs1.Copy, CalcItemExCol.Item(i + 1))
                                    ' Copies are stored in both collections because Rs1 is reused
                                    ' and overwritten on the next iteration.
                                    CalcEx.Add(Rs1.Copy, CalcItemExCol.Item(i))
                                End If

                            Next
                        End If

                        If CalcQDExCol.Count > 0 Then
                            For i As Integer = 1 To CalcQDExCol.Count Step 2
                                ' CalcEx is shared with the item loop above, so a value already
                                ' computed there is reused here unchanged.
                                If CalcEx.Contains(CalcQDExCol.Item(i)) Then
                                    Rs = CalcEx.Item(CalcQDExCol.Item(i)).Copy
                                    CalcExItemValue.Add(Rs.Copy, CalcQDExCol.Item(i + 1))
                                Else
                                    Dim vv As Double = CalcQDExCol.Item(i)
                                    Rs.formula = "*" & CTDbl(FlashLenght / 1000) & "*" & CTDbl(vv / 1000)
                                    Rs.result = FlashLenght * vv / 1000 / 1000
                                    If Rs.result <= 0 Then
                                        Rs.formula = ""
                                        Rs.result = 0
                                    End If
                                    CalcExItemValue.Add(Rs.Copy, CalcQDExCol.Item(i + 1))
                                    CalcEx.Add(Rs.Copy, CalcQDExCol.Item(i))
                                End If
                            Next
                        End If
                        ' Item results go into CalcValue and QD results go into CalcItemValue,
                        ' each as a collection under the quantity kind key.
                        CalcValue.Add(CalcExValue, ly)
                        CalcItemValue.Add(CalcExItemValue, ly)
                    Else

                        Dim QDsMg As Double = 0
                        ' Each returned collection holds (value, key) pairs, so the loops below
                        ' step by 2 and read the key at i + 1.
                        Dim exis = GetQDAddValue(MemoryProperDataClass.CurType, ly, "自定义")
                        Dim Dsade As Double = 0
                        Dim exisasd = GetItemAddValue(MemoryProperDataClass.CurType, ly, "自定义")
                        If exis.Count > 0 Then
                            For i As Integer = 1 To exis.Count Step 2
                                QDsMg = exis(i)
                                ' Rs is reused across pairs, so its formula and result are reset
                                ' before each new value is applied.
                                Rs.formula = ""
                                Rs.result = 0
                                Rs.formula = "*" & CTDbl(FlashLenght / 1000) & "*" & CTDbl(QDsMg / 1000)
                                Rs.result = FlashLenght * QDsMg / 1000 / 1000
                                If Rs.result <= 0 Then
                                    Rs.formula = ""
                                    Rs.result = 0
                                End If

                                ' Each QD area passes through GetDedectionsCheckContent before a
                                ' copy is stored, so later changes to Rs leave stored entries
                                ' intact.
                                Call GetDedectionsCheckContent(curEle, colStr, MemoryProperDataClass.CurType, ly, Rs)

                                CalcExItemValue.Add(Rs.Copy, exis(i + 1))
                            Next
                        End If

                        If exisasd.Count > 0 Then
                            For i As Integer = 1 To exisasd.Count Step 2
                                Dsade = exisasd(i)
                                Rs1.formula = ""
                                Rs1.result = 0
                                Rs1.formula = "*" & CTDbl(FlashLenght / 1000) & "*" & CTDbl(Dsade / 1000)
                                Rs1.result = FlashLenght * Dsade / 1000 / 1000
                                If Rs1.result <= 0 Then
                                    Rs1.formula = ""
                                    Rs1.result = 0
                                End If

                                ' Rs1 goes through the same check before its copy goes into
                                ' CalcExValue.
                                Call GetDedectionsCheckContent(curEle, colStr, MemoryProperDataClass.CurType, ly, Rs1)

                                CalcExValue.Add(Rs1.Copy, exisasd(i + 1))
                            Next
                        End If
                        CalcValue.Add(CalcExValue, ly)
                        CalcItemValue.Add(CalcExItemValue, ly)
                    End If


                ' Other quantity kinds are reset to zero but are not added to either result
                ' collection.
                Case Else
                    Rs.formula = ""
                    Rs.result = 0

            End Select
        Next

        ' Result collection runs only under this rule; CalcValue is passed for both arguments of
        ' GetQDResult.
        If isQDDERule Then
            ResultCol = GetItemResult(CalcValue, BaseGraphy.Mode.ZDYDE)
            ResultCol = GetItemResult(CalcValue, BaseGraphy.Mode.ZDYQD)
            QDCount = GetQDResult(CalcValue, CalcValue)
            EnCount = GetEnterpriseResult(CalcItemValue)
        End If


    End Sub

    ''' <summary>
    ''' Used when no edge records exist. The length comes from the element's bottom faces through
    ''' GetOtherComponentLength, and the area is the summed face area.
    ''' </summary>
    Private Sub CalcPolygonFlashing()

        Dim length As Double = 0

        Dim colFace = GetOtherComponentBottomFace(curEle)
        ' GetOtherComponentLength returns feet, so the value is multiplied by 304.8 to give
        ' millimetres.
        length = GetOtherComponentLength(colFace) * 304.8
        Dim flashArea = CalcPolygonFlashingArea(colFace)

        Dim ClassnameCount = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim CalcItemValue As New Collection
        Dim ComponentsName = MemoryProperDataClass.CurType
        Dim ConsistsKey As String = ""
        Dim ComponentsCharacter As String = ""

        AddCharacteristic(curEle, ComponentsCharacter)
        AddAnnotation(curEle, ComponentsCharacter)

        For Each ly As String In ClassnameCount

            Dim Rs = New CptLib.CalcResult With {.characteristic = ComponentsCharacter, .remark = GetRemark(curEle, curValue.cptClass, ly)}

            Select Case ly
                Case "长度"
                    ' The length is stored in metres; zero or negative values become 0 with an
                    ' empty formula.
                    Rs.formula = CTDbl(length / 1000)
                    Rs.result = length / 1000
                    If Rs.result <= 0 Then
                        Rs.formula = ""
                        Rs.result = 0
                    End If
                    CalcItemValue.Add(Rs, ly)

                Case "面积"
                    ' Example: 2 sq ft of face area is 185,806.08 mm² after conversion, stored
                    ' here as about 0.186 m².
                    Rs.formula = CTDbl(flashArea / 1000 / 1000)
                    Rs.result = flashArea / 1000 / 1000
                    If Rs.result <= 0 Then
                        Rs.formula = ""
                        Rs.result = 0
                    End If
                    CalcItemValue.Add(Rs, ly)

                Case Else
                    Rs.formula = ""
                    Rs.result = 0
            End Select
        Next
        If isQDDERule Then
            Dim ResultCol = GetItemResult(CalcItemValue, BaseGraphy.Mode.ZDYDE)
            ResultCol = GetItemResult(CalcItemValue, BaseGraphy.Mode.ZDYQD)
            ' Only one result collection is built in this path, so it is passed for both
            ' arguments.
            Dim QDCount = GetQDResult(CalcItemValue, CalcItemValue)
            Dim EnCount = GetEnterpriseResult(CalcItemValue)
        End If

    End Sub

    ''' <summary>
    ''' colFace holds collections of Revit faces. Each face area, in square feet, is multiplied by
    ''' 304.8² to give square millimetres, and all are summed; empty or missing input gives 0.
    ''' </summary>
    Private Function CalcPolygonFlashingArea(colFace As Collection) As Double
        If colFace Is Nothing OrElse colFace.Count = 0 Then
            Return 0
        End If

        Dim res As Double = 0
        If colFace IsNot Nothing AndAlso colFace.Count > 0 Then
            For Each colFacee As Collection In colFace
                For Each face As Face In colFacee
                    res += face.Area * 304.8 * 304.8
                Next
            Next
        End If


        Return res
    End Function

    ''' <summary>
    ''' 获取所有的下底面对象
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAllDownFaceObj(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element) As Collection
        ' Each inner collection of the result is turned into one GraphicsBlock below; collections
        ' that cannot be converted are dropped.
        Dim colDFace As Collection = BaseGraphy.GetAllDEdgeFromInstance(doc, app, elem, False)

        If colDFace Is Nothing OrElse colDFace.Count = 0 Then
            Return Nothing
        End If


        Dim colFace As New Collection
        For Each colFaceCol As Collection In colDFace
            Dim dfaceGra As GraphicsBlock = Nothing
            Graphics2D.GetGraphyByObjCol(colFaceCol, dfaceGra)
            If Not dfaceGra Is Nothing Then
                colFace.Add(dfaceGra)
            End If
        Next

        ' With zero or one bottom graphic, the component's area graphic for curEle is used instead
        ' when one exists. Otherwise the short list is returned as it is. This step uses m_doc,
        ' m_app and curEle rather than the parameters.
        If colFace.Count = 0 OrElse colFace.Count = 1 Then
            Dim areaFace As GraphicsBlock = Nothing
            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curEle, areaFace)

            If Not areaFace Is Nothing Then
                colFace = New Collection
                colFace.Add(areaFace)
            End If
        End If

        Return colFace
    End Function

    ''' <summary>
    ''' 通过下底边求取泛水的关键
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetParamByBottomObj(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element) As Collection
        ' Depends on colWall having been filled by GetAllFlashingInterElems. An empty colWall
        ' returns Nothing, which sends CalcFlashing to the face-based path.
        If colWall Is Nothing OrElse colWall.Count = 0 Then
            Return Nothing
        End If

        Dim colDFace As Collection = GetAllDownFaceObj(doc, app, elem)

        If colDFace Is Nothing OrElse colDFace.Count = 0 Then
            Return Nothing
        End If

        Dim resCol As New Collection

        ' A single element can add several four-item records, one for each bottom face that
        ' matches it.
        For Each wallElem As Element In colWall
            Dim areagraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(wallElem)

            Dim linegraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(doc, app, wallElem)

            If Not linegraphy Is Nothing Then
                Dim wallply As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wallElem)
                '先求最近的。
                For Each colFace As GraphicsBlock In colDFace
                    ' The face outline is split into edge graphics so that each edge can be tested
                    ' against the element's line.
                    Dim colFaceL = TransAreaobjToLineObj(colFace)
                    If colFaceL Is Nothing OrElse colFaceL.Count = 0 Then
                        Continue For

                    End If

                    Dim isRight As Boolean = False
                    For Each faceLine As GraphicsBlock In colFaceL
                        ' A face is accepted when any edge is parallel to the element's line and
                        ' closer to it than 50 plus half the thickness returned by
                        ' GetWallPlyByType.
                        If IsParallelObj(linegraphy, faceLine) AndAlso GetTowObjDist(linegraphy, faceLine) < 50 + wallply / 2 Then
                            isRight = True
                            Exit For
                        End If
                    Next

                    If isRight Then
                        Dim colFaceLL As Collection = New Collection
                        For Each faceLine As GraphicsBlock In colFaceL
                            If IsParallelObj(linegraphy, faceLine) Then
                                colFaceLL.Add(faceLine)
                            End If
                        Next
                        ' With more or fewer than two parallel edges, a polyline curGraphy gets a
                        ' second attempt that keeps only parallel edges whose length is within
                        ' 1000 of curGraphy's length; otherwise the list is emptied and the face
                        ' is skipped.
                        If colFaceLL Is Nothing OrElse colFaceLL.Count <> 2 Then
                            colFaceLL = New Collection
                            If TypeOf (curGraphy) Is PolyLineBlock Then
                                For Each faceLine As GraphicsBlock In colFaceL
                                    If IsParallelObj(linegraphy, faceLine) AndAlso Math.Abs(faceLine.CalcLen - curGraphy.CalcLen) <= 1000 Then
                                        colFaceLL.Add(faceLine)
                                    End If
                                Next
                            End If
                        End If

                        ' When more than two edges remain, only the first two are used.
                        If colFaceLL.Count < 2 Then
                            Continue For
                        End If

                        Dim line1 As GraphicsBlock = colFaceLL(1)
                        Dim line2 As GraphicsBlock = colFaceLL(2)
                        Dim dis As Double = GetTowObjDist(line1, line2)

                        Dim conObj As GraphicsBlock = Nothing
                        If TypeOf (line1) Is PolyLineBlock Then
                            Dim ps1() As PointDouble = CType(line1, PolyLineBlock).ps
                            Dim ps2() As PointDouble = CType(line2, PolyLineBlock).ps
                            Dim ppp1 As New PointDouble
                            Dim ppp2 As New PointDouble
                            Dim dista1 As Double = ComponentMath.CalcDistance(ps1(0), ps2(0))
                            Dim dista2 As Double = ComponentMath.CalcDistance(ps1(0), ps2(1))
                            ' Pairs each end of line1 with the nearer end of line2 before taking
                            ' midpoints. Example: line1 (0,0)-(1000,0) and line2
                            ' (1000,200)-(0,200) give dista1 ≈ 1019.8 and dista2 = 200, so the
                            ' centre line runs (0,100)-(1000,100).
                            If dista1 < dista2 Then
                                ppp1 = New PointDouble((ps1(0).X + ps2(0).X) / 2, (ps1(0).Y + ps2(0).Y) / 2)
                                ppp2 = New PointDouble((ps1(1).X + ps2(1).X) / 2, (ps1(1).Y + ps2(1).Y) / 2)
                            Else
                                ppp1 = New PointDouble((ps1(0).X + ps2(1).X) / 2, (ps1(0).Y + ps2(1).Y) / 2)
                                ppp2 = New PointDouble((ps1(1).X + ps2(0).X) / 2, (ps1(1).Y + ps2(0).Y) / 2)
                            End If
                            conObj = ConstructGraphy(ppp1, ppp2)
                        ElseIf TypeOf (line1) Is ArcBlock Then
                            Dim centerPP As PointDouble = ComponentMath.GetOriginPtByMbr(line1.DblMbr)
                            Dim rad As Double = ComponentMath.GetRadiusByMbr(line1.DblMbr)
                            Dim endEng As Double = 360 - CType(line1, ArcBlock).EndAng
                            Dim startAng As Double = 360 - CType(line1, ArcBlock).StartAng
                            ' The radius lies midway between the two edges' radii. The angles are passed
                            ' as 360 minus the end angle, then 360 minus the start angle, in that
                            ' order.
                            conObj = ConstructGraphy(centerPP, (rad + ComponentMath.GetRadiusByMbr(line2.DblMbr)) / 2, endEng, startAng)
                        End If

                        ' Each record adds centre line, spacing and the two edges, in that order,
                        ' which is the four-step layout CalcFlashing reads.
                        resCol.Add(conObj)
                        resCol.Add(dis)
                        ' When line1 lies over the element's area graphic it is added last, after
                        ' line2.
                        If OverlayClass.IsLineOverAreaGraphy(line1, areagraphy) Then
                            resCol.Add(line2)
                            resCol.Add(line1)
                        Else
                            resCol.Add(line1)
                            resCol.Add(line2)
                        End If


                    End If

                Next

            End If
        Next

        Return resCol

    End Function


    ''' <summary>
    ''' Does the same matching against a wall sweep's host walls, looked up by id. Here the distance
    ''' limit is the full thickness plus 50, and any face without exactly two parallel edges is
    ''' skipped with no retry.
    ''' </summary>
    Private Function GetParamByBottomObj(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element, hostIds As List(Of ElementId)) As Collection
        If hostIds Is Nothing OrElse hostIds.Count = 0 Then
            Return Nothing
        End If

        Dim colDFace As Collection = GetAllDownFaceObj(doc, app, elem)

        If colDFace Is Nothing OrElse colDFace.Count = 0 Then
            Return Nothing
        End If

        Dim resCol As New Collection

        For Each wallid As ElementId In hostIds
            Dim wallElem As Element = doc.GetElement(wallid)
            Dim areagraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(wallElem)

            Dim linegraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(doc, app, wallElem)

            If Not linegraphy Is Nothing Then
                Dim wallply As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wallElem)
                '先求最近的。
                For Each colFace As GraphicsBlock In colDFace
                    Dim colFaceL = TransAreaobjToLineObj(colFace)
                    If colFaceL Is Nothing OrElse colFaceL.Count = 0 Then
                        Continue For

                    End If

                    Dim isRight As Boolean = False
                    For Each faceLine As GraphicsBlock In colFaceL
                        ' The tolerance uses the whole wall thickness, not half as in the other
                        ' overload.
                        If IsParallelObj(linegraphy, faceLine) AndAlso GetTowObjDist(linegraphy, faceLine) < wallply + 50 Then
                            isRight = True
                            Exit For
                        End If
                    Next

                    If isRight Then
                        Dim colFaceLL As Collection = New Collection
                        For Each faceLine As GraphicsBlock In colFaceL
                            If IsParallelObj(linegraphy, faceLine) Then
                                colFaceLL.Add(faceLine)
                            End If
                        Next

                        ' No length-based retry is made here: anything other than exactly two
                        ' parallel edges skips the face.
                        If colFaceLL Is Nothing OrElse colFaceLL.Count <> 2 Then
                            Continue For

                        End If


                        Dim line1 As GraphicsBlock = colFaceLL(1)
                        Dim line2 As GraphicsBlock = colFaceLL(2)
                        Dim dis As Double = GetTowObjDist(line1, line2)

                        Dim conObj As GraphicsBlock = Nothing
                        If TypeOf (line1) Is PolyLineBlock Then
                            Dim ps1() As PointDouble = CType(line1, PolyLineBlock).ps
                            Dim ps2() As PointDouble = CType(line2, PolyLineBlock).ps
                            Dim ppp1 As New PointDouble
                            Dim ppp2 As New PointDouble
                            Dim dista1 As Double = ComponentMath.CalcDistance(ps1(0), ps2(0))
                            Dim dista2 As Double = ComponentMath.CalcDistance(ps1(0), ps2(1))
                            If dista1 < dista2 Then
                                ppp1 = New PointDouble((ps1(0).X + ps2(0).X) / 2, (ps1(0).Y + ps2(0).Y) / 2)
                                ppp2 = New PointDouble((ps1(1).X + ps2(1).X) / 2, (ps1(1).Y + ps2(1).Y) / 2)
                            Else
                                ppp1 = New PointDouble((ps1(0).X + ps2(1).X) / 2, (ps1(0).Y + ps2(1).Y) / 2)
                                ppp2 = New PointDouble((ps1(1).X + ps2(0).X) / 2, (ps1(1).Y + ps2(0).Y) / 2)
                            End If
                            conObj = ConstructGraphy(ppp1, ppp2)
                        ElseIf TypeOf (line1) Is ArcBlock Then
                            Dim centerPP As PointDouble = ComponentMath.GetOriginPtByMbr(line1.DblMbr)
                            Dim rad As Double = ComponentMath.GetRadiusByMbr(line1.DblMbr)
                            Dim endEng As Double = 360 - CType(line1, ArcBlock).EndAng
                            Dim startAng As Double = 360 - CType(line1, ArcBlock).StartAng
                            conObj = ConstructGraphy(centerPP, (rad + ComponentMath.GetRadiusByMbr(line2.DblMbr)) / 2, endEng, startAng)
                        End If

                        ' The record layout matches the other overload, so CalcFlashing reads both
                        ' in the same way.
                        resCol.Add(conObj)
                        resCol.Add(dis)
                        If OverlayClass.IsLineOverAreaGraphy(line1, areagraphy) Then
                            resCol.Add(line2)
                            resCol.Add(line1)
                        Else
                            resCol.Add(line1)
                            resCol.Add(line2)
                        End If
                    End If

                Next

            End If
        Next

        Return resCol
    End Function


    ''' <summary>
    ''' 获取两个线之间的距离
    ''' </summary>
    ''' <param name="obj1"></param>
    ''' <param name="obj2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTowObjDist(obj1 As GraphicsBlock, obj2 As GraphicsBlock) As Double
        ' For two polylines, obj1's first two points and obj2's first point are passed to
        ' GetPtToLine. For two arcs, the result is the difference between the radii taken from
        ' their bounding rectangles. A polyline paired with a non-polyline, or an arc paired with
        ' a non-arc, returns -1.
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                Dim p11 = CType(obj1, PolyLineBlock).ps(0)
                Dim p12 = CType(obj1, PolyLineBlock).ps(1)
                Dim p21 = CType(obj2, PolyLineBlock).ps(0)
                Dim p22 = CType(obj2, PolyLineBlock).ps(1)
                Return ComponentMath.GetPtToLine(p11, p12, p21)

            Else
                Return -1
            End If
        ElseIf TypeOf obj1 Is ArcBlock Then
            If TypeOf obj2 Is ArcBlock Then
                Dim rad As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                Dim rad2 As Double = ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                Return Math.Abs(rad - rad2)
            Else
                Return -1
            End If
        End If
    End Function

    ''' <summary>
    ''' 获取所有的类型的图元
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="flashing"></param>
    ''' <remarks></remarks>
    Private Sub GetAllFlashingInterElems(doc As Document, flashing As Element)
        ' Collects the elements whose boxes meet the flashing, then keeps only the five class
        ' names into colWall. A Nothing result leaves colWall empty.
        Dim colIntersectElem As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, flashing, False, False, False)
        If colIntersectElem Is Nothing Then
            Exit Sub
        End If

        For Each flashElem In colIntersectElem
            ' Skips the flashing element itself, comparing integer id values.
            If flashElem.Id.IntegerValue = flashing.Id.IntegerValue Then
                Continue For
            End If

            Dim classname As String = MemoryProperDataClass.GetComponentClassName(flashElem, flashElem.Document, "名称")

            ' Despite the field's name, slabs, spaces, columns and beams are stored in colWall
            ' alongside walls, and all of them are matched alike later.
            If classname = "墙" OrElse classname = "楼板" OrElse classname = "空间" OrElse classname = "柱" OrElse classname = "梁" Then
                colWall.Add(flashElem)
            End If
        Next

    End Sub


End Class
