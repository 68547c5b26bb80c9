' Computes quantity results for the wall element in curEle and, in a second routine, adds up the
' plan lengths where that element's outline overlaps crossing elements within a height band.
' CalcDLZM first gathers geometry and heights: related poles, a side face, the wall's top and
' bottom elevations, and the heights from GetZQHeight and GetZQTJXHeight. It then builds a
' characteristic string and fills two parallel CalcResult records for each count ID that is both
' listed for the current type and in the applied set. The records go into two collections keyed by
' ID, which are finalised only when PubModule.isQDDERule is set. CalcDLZM stores the shared fields
' lineDecoUpHeight and lineDecoDownHeight, and GetDLZMTJXDeduction reads the lineDecoDownHeight
' value last stored there.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports RevitLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Runs for the current element curEle and its outline CurGraphy. Every value computed before
    ''' the loop is passed unchanged to each per-ID calculator, so the branches differ only in which
    ''' calculator runs and which rule list it gets.
    ''' </summary>
    Private Sub CalcDLZM()
        Dim WallThick As Double = 0
        ' WallThick starts at 0 and goes into this call. Whatever value it holds afterwards is the
        ' thickness handed to every area calculator below.
        Dim isRectangle As Boolean = IsRectangularWall(PubModule.m_doc, curEle, WallThick, 0)
        Dim lstPole As List(Of Element) = GetZMZSRelationPole(PubModule.m_doc, colPole, curEle, CurGraphy)
        Dim LebuJXSolid As Solid = Nothing
        ' LebuJXSolid starts as Nothing and is given to GetSideFace together with the related
        ' poles. Whatever the variable holds afterwards is passed to the area calculators along
        ' with sideFace.
        Dim sideFace As Face = GetSideFace(lstPole, LebuJXSolid)
        Dim polePE As Element = Nothing
        Dim poleUpHeight As Double = 0
        Dim poleDownHeight As Double = 0
        ' If no related pole is found, polePE stays Nothing, and every calculator that takes it
        ' receives Nothing.
        If lstPole IsNot Nothing AndAlso lstPole.Count > 0 Then
            polePE = lstPole(0)
            Call ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, polePE, poleUpHeight, poleDownHeight)
        End If

        Dim wallUpHeight As Double = 0, wallDownHeight As Double = 0
        ' The wall's top and bottom elevations are stored in the class fields. GetDLZMTJXDeduction
        ' later builds its height band from lineDecoDownHeight.
        Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, curEle, wallUpHeight, wallDownHeight)
        lineDecoUpHeight = wallUpHeight
        lineDecoDownHeight = wallDownHeight
        poleUpHeight = lineDecoUpHeight
        poleDownHeight = lineDecoDownHeight

        Dim LebuLinewidth As Double = Math.Abs(lineDecoUpHeight - lineDecoDownHeight)
        Dim ZQHeigth As Double = GetZQHeight(curEle)

        Dim isTjxRule As Boolean = PubModule.IsUserDefineRule

        ' The height starts from GetZQTJXHeight and is raised to the height of the element found
        ' by GetTJXbyNWQ if that one is taller. For example, 300 against a found height of 450
        ' gives 450; if nothing is found, the first value stays.
        Dim tjxHeigth As Double = GetZQTJXHeight(curEle)
        Dim twallPe As Element = GetTJXbyNWQ(colLineDecorate, PubModule.m_doc, curEle)
        If twallPe IsNot Nothing Then
            Dim wallHeigth As Double = GetWallHeight(PubModule.m_doc, twallPe)
            If wallHeigth > tjxHeigth Then
                tjxHeigth = wallHeigth
            End If
        End If


        Dim isQuantitiesRule As Boolean = PubModule.IsUserDefineRule

        Dim _IDflColl As New Collection
        Dim _IDlbColl As New Collection
        Dim wallPFid As Integer = GetIntWallpfid()

        ' IDs listed for the current type. Only those also present in AppliedCountHash are
        ' processed, and each produces at most one entry per result collection.
        Dim countcol As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim colMX_ji As New Collection
        Dim colMX_gei As New Collection
        Dim flhash As Integer = 0
        Dim lbhash As Integer = 0
        Dim curTypeName As String = ElevationLib.MemoryProperDataClass.CurType
        Dim curBFB As String = String.Empty
        Dim AppliedCountHash As Collection = GetAppliedCountItem()
        Dim wallName As String = ""
        AddCharacteristic(curEle, wallName)
        Dim WallCalcCode As String = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), "Revit.Type.Property.PropertySetCalcCode", PubModule.m_doc)
        AddCharacteristic("Revit.Type.Property.PropertySetCalcCode", WallCalcCode, wallName)
        ' Only polyline and arc outlines add a geometry characteristic; any other outline type
        ' adds none.
        If TypeOf CurGraphy Is PolyLineBlock Then
            AddCharacteristic("Autocad.polyline.geometry", "Autocad.polyline.geometry.curve", wallName)
        ElseIf TypeOf CurGraphy Is ArcBlock Then
            AddCharacteristic("Autocad.polyline.geometry", "Autocad.polyline.geometry.arc.value", wallName)
        End If
        AddCharacteristic("Revit.Wall.Property.Thick", CTDbl(LebuLinewidth / 1000), wallName)
        AddAnnotation(curEle, wallName)
        For Each id As String In countcol
            If AppliedCountHash.Contains(id) Then
                Dim chkColl As New Collection
                ' Two records are created for each ID with the same characteristic, remark and
                ' pfid. Later branches decide whether they receive separate calculations or one
                ' shared result.
                Dim mx_ji As New CalcResult() With {
                    .characteristic = wallName,
                    .remark = CStr(GetRemark(curEle, curValue.cptClass, id))
                    }
                mx_ji.pfid = wallPFid
                Dim mx_gei As New CalcResult() With {
                    .characteristic = wallName,
                    .remark = CStr(GetRemark(curEle, curValue.cptClass, id))
                    }
                mx_gei.pfid = wallPFid
                ' Most cases follow the same three-way pattern. Without isQDDERule,
                ' GetDedectionsCheckContent fills mx_ji and that one record goes into both
                ' collections. When GetUserDefineRule returns True, only jirule is used and mx_ji
                ' again goes into both. Otherwise jirule fills mx_ji and girule fills mx_gei
                ' separately.
                Select Case id
                    Case "Dlzmml" '地梁坡面面积

                        ' The outline type is appended to the remark. Outlines that are neither
                        ' polyline nor arc keep the plain remark.
                        If TypeOf CurGraphy Is PolyLineBlock Then
                            mx_ji.remark = mx_ji.remark & "Ordinary"
                            mx_gei.remark = mx_gei.remark & "Ordinary"
                        ElseIf TypeOf CurGraphy Is ArcBlock Then
                            mx_ji.remark = mx_ji.remark & "Arc"
                            mx_gei.remark = mx_gei.remark & "Arc"
                        End If
                        Dim DlLen As Double = CurGraphy.CalcLen
                        If PubModule.isQDDERule Then
                            Dim jirule As ArrayList = Nothing
                            Dim girule As ArrayList = Nothing
                            If GetUserDefineRule(curTypeName, id, jirule, girule) Then
                                CalcDlzmArea(polePE, LebuJXSolid, sideFace, DlLen, LebuLinewidth, WallThick, isRectangle, jirule, ZQHeigth, tjxHeigth, mx_ji, id)
                                ' Collection.Add raises an error on a duplicate key, so this
                                ' relies on each ID appearing only once in countcol.
                                colMX_ji.Add(mx_ji, id)
                                colMX_gei.Add(mx_ji, id)
                            Else
                                CalcDlzmArea(polePE, LebuJXSolid, sideFace, DlLen, LebuLinewidth, WallThick, isRectangle, jirule, ZQHeigth, tjxHeigth, mx_ji, id)
                                CalcDlzmArea(polePE, LebuJXSolid, sideFace, DlLen, LebuLinewidth, WallThick, isRectangle, girule, ZQHeigth, tjxHeigth, mx_gei, id)
                                colMX_ji.Add(mx_ji, id)
                                colMX_gei.Add(mx_gei, id)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, chkColl, ElevationLib.MemoryProperDataClass.CurType, id, mx_ji)
                            colMX_ji.Add(mx_ji, id)
                            colMX_gei.Add(mx_ji, id)
                        End If

                    ' No remark suffix is added for this ID. When isQDDERule is off, both records
                    ' reach GetXsPly without any calculator having filled them.
                    Case "Qt3Dmj"
                        Dim mx_jiCol As New Collection
                        Dim mx_geiCol As New Collection
                        Dim DlLen As Double = CurGraphy.CalcLen
                        If PubModule.isQDDERule Then
                            Dim jirule As ArrayList = Nothing
                            Dim girule As ArrayList = Nothing
                            If GetUserDefineRule(curTypeName, id, jirule, girule) Then
                                CalcDlzmArea(polePE, LebuJXSolid, sideFace, DlLen, LebuLinewidth, WallThick, isRectangle, jirule, ZQHeigth, tjxHeigth, mx_ji, id)
                                ' In the user-defined-rule branch, mx_gei becomes a copy of the
                                ' jirule result instead of being calculated again.
                                mx_gei = mx_ji.Copy
                            Else
                                CalcDlzmArea(polePE, LebuJXSolid, sideFace, DlLen, LebuLinewidth, WallThick, isRectangle, jirule, ZQHeigth, tjxHeigth, mx_ji, id)
                                CalcDlzmArea(polePE, LebuJXSolid, sideFace, DlLen, LebuLinewidth, WallThick, isRectangle, girule, ZQHeigth, tjxHeigth, mx_gei, id)
                            End If
                        End If
                        ' GetXsPly turns the two records into the collections mx_jiCol and
                        ' mx_geiCol. The entries stored for this ID are therefore collections, not
                        ' single CalcResult records, so readers of colMX_ji and colMX_gei must
                        ' handle both item types.
                        GetXsPly(id, mx_ji, mx_gei, mx_jiCol, mx_geiCol, wallName)
                        colMX_ji.Add(mx_geiCol, id)
                        colMX_gei.Add(mx_jiCol, id)
                    ' Same flow as the first case, but the area comes from
                    ' CalcDlzmToBoardBottomArea.
                    Case "QtCLmj"
                        If TypeOf CurGraphy Is PolyLineBlock Then
                            mx_ji.remark = mx_ji.remark & "Ordinary"
                            mx_gei.remark = mx_gei.remark & "Ordinary"
                        ElseIf TypeOf CurGraphy Is ArcBlock Then
                            mx_ji.remark = mx_ji.remark & "Arc"
                            mx_gei.remark = mx_gei.remark & "Arc"
                        End If
                        Dim DlLen As Double = CurGraphy.CalcLen
                        If PubModule.isQDDERule Then
                            Dim jirule As ArrayList = Nothing
                            Dim girule As ArrayList = Nothing
                            If GetUserDefineRule(curTypeName, id, jirule, girule) Then
                                CalcDlzmToBoardBottomArea(polePE, LebuJXSolid, sideFace, DlLen, LebuLinewidth, WallThick, isRectangle, jirule, ZQHeigth, tjxHeigth, mx_ji, id)
                                colMX_ji.Add(mx_ji, id)
                                colMX_gei.Add(mx_ji, id)
                            Else
                                CalcDlzmToBoardBottomArea(polePE, LebuJXSolid, sideFace, DlLen, LebuLinewidth, WallThick, isRectangle, jirule, ZQHeigth, tjxHeigth, mx_ji, id)
                                CalcDlzmToBoardBottomArea(polePE, LebuJXSolid, sideFace, DlLen, LebuLinewidth, WallThick, isRectangle, girule, ZQHeigth, tjxHeigth, mx_gei, id)
                                colMX_ji.Add(mx_ji, id)
                                colMX_gei.Add(mx_gei, id)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, chkColl, ElevationLib.MemoryProperDataClass.CurType, id, mx_ji)
                            colMX_ji.Add(mx_ji, id)
                            colMX_gei.Add(mx_ji, id)
                        End If

                    ' Only mx_ji gets the outline suffix here. The records actually stored come
                    ' from the calculator calls below, or from copies of earlier results.
                    Case "DlCapCl"
                        If TypeOf CurGraphy Is PolyLineBlock Then
                            mx_ji.remark = mx_ji.remark & "Ordinary"
                        ElseIf TypeOf CurGraphy Is ArcBlock Then
                            mx_ji.remark = mx_ji.remark & "Arc"
                        End If

                        Dim mx_jiCol As New Collection
                        Dim mx_geiCol As New Collection
                        Dim DlLen As Double = CurGraphy.CalcLen
                        If PubModule.isQDDERule Then
                            Dim jiAddValue As Collection = Nothing
                            Dim geiAddValue As Collection = Nothing
                            ' The add-value collections are read as pairs: an odd position holds a
                            ' height that must convert with CDbl, and the next position holds the
                            ' key for the result. GetItemAddValue must leave both collections
                            ' non-Nothing with an even count, because .Count and item (i + 1) are
                            ' read without checks.
                            GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, id, "Revit.Wall.Property.THKTJXheight", jiAddValue, geiAddValue)
                            Dim jirule As ArrayList = Nothing
                            Dim girule As ArrayList = Nothing
                            If GetUserDefineRule(curTypeName, id, jirule, girule) Then
                                ' This cache is keyed by height text and shared by both loops in
                                ' this branch. A height already computed with jirule for
                                ' jiAddValue is reused for geiAddValue without running girule. For
                                ' example, jiAddValue {"200","A"} and geiAddValue {"200","B"}
                                ' compute once and store copies under "A" and "B".
                                Dim calcedCol As New Collection
                                If jiAddValue.Count > 0 Then
                                    ' Collection indexes start at 1, so Step 2 visits positions 1,
                                    ' 3, 5 and so on, always on the height half of each pair.
                                    For i As Integer = 1 To jiAddValue.Count Step 2
                                        If calcedCol.Contains(CStr(jiAddValue(i))) Then
                                            mx_gei = CType(calcedCol(jiAddValue(i)), CalcResult).Copy
                                            mx_geiCol.Add(mx_gei.Copy, CStr(jiAddValue(i + 1)))
                                        Else
                                            ' The extra height takes the place of LebuLinewidth in
                                            ' the call, so each distinct height gives its own
                                            ' area.
                                            Dim addHeight As Double = CDbl(jiAddValue(i))
                                            CalcDlzmToDdArea(polePE, LebuJXSolid, sideFace, DlLen, addHeight, WallThick, isRectangle, jirule, ZQHeigth, tjxHeigth, mx_gei, id)
                                            ' Copies are stored because mx_gei is reused for the
                                            ' next pair. Without copying, later calculations would
                                            ' alter entries already added.
                                            mx_geiCol.Add(mx_gei.Copy, CStr(jiAddValue(i + 1)))
                                            calcedCol.Add(mx_gei.Copy, CStr(jiAddValue(i)))
                                        End If
                                    Next
                                End If
                                If geiAddValue.Count > 0 Then
                                    For i As Integer = 1 To geiAddValue.Count Step 2
                                        If calcedCol.Contains(CStr(geiAddValue(i))) Then
                                            mx_ji = CType(calcedCol(geiAddValue(i)), CalcResult).Copy
                                            mx_jiCol.Add(mx_ji.Copy, CStr(geiAddValue(i + 1)))
                                        Else
                                            Dim addHeight As Double = CDbl(geiAddValue(i))
                                            CalcDlzmToDdArea(polePE, LebuJXSolid, sideFace, DlLen, addHeight, WallThick, isRectangle, girule, ZQHeigth, tjxHeigth, mx_ji, id)
                                            mx_jiCol.Add(mx_ji.Copy, CStr(geiAddValue(i + 1)))
                                            calcedCol.Add(mx_ji.Copy, CStr(geiAddValue(i)))
                                        End If
                                    Next
                                End If
                                colMX_ji.Add(mx_geiCol, id)
                                colMX_gei.Add(mx_jiCol, id)
                            Else
                                ' Unlike the shared cache above, this branch keeps separate
                                ' caches. Results from jirule and girule are never reused across
                                ' the two loops, even when the heights match.
                                Dim jiCalcedCol As New Collection
                                If jiAddValue.Count > 0 Then
                                    For i As Integer = 1 To jiAddValue.Count Step 2
                                        If jiCalcedCol.Contains(CStr(jiAddValue(i))) Then
                                            mx_gei = CType(jiCalcedCol(jiAddValue(i)), CalcResult).Copy
                                            mx_geiCol.Add(mx_gei.Copy, CStr(jiAddValue(i + 1)))
                                        Else
                                            Dim addHeight As Double = CDbl(jiAddValue(i))
                                            CalcDlzmToDdArea(polePE, LebuJXSolid, sideFace, DlLen, addHeight, WallThick, isRectangle, jirule, ZQHeigth, tjxHeigth, mx_gei, id)
                                            mx_geiCol.Add(mx_gei.Copy, CStr(jiAddValue(i + 1)))
                                            jiCalcedCol.Add(mx_gei.Copy, CStr(jiAddValue(i)))
                                        End If
                                    Next
                                End If
                                Dim geiCalcedCol As New Collection
                                If geiAddValue.Count > 0 Then
                                    For i As Integer = 1 To geiAddValue.Count Step 2
                                        If geiCalcedCol.Contains(CStr(geiAddValue(i))) Then
                                            mx_ji = CType(geiCalcedCol(geiAddValue(i)), CalcResult).Copy
                                            mx_jiCol.Add(mx_ji.Copy, CStr(geiAddValue(i + 1)))
                                        Else
                                            Dim addHeight As Double = CDbl(geiAddValue(i))
                                            CalcDlzmToDdArea(polePE, LebuJXSolid, sideFace, DlLen, addHeight, WallThick, isRectangle, girule, ZQHeigth, tjxHeigth, mx_ji, id)
                                            mx_jiCol.Add(mx_ji.Copy, CStr(geiAddValue(i + 1)))
                                            geiCalcedCol.Add(mx_ji.Copy, CStr(geiAddValue(i)))
                                        End If
                                    Next
                                End If
                                colMX_ji.Add(mx_geiCol, id)
                                colMX_gei.Add(mx_jiCol, id)
                            End If
                        Else
                            ' Without isQDDERule, the two collections are added empty.
                            colMX_ji.Add(mx_geiCol, id)
                            colMX_gei.Add(mx_jiCol, id)
                        End If

                    ' This area uses only the length, tjxHeigth and the rectangle flag, plus the
                    ' pole. The wall span, thickness and solids are not used.
                    Case "TwallQkdCl"
                        If TypeOf CurGraphy Is PolyLineBlock Then
                            mx_ji.remark = mx_ji.remark & "Ordinary"
                            mx_gei.remark = mx_gei.remark & "Ordinary"
                        ElseIf TypeOf CurGraphy Is ArcBlock Then
                            mx_ji.remark = mx_ji.remark & "Arc"
                            mx_gei.remark = mx_gei.remark & "Arc"
                        End If
                        Dim DlLen As Double = CurGraphy.CalcLen
                        If PubModule.isQDDERule Then
                            Dim jirule As ArrayList = Nothing
                            Dim girule As ArrayList = Nothing
                            If GetUserDefineRule(curTypeName, id, jirule, girule) Then
                                CalcDlzmTjxArea(polePE, DlLen, tjxHeigth, isRectangle, jirule, mx_ji, id)
                                colMX_ji.Add(mx_ji, id)
                                colMX_gei.Add(mx_ji, id)
                            Else
                                CalcDlzmTjxArea(polePE, DlLen, tjxHeigth, isRectangle, jirule, mx_ji, id)
                                CalcDlzmTjxArea(polePE, DlLen, tjxHeigth, isRectangle, girule, mx_gei, id)
                                colMX_ji.Add(mx_ji, id)
                                colMX_gei.Add(mx_gei, id)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, chkColl, ElevationLib.MemoryProperDataClass.CurType, id, mx_ji)
                            colMX_ji.Add(mx_ji, id)
                            colMX_gei.Add(mx_ji, id)
                        End If
                    ' This length result depends only on the outline length, the rectangle flag
                    ' and the rule list.
                    Case "TwallQkdLen"
                        If TypeOf CurGraphy Is PolyLineBlock Then
                            mx_ji.remark = mx_ji.remark & "Ordinary"
                            mx_gei.remark = mx_gei.remark & "Ordinary"
                        ElseIf TypeOf CurGraphy Is ArcBlock Then
                            mx_ji.remark = mx_ji.remark & "Arc"
                            mx_gei.remark = mx_gei.remark & "Arc"
                        End If
                        Dim DlLen As Double = CurGraphy.CalcLen
                        If PubModule.isQDDERule Then
                            Dim jirule As ArrayList = Nothing
                            Dim girule As ArrayList = Nothing
                            If GetUserDefineRule(curTypeName, id, jirule, girule) Then
                                CalcDlzmTjxLen(DlLen, isRectangle, jirule, mx_ji, id)
                                colMX_ji.Add(mx_ji, id)
                                colMX_gei.Add(mx_ji, id)
                            Else
                                CalcDlzmTjxLen(DlLen, isRectangle, jirule, mx_ji, id)
                                CalcDlzmTjxLen(DlLen, isRectangle, girule, mx_gei, id)
                                colMX_ji.Add(mx_ji, id)
                                colMX_gei.Add(mx_gei, id)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, chkColl, ElevationLib.MemoryProperDataClass.CurType, id, mx_ji)
                            colMX_ji.Add(mx_ji, id)
                            colMX_gei.Add(mx_ji, id)
                        End If

                    ' This area combines the outline length with both ZQHeigth and tjxHeigth.
                    Case "QqkdCl"
                        If TypeOf CurGraphy Is PolyLineBlock Then
                            mx_ji.remark = mx_ji.remark & "Ordinary"
                            mx_gei.remark = mx_gei.remark & "Ordinary"
                        ElseIf TypeOf CurGraphy Is ArcBlock Then
                            mx_ji.remark = mx_ji.remark & "Arc"
                            mx_gei.remark = mx_gei.remark & "Arc"
                        End If
                        Dim DlLen As Double = CurGraphy.CalcLen
                        If PubModule.isQDDERule Then
                            Dim jirule As ArrayList = Nothing
                            Dim girule As ArrayList = Nothing
                            If GetUserDefineRule(curTypeName, id, jirule, girule) Then
                                CalcDlzmQqArea(polePE, DlLen, ZQHeigth, tjxHeigth, isRectangle, jirule, mx_ji, id)
                                colMX_ji.Add(mx_ji, id)
                                colMX_gei.Add(mx_ji, id)
                            Else
                                CalcDlzmQqArea(polePE, DlLen, ZQHeigth, tjxHeigth, isRectangle, jirule, mx_ji, id)
                                CalcDlzmQqArea(polePE, DlLen, ZQHeigth, tjxHeigth, isRectangle, girule, mx_gei, id)
                                colMX_ji.Add(mx_ji, id)
                                colMX_gei.Add(mx_gei, id)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, chkColl, ElevationLib.MemoryProperDataClass.CurType, id, mx_ji)
                            colMX_ji.Add(mx_ji, id)
                            colMX_gei.Add(mx_ji, id)
                        End If
                    ' Any other ID only clears mx_ji's formula and result, and nothing is added to
                    ' either collection for it.
                    Case Else
                        mx_ji.formula = ""
                        mx_ji.result = 0
                End Select

            End If
        Next
        ' Both collections are local, so without isQDDERule the results built above are not passed
        ' anywhere from this method.
        If PubModule.isQDDERule Then
            GetItemResult(colMX_ji, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colMX_gei, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colMX_ji, colMX_gei)
            GetEnterpriseResult(colMX_gei)
        End If


    End Sub

    ''' <summary>
    ''' Adds to the ByRef length totals rather than resetting them, so callers must set them first.
    ''' The height band runs from lineDecoDownHeight up by GetZQTJXHeight; for example, bottom 0 and
    ''' height 300 give a band from 0 to 300. Crossing walls are handled inline here, while the
    ''' other three groups go through GetCrossLength.
    ''' </summary>
    Private Sub GetDLZMTJXDeduction(dlzm As Element, colCrossTwall As Collection, colCrossFL As Collection, colCrossLB As Collection, colCrossQwall As Collection,
                                    ByRef twallLen As Double, ByRef flLen As Double, ByRef lbLen As Double, ByRef qwallLen As Double, ByRef col3DCheckId As Collection)
        Dim Height As Double = GetZQTJXHeight(curEle)
        Dim uBound As Double = lineDecoDownHeight + Height
        Dim DBound As Double = lineDecoDownHeight
        Dim fl_geoZMZQ As CadLib.GraphicsBlock = CurGraphy
        Dim overRes() As CadLib.GraphicsBlock = Nothing
        Dim dqdiu_Bottom As Double = 0
        Dim dqdiu_Upper As Double = 0
        Dim geoSgl As CadLib.GraphicsBlock = Nothing
        Dim overRes1() As CadLib.GraphicsBlock = Nothing
        If colCrossTwall IsNot Nothing AndAlso colCrossTwall.Count > 0 Then
            For Each pe As Element In colCrossTwall
                Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, pe, dqdiu_Bottom, dqdiu_Upper)
                ' CInt rounds to the nearest whole number, with halves going to the even
                ' neighbour, so fractional elevations lose their fraction before the overlap test;
                ' 2400.6 becomes 2401.
                Dim min1 As Integer = CInt(uBound)
                Dim max1 As Integer = CInt(DBound)
                Dim min2 As Integer = CInt(dqdiu_Bottom)
                Dim max2 As Integer = CInt(dqdiu_Upper)
                Dim isCross As Integer = 0
                ' Elements whose elevations are not accepted by IsCross are skipped, as are walls
                ' with no outline or no overlap with this element's outline.
                If (BaseGraphy.IsCross(min1, max1, min2, max2, isCross)) Then
                    geoSgl = BaseGraphy.GetWallGraphy(pe)
                    If geoSgl Is Nothing Then Continue For
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, fl_geoZMZQ, geoSgl, overRes1)
                    If overRes1 Is Nothing Then Continue For
                    For Each geo As CadLib.GraphicsBlock In overRes1
                        ' Each overlap piece adds its length to the wall total and is appended to
                        ' overRes.
                        twallLen += geo.CalcLen
                        If overRes Is Nothing Then
                            ' The first piece creates a one-slot array. Each later piece grows it
                            ' by one while keeping the earlier pieces, so the new piece always
                            ' lands in the last slot.
                            ReDim overRes(0)
                        Else
                            ReDim Preserve overRes(overRes.Length)
                        End If
                        overRes(overRes.Length - 1) = geo
                    Next
                End If
            Next
        End If
        If colCrossLB IsNot Nothing AndAlso colCrossLB.Count > 0 Then
            ' overRes, holding the wall overlap pieces collected so far, is passed on to each of
            ' the three GetCrossLength calls in this order, together with the same band and
            ' outline.
            Call GetCrossLength(uBound, DBound, fl_geoZMZQ, colCrossLB, overRes, lbLen, col3DCheckId)
        End If
        If colCrossFL IsNot Nothing AndAlso colCrossFL.Count > 0 Then
            Call GetCrossLength(uBound, DBound, fl_geoZMZQ, colCrossFL, overRes, flLen, col3DCheckId)
        End If
        If colCrossQwall IsNot Nothing AndAlso colCrossQwall.Count > 0 Then
            Call GetCrossLength(uBound, DBound, fl_geoZMZQ, colCrossQwall, overRes, qwallLen, col3DCheckId)
        End If
    End Sub
End Class
