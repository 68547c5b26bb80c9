' Supports quantity calculation for step elements in a Revit model. GetAllStepInterElems sorts the
' elements that intersect a step into class-level collections by component class name.
' GetStepIntersectVolume measures how much of a step solid is overlapped by given pole and ramp
' collections, and reports any errors found. GetXsPly parses the current element's "踢脚线高度" text
' into name-to-height pairs and derives an unfolded value for each configured name. That value is
' written onto the result objects, and copies of them are added to the output collections.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib

Partial Public Class StepClass
    Inherits BaseGraphy
#Region ""

#End Region

#Region "计算踢脚线展 815"


    ''' <summary>'计算踢脚线展
    ''' </summary>
    ''' <param name="calcResult"></param>
    ''' <param name="calcItemResult"></param>
    ''' <param name="colQDValue"></param>
    ''' <param name="colItemValue"></param>
    ''' <param name="characteristic"></param>
    ''' <remarks></remarks>
    Protected Sub GetXsPly(ByVal countItem As String, ByRef calcResult As CalcResult, ByRef calcItemResult As CalcResult, ByRef colQDValue As Collection, ByRef colItemValue As Collection, ByVal characteristic As String)

        '获得槛窗高度，窗台高度，窗台厚度分段值
        Dim colA As Collection = Nothing
        Dim colAY As Collection = Nothing
        ' The loops below read each collection as alternating entries: an odd index holds a name
        ' and the next index holds the key for the stored result. The collections for the other
        ' two item names are indexed in parallel.
        GetItemAddValue(MemoryProperDataClass.CurType, countItem, "槛窗高度", colA, colAY)

        Dim colB As Collection = Nothing
        Dim colBY As Collection = Nothing
        GetItemAddValue(MemoryProperDataClass.CurType, countItem, "窗台高度", colB, colBY)

        Dim colC As Collection = Nothing
        Dim colCY As Collection = Nothing
        GetItemAddValue(MemoryProperDataClass.CurType, countItem, "窗台厚度", colC, colCY)


        ' Every parameter on curEle with this name is tried in turn until one yields text.
        Dim lstStepProp As List(Of Parameter) = curEle.GetParameters("踢脚线高度") '明细踢脚线 

        If lstStepProp IsNot Nothing AndAlso lstStepProp.Count <> 0 Then

            Dim strProper As String = Nothing
            For Each itemProp As Parameter In lstStepProp
                Try
                    ' StorageType.None leaves strProper as it was, and other types give "0". An
                    ' exception while reading is ignored, so the next parameter is tried.
                    Select Case itemProp.StorageType
                        Case StorageType.Integer
                            strProper = itemProp.AsInteger
                        Case StorageType.String
                            strProper = itemProp.AsString
                        Case StorageType.Double
                            strProper = itemProp.AsValueString
                        Case StorageType.None
                        Case Else
                            strProper = 0
                    End Select
                Catch ex As Exception
                End Try
                ' In VB, Nothing compares equal to "", so the loop continues until a parameter
                ' gives non-empty text.
                If strProper <> "" Then Exit For
            Next
            If strProper Is Nothing OrElse strProper = "" Then Return

            Dim xsDic As New Dictionary(Of String, Double)
            ' The text holds one entry per carriage-return line in the form name-height. For
            ' example, "X-150mm" gives the name "X" and the height GetValue("150").
            Dim arrProper As String() = strProper.Split(vbCr)
            For Each itemProper As String In arrProper
                Dim itemText As String() = itemProper.Split("-")
                ' A line without a hyphen splits into itself alone, so it is skipped.
                If itemText(0) = itemProper Then Continue For
                Dim hight = GetValue(itemText(1).Replace("mm", "").Replace("(", ""))
                Dim name = itemText(0).Replace("mm", "").Replace("(", "")
                ' A repeated name keeps the last height given.
                xsDic(name) = hight
            Next

            Dim col As New Collection
            If colA.Count <> 0 Then
                For a = 1 To colA.Count Step 2
                    If xsDic.ContainsKey(colA(a)) Then
                        ' Worked example: a height of 150, with 100 and 10 from the parallel
                        ' collections, gives (150 - 100) / 10 = 5. The remark becomes 展开：5（mm）,
                        ' and the characteristic gets 5 wrapped in curly quotes.
                        Dim value = ((xsDic(colA(a)) - CDbl(colB(a))) / CDbl(colC(a))).ToString
                        ' The text is compared numerically with 0, so a zero result adds no entry.
                        If value = 0 Then Continue For
                        calcResult.remark = "展开：" & value & "（mm）"
                        calcResult.characteristic = characteristic & "---{计算面积" & ChrW(&H201C) & value & ChrW(&H201D) & "(mm)}"
                        ' calcResult is reused across iterations, so each entry is added through
                        ' Copy. Collection.Add raises an error if the key at a + 1 is already
                        ' present.
                        colItemValue.Add(calcResult.Copy, colA(a + 1), Nothing, Nothing)
                    End If
                Next
            End If
            ' The same calculation runs over the second collection set, writing through
            ' calcItemResult into colQDValue.
            If colAY.Count <> 0 Then
                For b = 1 To colAY.Count Step 2
                    If xsDic.ContainsKey(colAY(b)) Then
                        Dim value = ((xsDic(colAY(b)) - CDbl(colBY(b))) / CDbl(colCY(b))).ToString
                        If value = 0 Then Continue For
                        calcItemResult.remark = "展开：" & value & "（mm）"
                        calcItemResult.characteristic = characteristic & "---{计算面积" & ChrW(&H201C) & value & ChrW(&H201D) & "(mm)}"
                        colQDValue.Add(calcItemResult.Copy, colAY(b + 1), Nothing, Nothing)
                    End If
                Next
            End If
        End If
    End Sub
#End Region

#Region "计算体积Volume 804 "
    ''' <summary>计算构造柱中加构造柱体积
    ''' </summary>
    ''' <param name="curEle">构造柱</param>
    ''' <param name="curSolid"></param>
    ''' <param name="poleVol"></param>
    ''' <param name="rampway"></param>
    ''' <remarks></remarks>
    Private Sub GetStepIntersectVolume(ByVal curEle As Element, ByVal curSolid As Solid, colInterPole As Collection, colInterRampway As Collection, ByRef poleVol As Double, ByRef rampway As Double, CalcItem As String, ByRef col3DCheckId As Collection)

        ' Nothing is computed unless a solid exists and at least one collection has members.
        ' Otherwise poleVol and rampway keep the caller's values.
        If (colInterPole IsNot Nothing AndAlso colInterPole.Count <> 0) OrElse (colInterRampway IsNot Nothing AndAlso colInterRampway.Count <> 0) Then
            If curSolid IsNot Nothing Then
                Dim tempResult As New Collection
                ' Both calls share tempResult, so AddErrorInfo reports pole and ramp intersection
                ' problems together for this element under CalcItem.
                poleVol = GetIntersectVolume(colInterPole, curSolid, tempResult, col3DCheckId, False)
                rampway = GetIntersectVolume(colInterRampway, curSolid, tempResult, col3DCheckId, False)
                AddErrorInfo(curEle, tempResult, CalcItem)
            End If
        End If
    End Sub
#End Region


#Region "确定构造柱包含哪些图元"

    Private Sub GetAllStepInterElems(doc As Document, steps As Element)
        Dim curIntElem As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, steps, False, False, False)
        ' When no candidates come back, all the collections are left untouched.
        If curIntElem Is Nothing Then Return

        For Each item In curIntElem
            ' The step itself can be among the candidates, so it is skipped by id.
            If item.Id.IntegerValue = steps.Id.IntegerValue Then
                Continue For
            End If
            ' Names must match exactly. "F构造柱", "E台阶" and "E坡道" go to their own collection and
            ' also to colPole. "Q剪力墙" and "T砖墙" go to their own collection and also to colWall.
            ' "P坡道" goes only to colRampway, and any other class is dropped. The collections are
            ' appended to here, never cleared.
            Select Case MemoryProperDataClass.GetComponentClassName(item, item.Document)
                Case "F构造柱"
                    colKPole.Add(item)
                    colPole.Add(item)
                Case "E台阶"
                    colGPole.Add(item)
                    colPole.Add(item)
                Case "E坡道"
                    colQPole.Add(item)
                    colPole.Add(item)
                Case "Q剪力墙"
                    colQWall.Add(item)
                    colWall.Add(item)
                Case "T砖墙"
                    colTWall.Add(item)
                    colWall.Add(item)
                Case "P坡道"
                    colRampway.Add(item)
            End Select

        Next

    End Sub
#End Region

End Class
