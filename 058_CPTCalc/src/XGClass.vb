' Computes quantity results for the current Revit element in a CPT calculation. Calc sets position
' values and then runs CalcXG, which builds one shared characteristic text, measures the element's
' solids, and walks the current type's count items in the order fixed by OrderCountItem. Each item
' yields a CalcResult that is stored in two keyed collections, and these go to the base-class
' result methods only when PubModule.isQDDERule is set. GetUnionSolid merges solids into one
' volume in cubic millimetres, and GetXsPly multiplies a result by each configured correction
' factor. Revit gives lengths and areas in feet, and they are scaled to metres here.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports RevitLib
Imports CptLib
Imports BaseControlLib

Public Class XGClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 941

    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcXG()
    End Sub


    Private Sub CalcXG()
        Dim index = -1
        Dim lookupIndex = -1
        Dim name = String.Empty
        Dim shapeType = ""
        GetTQD(curEle, "", index, lookupIndex, name, shapeType)
        Dim calcName = IsMs(name)
        Dim colCountItem = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colValueCD As New Collection()
        Dim colItemValue As New Collection()
        Dim elementClass = MemoryProperDataClass.CurType
        Dim perCorrect = String.Empty
        Dim characteristic = ""
        ' The characteristic text gathers the element's features, the type's CPT名称 property and
        ' its annotations, and this same string is put on every item result below.
        AddCharacteristic(curEle, characteristic)
        Dim dbName = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), "CPT名称", PubModule.m_doc)
        AddCharacteristic("CPT名称", dbName, characteristic)
        AddAnnotation(curEle, characteristic)
        ' The reordering must happen before the loop. 函道组长 reads xgValue, and only the 剪力墙体长
        ' branch sets it, so that item has to be handled first.
        OrderCountItem(colCountItem)
        ' Fine detail is tried first, and Medium is used only when Fine yields Nothing. The union
        ' of these solids supplies the face areas for the surface item.
        Dim solids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then solids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Medium)
        Dim solidtemp As Solid = Intersect.GetUnionSolid(solids)
        Dim SurArea As Double = 0
        If Not solidtemp Is Nothing Then
            For Each solidFace As Face In solidtemp.Faces
                ' Revit face areas are in square feet, and multiplying by 0.3048 twice gives
                ' square metres, so 10 ft² becomes about 0.929 m².
                SurArea += (solidFace.Area * 0.3048 * 0.3048)
            Next
        End If
        ' xgValue is declared outside the loop, so its value carries over from one item to the
        ' next.
        Dim xgValue As Double = 0
        For Each item As String In colCountItem
            Dim itemResult As New CalcResult() With {
                .characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, item)}
            Dim calcITemResult As New CalcResult With {
                    .characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, item)}
            Dim colfail As New Collection
            Select Case item
                Case "剪力墙体长"
                    ' An element with a location curve takes that curve's length. Otherwise the
                    ' length comes from the solid: the summed mid-lines when the element name
                    ' contains 剪力墙, or else the vertical extent.
                    If Not curEle.Location Is Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
                        xgValue = CType(curEle.Location, LocationCurve).Curve.Length * 0.3048 'ft>m
                    Else
                        If curEle.Name.Contains("剪力墙") Then
                            Dim newSolid As Solid = Nothing
                            newSolid = Intersect.GetUnionSolid(solids)
                            Dim solidTemp2 = newSolid
                            Dim tempLine As New List(Of Curve)
                            Dim listCurve = GetMidLine2(solidTemp2, tempLine)
                            For Each item2 In listCurve
                                xgValue += item2.Length * 0.3048
                            Next
                        Else
                            Dim mSolid As Solid = Nothing
                            mSolid = Intersect.GetUnionSolid(solids)
                            If mSolid Is Nothing Then
                                solids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Medium)
                                mSolid = Intersect.GetUnionSolid(solids)
                                ' If neither detail level gives a union solid, the item is skipped
                                ' and adds no result.
                                If mSolid Is Nothing Then Continue For
                            End If
                            ' Bounding-box corners are in the box's own coordinates, so the
                            ' transform origin's Z is added to both. The height is their
                            ' difference, so 10 ft gives 3.048 m.
                            Dim dMaxZ = mSolid.GetBoundingBox().Max.Z + mSolid.GetBoundingBox().Transform.Origin.Z
                            Dim dMinZ = mSolid.GetBoundingBox().Min.Z + mSolid.GetBoundingBox().Transform.Origin.Z
                            xgValue = (dMaxZ - dMinZ) * 0.3048 'ft>m
                        End If
                    End If
                    itemResult.formula = CTDbl(xgValue)
                    itemResult.result = xgValue
                    GetDedectionsCheckContent(curEle, colfail, MemoryProperDataClass.CurType, item, itemResult)
                    ' Both collections key results by item name. Collection.Add throws on a
                    ' repeated key, and OrderCountItem prevents that by dropping duplicate items.
                    colValueCD.Add(itemResult, item)
                    colItemValue.Add(itemResult, item)
                Case "现浇柱表面积"
                    itemResult.formula = "表面积m2=" + CTDbl(SurArea)
                    itemResult.result = SurArea
                    colValueCD.Add(itemResult, item)
                    colItemValue.Add(itemResult, item)
                Case "函道组长"
                    Dim xdjl = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), "箱体内径长", PubModule.m_doc)
                    ' When 箱体内径长 is missing or not numeric, the factor stays 1 and the result
                    ' equals xgValue. With xgValue 5.2 and a property of 0.8, the result is 4.16.
                    Dim xdjvale As Double = 1
                    If IsNumeric(xdjl) Then xdjvale = CDbl(xdjl)
                    itemResult.formula = "体积m3=" + CTDbl(xgValue) + "*箱体内径长(米)" + "=" + xdjvale.ToString
                    itemResult.result = xgValue * xdjvale
                    colValueCD.Add(itemResult, item)
                    colItemValue.Add(itemResult, item)
                Case "现浇板体积"
                    If solids Is Nothing Then solids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Medium)
                    Dim xgbtj = GetUnionSolid(solids)
                    ' GetUnionSolid returns Nothing for empty input, which reads as 0 for a
                    ' Double, so an element without solids produces no volume result.
                    If xgbtj = 0 Then Continue For
                    ' GetUnionSolid gives cubic millimetres, and dividing by 1000 three times
                    ' gives cubic metres, so one cubic foot (28,316,846.6 mm³) becomes about
                    ' 0.0283 m³.
                    itemResult.formula = CTDbl(xgbtj / 1000 / 1000 / 1000)
                    itemResult.result = xgbtj / 1000 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, colfail, MemoryProperDataClass.CurType, item, itemResult)
                    colValueCD.Add(itemResult, item)
                    colItemValue.Add(itemResult, item)
                Case "现浇柱体积"
                    Dim colXS As New Collection
                    Dim colITemXS As New Collection
                    If solids Is Nothing Then solids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Medium)
                    Dim xgzes = GetUnionSolid(solids)
                    If xgzes = 0 Then Continue For
                    itemResult.formula = CTDbl(xgzes / 1000 / 1000 / 1000)
                    itemResult.result = xgzes / 1000 / 1000 / 1000
                    ' The same result is passed as both base results. The factor-scaled copies
                    ' land in colXS and colITemXS, and these whole collections, not the plain
                    ' result, are stored under the item name.
                    GetXsPly(item, itemResult, itemResult, colXS, colITemXS)
                    colValueCD.Add(colITemXS, item)
                    colItemValue.Add(colXS, item)
            End Select
        Next
        ' When the flag is off, the collected results are not passed on from this method.
        If PubModule.isQDDERule Then
            GetItemResult(colValueCD, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colItemValue, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colValueCD, colItemValue)
            GetEnterpriseResult(colItemValue)
        End If
    End Sub

    Protected Sub GetXsPly(countItem As String,
                       ByRef calcResult As CalcResult,
                       ByRef calcItemResult As CalcResult,
                       ByRef colQDValue As Collection,
                       ByRef colItemValue As Collection)
        Dim listXS As Collection = Nothing
        Dim listITEMXS As Collection = Nothing
        GetItemAddValue(
            MemoryProperDataClass.CurType,
            countItem,
            "修正系数",
            listITEMXS, listXS)
        ' Each list holds pairs, with a factor at odd position i and the key for its scaled copy
        ' at i + 1, hence the step of 2. Both lists are expected to be filled by GetItemAddValue.
        If listITEMXS.Count Then
            For i = 1 To listITEMXS.Count Step 2
                ' Each copy leaves the base result unchanged, so every factor scales the original
                ' value rather than the previous product.
                Dim calcResultTemp = calcResult.Copy
                calcResultTemp.formula += "*修正系数" + listITEMXS(i).ToString
                calcResultTemp.result *= listITEMXS(i)
                colItemValue.Add(calcResultTemp, listITEMXS(i + 1))
            Next
        End If
        If listXS.Count Then
            For i = 1 To listXS.Count Step 2
                Dim caclItemResultTemp = calcItemResult.Copy()
                caclItemResultTemp.formula += "*修正系数" + listXS(i).ToString
                caclItemResultTemp.result *= listXS(i)
                colQDValue.Add(caclItemResultTemp.Copy, listXS(i + 1))
            Next
        End If
    End Sub

    Public Sub OrderCountItem(ByRef countItem As Collection)
        ' Nothing or an empty collection is left as it is, and in that case the fixed items are
        ' not added.
        If (countItem Is Nothing) OrElse (countItem.Count = 0) Then Return
        Dim temp2 As New Collection()
        ' The two fixed items are always placed first, even when the type does not list them. The
        ' remaining items keep their order, duplicates are dropped, and the new collection
        ' replaces the caller's through ByRef.
        temp2.Add("剪力墙体长", "剪力墙体长")
        temp2.Add("现浇柱体积", "现浇柱体积")
        For Each item As String In countItem
            If Not temp2.Contains(item) Then temp2.Add(item, item)
        Next
        countItem = temp2
    End Sub

    ''' <summary>
    ''' 计算solid之和
    ''' </summary>
    ''' <param name="solids"></param>
    ''' <returns></returns>
    Public Shared Function GetUnionSolid(solids() As Solid) As Double
        ' Returning Nothing from a Double function yields 0, which callers treat as no volume.
        If solids Is Nothing OrElse solids.Length = 0 Then Return Nothing
        Dim xgbtj As Solid = solids(0) '新风柜暂且算一个
        Dim dValue As Double = 0
        If solids IsNot Nothing AndAlso solids.Length > 0 Then
            For i As Integer = 1 To solids.Length - 1
                Dim tempSolid As Solid = Nothing
                If TypeOf solids(i) Is Solid Then tempSolid = solids(i)
                If Not tempSolid Is Nothing Then
                    Try
                        ' Each further solid is unioned into the running solid. A union result of
                        ' 0.01 cubic feet or less is ignored, and the previous running solid is
                        ' kept.
                        Dim solidtemp As Solid = Intersect.GetUnionSolidNotTry(xgbtj, tempSolid)
                        If Not solidtemp Is Nothing Then
                            If solidtemp.Volume > 0.01 Then
                                xgbtj = solidtemp
                            End If
                        End If
                    Catch ex As System.Exception
                        ' When the union throws, this solid's volume is counted on its own, so its
                        ' overlap with the running solid is not removed.
                        dValue += tempSolid.Volume * 304.8 * 304.8 * 304.8 'ft转mm
                    End Try
                End If
            Next
        End If
        ' Cubic feet times 304.8 cubed gives cubic millimetres, so 1 ft³ becomes about
        ' 28,316,846.6 mm³.
        dValue += xgbtj.Volume * 304.8 * 304.8 * 304.8
        Return dValue
    End Function
End Class
