' Builds range-band remark text from semicolon-separated threshold lists stored in calculation
' conditions, and provides Revit helpers for walls, intersecting elements and elevation bands. The
' remark routine reads one threshold list from each of two condition collections. It finds the
' band that contains a rounded distance and appends that band to the matching ByRef remark string.
' The wall helpers read a wall's inserts, its computed area and volume converted to metric units,
' and a solid count; IsRectangularWall uses IsEditProfileWall for that count.
' OrderLineGraphysByElevation cuts level-line graphics into bands between their distinct heights,
' with the highest band first.
Option Explicit On
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure

Imports CptLib

Imports CommonLib
Imports CommonLib.Cmn_Func

Imports RevitLib

Partial Public Class BaseGraphy

#Region "大偏气程气流说明"

    ''' <summary>
    ''' 获取大偏斜气流说明
    ''' </summary>
    ''' <param name="key1">水平上限构件参数key</param>
    ''' <param name="key2">水平下限构件参数key</param>
    ''' <param name="ang">实际偏移距离值</param>
    ''' <param name="remark">气流说明</param>
    Public Sub GetBigBiasInstanceRemark(ByVal key1 As String, ByVal key2 As String, ByVal colCalcCondition As Collection, ByVal colCalcConditionQD As Collection, ByVal ang As Double, ByRef remark As String, ByRef remarkQD As String)
        ' With no main conditions the sub exits before anything is appended, so remarkQD is also
        ' left unchanged even when colCalcConditionQD has data.
        If colCalcCondition Is Nothing OrElse colCalcCondition.Count = 0 Then
            Return
        End If

        If ang <= 0 Then
            Return
        End If

        ' Rounding happens before any comparison, so for example 2.345 becomes 2.35 and is then
        ' tested against the thresholds.
        ang = Math.Round(ang, 2, MidpointRounding.AwayFromZero)
        Dim strvalue As String = String.Empty
        Dim ss As String() = Nothing
        Dim strvalueQD As String = String.Empty
        Dim ssQD As String() = Nothing

        ' key1 wins whenever it is non-empty, and key2 is read only when key1 is an empty string.
        ' The chosen key is looked up in both collections, so colCalcConditionQD must not be
        ' Nothing at this point.
        If key1 <> "" Then
            If colCalcCondition.Contains(key1) Then
                If DirectCast(colCalcCondition(key1), CalcCondition).value.Length > 0 Then
                    strvalue = DirectCast(colCalcCondition(key1), CalcCondition).value
                    If strvalue.Length > 0 Then
                        ' A full-width semicolon is used as the separator if one is present,
                        ' otherwise the ASCII one. Entries are parsed with CDbl later, so they
                        ' must be numeric and ascending, for example "2;5;10".
                        If strvalue.Contains("；") Then
                            ss = strvalue.Split("；")
                        Else
                            ss = strvalue.Split(";")
                        End If
                    Else
                        Return
                    End If
                End If
            End If

            If colCalcConditionQD.Contains(key1) Then
                If DirectCast(colCalcConditionQD(key1), CalcCondition).value.Length > 0 Then
                    strvalueQD = DirectCast(colCalcConditionQD(key1), CalcCondition).value
                    If strvalueQD.Length > 0 Then
                        If strvalueQD.Contains("；") Then
                            ssQD = strvalueQD.Split("；")
                        Else
                            ssQD = strvalueQD.Split(";")
                        End If
                    Else
                        Return
                    End If
                End If
            End If
        ElseIf key2 <> "" Then
            If colCalcCondition.Contains(key2) Then
                If DirectCast(colCalcCondition(key2), CalcCondition).value.Length > 0 Then
                    strvalue = DirectCast(colCalcCondition(key2), CalcCondition).value
                    If strvalue.Length > 0 Then
                        If strvalue.Contains("；") Then
                            ss = strvalue.Split("；")
                        Else
                            ss = strvalue.Split(";")
                        End If
                    Else
                        Return
                    End If
                End If
            End If

            If colCalcConditionQD.Contains(key2) Then
                If DirectCast(colCalcConditionQD(key2), CalcCondition).value.Length > 0 Then
                    strvalueQD = DirectCast(colCalcConditionQD(key2), CalcCondition).value
                    If strvalueQD.Length > 0 Then
                        If strvalueQD.Contains("；") Then
                            ssQD = strvalueQD.Split("；")
                        Else
                            ssQD = strvalueQD.Split(";")
                        End If
                    Else
                        Return
                    End If
                End If
            End If
        End If

        '气流组织说明
        If Not ss Is Nothing AndAlso ss.Length > 0 AndAlso ang > CDbl(ss(ss.GetLowerBound(0))) Then

            ' This block runs only when ang exceeds the first threshold. A single threshold gives
            ' "greater than" text, two thresholds give one band, and more thresholds are scanned
            ' pairwise.
            If ss.Length = 1 Then
                If ang > CDbl(ss(0)) Then
                    remark &= "大于" & ss(0) & "米；"
                End If
            ElseIf ss.Length = 2 Then
                If ang > CDbl(ss(0)) AndAlso ang <= CDbl(ss(1)) Then
                    ' CInt rounds to even. The rounded integer is shown only when rounding went
                    ' up, and otherwise the original text is kept. With "2.6;5" and ang 3,
                    ' CInt(2.6)=3 > 2.6, so the output is "3～5米；". "2.4" and "2.5" are printed as
                    ' written.
                    If CInt(ss(0)) > CDbl(ss(0)) Then
                        If CInt(ss(1)) > CDbl(ss(1)) Then
                            remark &= CInt(ss(0)) & "～" & CInt(ss(1)) & "米；"
                        Else
                            remark &= CInt(ss(0)) & "～" & ss(1) & "米；"
                        End If
                    Else
                        If CInt(ss(1)) > CDbl(ss(1)) Then
                            remark &= ss(0) & "～" & CInt(ss(1)) & "米；"
                        Else
                            remark &= ss(0) & "～" & ss(1) & "米；"
                        End If
                    End If
                ElseIf ang > CDbl(ss(ss.GetUpperBound(0))) Then
                    remark &= "大于" & ss(ss.GetUpperBound(0)) & "米；"
                End If
            Else
                ' m always equals i+1, so each pass tests the half-open band (ss(i), ss(i+1)].
                ' With "2;5;10" and ang 6, i=0 fails (6 > 5) and i=1 matches, appending "5～10米；".
                Dim isFind As Boolean = False
                Dim m As Integer = 0
                For i As Integer = 0 To ss.Length - 2
                    m += 1
                    If ang > CDbl(ss(i)) AndAlso ang <= CDbl(ss(m)) Then
                        If CInt(ss(i)) > CDbl(ss(i)) Then
                            If CInt(ss(m)) > CDbl(ss(m)) Then
                                remark &= CInt(ss(i)) & "～" & CInt(ss(m)) & "米；"
                            Else
                                remark &= CInt(ss(i)) & "～" & ss(m) & "米；"
                            End If
                        Else
                            If CInt(ss(m)) > CDbl(ss(m)) Then
                                remark &= ss(i) & "～" & CInt(ss(m)) & "米；"
                            Else
                                remark &= ss(i) & "～" & ss(m) & "米；"
                            End If
                        End If
                        isFind = True
                        Exit For
                    End If

                    If isFind Then
                        Exit For
                    End If
                Next

                ' The "greater than" fallback only runs when no band matched, whatever text
                ' the caller passed in.
                If Not isFind Then
                    If ang > CDbl(ss(ss.GetUpperBound(0))) Then
                        remark &= "大于" & ss(ss.GetUpperBound(0)) & "米；"
                    End If
                End If
            End If

        End If

        ' The QD list is evaluated on its own. Whether a main remark was appended has no effect
        ' here.
        If Not ssQD Is Nothing AndAlso ssQD.Length > 0 Then

            ' Distances at or below the first QD threshold add nothing to remarkQD. This is the
            ' last block, so the return skips nothing else.
            If ang <= CDbl(ssQD(ssQD.GetLowerBound(0))) Then
                Return
            End If

            ' Each Return below ends the sub right after its single append, so at most one QD band
            ' is written.
            If ssQD.Length = 1 Then
                If ang > CDbl(ssQD(0)) Then
                    remarkQD &= "大于" & ssQD(0) & "米；"
                    Return
                End If
            ElseIf ssQD.Length = 2 Then
                If ang > CDbl(ssQD(0)) AndAlso ang <= CDbl(ssQD(1)) Then
                    If CInt(ssQD(0)) > CDbl(ssQD(0)) Then
                        If CInt(ssQD(1)) > CDbl(ssQD(1)) Then
                            remarkQD &= CInt(ssQD(0)) & "～" & CInt(ssQD(1)) & "米；"
                            Return
                        Else
                            remarkQD &= CInt(ssQD(0)) & "～" & ssQD(1) & "米；"
                            Return
                        End If
                    Else
                        If CInt(ssQD(1)) > CDbl(ssQD(1)) Then
                            remarkQD &= ssQD(0) & "～" & CInt(ssQD(1)) & "米；"
                            Return
                        Else
                            remarkQD &= ssQD(0) & "～" & ssQD(1) & "米；"
                            Return
                        End If
                    End If
                ElseIf ang > CDbl(ssQD(ssQD.GetUpperBound(0))) Then
                    remarkQD &= "大于" & ssQD(ssQD.GetUpperBound(0)) & "米；"
                    Return
                End If
            Else
                ' This uses the same pairwise scan as the main list. The first band with ssQD(i) <
                ' ang <= ssQD(i+1) wins, otherwise the "greater than last" text is used.
                Dim isFind As Boolean = False
                Dim m As Integer = 0
                For i As Integer = 0 To ssQD.Length - 2
                    m += 1
                    If ang > CDbl(ssQD(i)) AndAlso ang <= CDbl(ssQD(m)) Then
                        If CInt(ssQD(i)) > CDbl(ssQD(i)) Then
                            If CInt(ssQD(m)) > CDbl(ssQD(m)) Then
                                remarkQD &= CInt(ssQD(i)) & "～" & CInt(ssQD(m)) & "米；"
                            Else
                                remarkQD &= CInt(ssQD(i)) & "～" & ssQD(m) & "米；"
                            End If
                        Else
                            If CInt(ssQD(m)) > CDbl(ssQD(m)) Then
                                remarkQD &= ssQD(i) & "～" & CInt(ssQD(m)) & "米；"
                            Else
                                remarkQD &= ssQD(i) & "～" & ssQD(m) & "米；"
                            End If
                        End If
                        isFind = True
                        Exit For
                    End If

                    If isFind Then
                        Exit For
                    End If
                Next

                If Not isFind Then
                    If ang > CDbl(ssQD(ssQD.GetUpperBound(0))) Then
                        remarkQD &= "大于" & ssQD(ssQD.GetUpperBound(0)) & "米；"
                        Return
                    End If
                End If
            End If
        End If

    End Sub

#End Region

#Region "是否常规墙"

    ''' <summary>
    ''' 是否常规墙
    ''' </summary>
    Public Function IsRegularWall(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element, ByRef sideArea As Double) As Boolean
        ' Always returns True without reading its arguments, and sideArea is not assigned.
        Return True

    End Function

#End Region

#Region "获取墙中的门窗"
    ''' <summary>
    ''' 获取墙中的门窗
    ''' </summary>
    Public Function GetDoorWindowInWall(ByVal elem As Element) As IList(Of ElementId)
        ' Non-wall elements yield Nothing, so callers must check for it before iterating. For
        ' walls the flags request rectangular openings, shadows and embedded walls, but not shared
        ' embedded inserts. The result therefore holds more than doors and windows.
        If TypeOf elem Is Wall = True Then
            Dim wall = TryCast(elem, HostObject)
            Dim fRet As IList(Of ElementId) = wall.FindInserts(True, True, True, False)
            Return fRet
        End If
        Return Nothing
    End Function
#End Region

    '检查是否是编辑过轮廓的
    Private Function IsEditProfileWall(ByVal elem As Element) As Boolean
        ' Non-visible objects are included so that hidden solids also count toward the threshold
        ' below.
        Dim opts As New Options()
        opts.ComputeReferences = True
        opts.IncludeNonVisibleObjects = True
        Dim ge As GeometryElement = elem.get_Geometry(opts)
        Dim lstgeoObj = New List(Of GeometryObject)()
        ' Only top-level Solid objects are counted. Solids nested inside a GeometryInstance are
        ' not reached by this loop.
        For Each geoObj As Autodesk.Revit.DB.GeometryObject In ge
            If TypeOf geoObj Is Solid Then
                lstgeoObj.Add(geoObj)
            End If
        Next

        ' A wall whose geometry holds more than five solids is treated as having an edited
        ' profile.
        If ge IsNot Nothing AndAlso lstgeoObj.Count > 5 Then
            Return True
        Else
            Return False
        End If

    End Function

#Region "是否常规墙"

    ''' <summary>
    ''' 是否常规墙
    ''' </summary>
    Public Function IsRectangularWall(ByVal doc As Document, ByVal elem As Element, ByRef sideArea As Double, ByRef vol As Double) As Boolean
        If TypeOf elem Is Wall = True Then
            ' Revit's computed area and volume come in square and cubic feet. Multiplying by
            ' 0.3048 squared or cubed gives square or cubic metres, so 100 sq ft becomes 9.290304
            ' m².
            sideArea = elem.Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble * 0.3048 * 0.3048
            vol = elem.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
        Else
            Return False
        End If
        ' sideArea and vol are already filled at this point, so callers receive them even when the
        ' wall is rejected for an edited profile.
        Dim flag As Boolean = IsEditProfileWall(elem)
        If flag = True Then '编辑过轮廓的墙体
            Return False
        Else
            Return True
        End If
    End Function

#End Region


    '获取所有关联元素（有方向）
    Public Shared Function GetAllLinkElement(ByVal doc As Document, ByVal classtype As Type, ByVal category As BuiltInCategory, ByVal element As Element, ByRef IList As IList(Of Element), Optional ByVal classname As String = "") As List(Of Element)
        ' The collector keeps elements of the given class and category whose geometry intersects
        ' the element. The final filter is not inverted.
        Dim fCollector As New FilteredElementCollector(doc)
        Dim elementItemsFilter = New ElementIntersectsElementFilter(element, False)
        fCollector.OfClass(classtype).OfCategory(category).WherePasses(elementItemsFilter)
        Dim lst As New List(Of ElementId)
        lst.Add(element.Id)
        ' The ByRef IList receives only the intersecting elements, with the source element
        ' excluded by id.
        IList = fCollector.Excluding(lst).ToElements
        ' The joined elements come first and the intersecting ones are appended after them. The
        ' two lists are concatenated as they are.
        Dim listAll = GetCurrJoinedElement(doc, element, classtype, category)
        listAll.AddRange(IList)
        Return listAll
    End Function

#Region "按标高进行排序直线"
    Public Function OrderLineGraphysByElevation(ByVal colLevelGraphy As Collection) As Collection
        ' A Nothing input returns Nothing, while an empty collection returns an empty collection
        ' because levels stays Nothing.
        If colLevelGraphy Is Nothing Then
            Return Nothing
        End If

        Dim col As New Collection()
        Dim levels As Double() = Nothing
        For Each o As Object In colLevelGraphy
            Dim jobj As LevelLineGraphy = DirectCast(o, LevelLineGraphy)
            ' The first item seeds both of its heights without comparing them, so equal up and
            ' down heights enter twice here.
            If levels Is Nothing Then
                ReDim levels(1)
                levels(0) = jobj.upheight
                levels(1) = jobj.downheight
            Else
                Dim find1 As Boolean = False  '标记
                Dim find2 As Boolean = False  '标记

                For Each level As Double In levels
                    If level = jobj.upheight Then
                        find1 = True
                    End If
                    If level = jobj.downheight Then
                        find2 = True
                    End If
                Next

                If Not find1 Then
                    ' Each new height grows the array by one slot and writes into the last index.
                    ReDim Preserve levels(levels.Length)
                    levels(levels.Length - 1) = jobj.upheight
                End If

                If Not find2 Then
                    ReDim Preserve levels(levels.Length)
                    levels(levels.Length - 1) = jobj.downheight
                End If

            End If
        Next

        ' This second pass removes repeated heights, such as the doubled seed above. Without it,
        ' the bands built later could include zero-height bands.
        Dim newG As New System.Collections.ArrayList
        Dim ss As Double() = Nothing
        If Not levels Is Nothing Then
            For i As Integer = 0 To levels.Length - 1
                If Not newG.Contains(levels(i)) Then
                    newG.Add(levels(i))
                    If ss Is Nothing Then
                        ReDim Preserve ss(0)
                    Else
                        ReDim Preserve ss(ss.Length)
                    End If
                    ss(ss.Length - 1) = levels(i)
                End If
            Next
        End If
        levels = ss

        If Not levels Is Nothing Then
            ' An exchange sort swaps whenever a later value is larger, leaving the heights in
            ' descending order.
            For i As Integer = 0 To levels.Length - 2
                Dim a As Integer = i + 1
                For j As Integer = a To levels.Length - 1
                    Dim tmp As Double = 0.0
                    If levels(i) < levels(j) Then
                        tmp = levels(i)
                        levels(i) = levels(j)
                        levels(j) = tmp
                    End If
                Next
            Next
        End If

        Dim col1 As New Collection()
        If Not levels Is Nothing Then
            Dim preUpHeight As Double = 0.0
            Dim preDownHeight As Double = 0.0
            Dim pre As Integer = 0
            ' Consecutive sorted heights form the bands. Items (10,6) and (8,0) give the heights
            ' 10,8,6,0 and the bands (10,8), (8,6) and (6,0).
            For i As Integer = 0 To levels.Length - 2
                pre = i + 1
                preUpHeight = levels(i)
                preDownHeight = levels(pre)
                Dim col_temp As New Collection()
                For Each o As Object In colLevelGraphy
                    Dim jobj As LevelLineGraphy = DirectCast(o, LevelLineGraphy)

                    ' All four heights are rounded with CInt before IsCross is called. Each copy
                    ' takes the band's bounds but keeps the original item's lineGraphy and elem
                    ' references.
                    If IsCross(CInt(preUpHeight), CInt(preDownHeight), CInt(jobj.upheight), CInt(jobj.downheight), 0) Then
                        Dim newGra As New LevelLineGraphy
                        newGra.upheight = preUpHeight
                        newGra.downheight = preDownHeight
                        newGra.lineGraphy = jobj.lineGraphy
                        newGra.elem = jobj.elem

                        col_temp.Add(newGra)
                    End If
                Next
                ' Every band adds its collection, even an empty one, so the result has exactly one
                ' entry per band, ordered from the top band down.
                col.Add(col_temp)
            Next
        End If
        Return col
    End Function
#End Region
End Class
