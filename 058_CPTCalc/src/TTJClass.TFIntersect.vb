' Partial TTJClass overrides the BasicClass hooks that decide which neighbouring components count
' as intersecting for deduction, and supplies the default deduction switches and count-item order.
' InitIntersectComponent must run first, because batch mode of GetIntersectTF reads colTf and
' GetIntersectDc reads colDc2 without creating them. GetIntersectTF, GetIntersectDc and
' GetIntersectZm share one filtering pattern: read each candidate's component-type parameter,
' require a host of an accepted type, then keep it if its elevations cross and its 3D-view
' bounding box crosses in plan. Results go into ByRef containers that are only created when the
' caller passes Nothing, so repeated calls add to the same containers.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Mechanical
Imports ProjectXmlAndImge
Imports RevitLib
Imports ElevationLib
Imports CadLib
Imports System.Collections.ObjectModel
Imports ComponentLib
Imports CptLib
Partial Public Class TTJClass
    Inherits BasicClass

    Public Overrides Sub InitIntersectComponent()
        ' Resets 24 shared candidate collections; any elements gathered by an earlier run are
        ' dropped here, and GetIntersectDc would fail on colDc2.Count if this had not run.
        colDLJC = New Collection
        colTXJC = New Collection
        colTXJC1 = New Collection
        colTXJC2 = New Collection
        colMtj = New Collection
        colSlabEdge = New Collection
        colJKKW = New Collection
        colZM1 = New Collection
        colZM2 = New Collection
        colPole = New Collection
        colQZ = New Collection
        colKJZ = New Collection
        colGirder = New Collection
        colLL = New Collection
        colTQ = New Collection
        colXJB = New Collection
        colTf = New Collection
        colDc1 = New Collection
        colDc2 = New Collection
        colJSJ = New Collection
        colHJD = New Collection
        colJCL = New Collection
        colZD = New Collection
        colZJ = New Collection
    End Sub

    ''' <summary>
    ''' Sorts candidate elements around tfElem into the per-type lists of tfInterCat; nothing is
    ''' written when tfElem is Nothing or no candidates are found.
    ''' </summary>
    Public Overrides Sub GetIntersectTF(ByVal tfElem As Element, ByRef tfInterCat As TFIntersectCategory)
        If tfElem Is Nothing Then Exit Sub

        Dim colCurTf As New Collection

        ' Single or selected-component runs query geometry live; batch runs reuse the whole
        ' precollected colTf, so there the elevation and plan checks below are what narrow the
        ' set.
        If IsSingleComponentCalc Or IsSomeComponentCalc Then  '单构件计算
            ' Only generic-model family instances that intersect tfElem are returned here.
            Dim tfElemList As List(Of Element) = _
            Intersect.GetIntersectElementWithoutExpend(m_doc, tfElem, GetType(FamilyInstance), BuiltInCategory.OST_GenericModel)
            If tfElemList Is Nothing OrElse tfElemList.Count = 0 Then
                Exit Sub
            End If
            For Each elem In tfElemList
                colCurTf.Add(elem)
            Next
        Else                          '批量计算
            If colTf IsNot Nothing AndAlso colTf.Count > 0 Then
                For Each elem As Element In colTf
                    colCurTf.Add(elem)
                Next
            End If
        End If

        If colCurTf.Count = 0 Then Exit Sub

        Dim tfEleLowElev As Double = 0 '底标高
        Dim tfEleTopElev As Double = 0 '顶标高
        ' The elevations and bounding box of tfElem are read once and reused for every candidate
        ' in the loop.
        MemoryProperDataClass.GetComponentElevation(m_doc, tfElem, tfEleLowElev, tfEleTopElev)
        Dim tfBbx As BoundingBoxXYZ = Nothing
        GetElementBoundingBox(m_doc, tfElem, V3D, tfBbx)

        If tfInterCat Is Nothing Then tfInterCat = New TFIntersectCategory

        Dim strRelElemType As String = String.Empty
        Dim relElemHost As Element = Nothing
        Dim strRelElemHostType As String = String.Empty

        For Each curRelElem As Element In colCurTf
            strRelElemType = RevitDBOClass.GetProperValue(curRelElem, m_doc, strComponentTypeParam)
            If strRelElemType = strTKKWName Then

                ' Items of this type are added with no host, elevation or plan check, unlike the
                ' branch below.
                tfInterCat.colIntersectJKKWTF.Add(curRelElem)

            ElseIf strRelElemType = strMTjName Then

                ' A candidate with no host, or a host of any type outside the six listed, is
                ' silently ignored.
                relElemHost = GetComponentHost(curRelElem)
                If relElemHost IsNot Nothing Then
                    strRelElemHostType = RevitDBOClass.GetProperValue(relElemHost, m_doc, strComponentTypeParam)
                    If strRelElemHostType = strWallName OrElse _
                       strRelElemHostType = strDLJCName OrElse _
                       strRelElemHostType = strZhuName OrElse _
                       strRelElemHostType = strKuangliangName OrElse _
                       strRelElemHostType = strLLName OrElse _
                       strRelElemHostType = strSlabEdgeName Then
                        Dim relElemEleLowElev As Double = 0 '底标高
                        Dim relElemEleTopElev As Double = 0 '顶标高
                        MemoryProperDataClass.GetComponentElevation(m_doc, curRelElem, relElemEleLowElev, relElemEleTopElev)
                        ' Implicit Double-to-Integer conversion rounds to the nearest whole number
                        ' with ties to even, e.g. 3.7 becomes 4 and 2.5 becomes 2, so elevations
                        ' that differ by less than about one unit can compare as equal in IsCross.
                        Dim iElemLowElev As Integer = tfEleLowElev
                        Dim iElemTopElev As Integer = tfEleTopElev
                        Dim iCurElemLowElev As Integer = relElemEleLowElev
                        Dim iCurElemTopElev As Integer = relElemEleTopElev
                        Dim result As Integer = 0
                        If IsCross(iElemLowElev, iElemTopElev, iCurElemLowElev, iCurElemTopElev, result) Then
                            Dim curRelElemBoundingBox As BoundingBoxXYZ = Nothing
                            GetElementBoundingBox(m_doc, curRelElem, V3D, curRelElemBoundingBox)
                            ' A missing box on either side is treated as a plan overlap, so an
                            ' element whose box cannot be read is kept rather than dropped.
                            If tfBbx Is Nothing OrElse curRelElemBoundingBox Is Nothing OrElse IsBoundingBoxCrossXY(tfBbx, curRelElemBoundingBox) Then
                                ' The target list is picked by the host's type, not the
                                ' candidate's own type: for example a host of strDLJCName sends
                                ' the item to colIntersectMTJTF and a host of strWallName to
                                ' colIntersectDLJCTF.
                                If strRelElemHostType = strDLJCName Then
                                    tfInterCat.colIntersectMTJTF.Add(curRelElem)
                                ElseIf strRelElemHostType = strWallName Then
                                    tfInterCat.colIntersectDLJCTF.Add(curRelElem)
                                ElseIf strRelElemHostType = strZhuName Then
                                    tfInterCat.colIntersectZDTF.Add(curRelElem)
                                ElseIf strRelElemHostType = strKuangliangName Then
                                    tfInterCat.colIntersectJSJTF.Add(curRelElem)
                                ElseIf strRelElemHostType = strLLName Then
                                    tfInterCat.colIntersectJCLTF.Add(curRelElem)
                                ElseIf strRelElemHostType = strSlabEdgeName Then
                                    ' Compares the candidate's own Id with tfElem's Id: with
                                    ' tfElem Id 500, a candidate with Id 480 is skipped while 500
                                    ' or 520 is kept.
                                    If curRelElem.Id.IntegerValue >= tfElem.Id.IntegerValue Then
                                        tfInterCat.colIntersectTXJCTF.Add(curRelElem)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' colCurDcElem only supplies the combined bounding box; the candidates themselves always come
    ''' from the shared colDc2.
    ''' </summary>
    Public Overrides Sub GetIntersectDc(ByVal colCurDcElem As Collection, ByRef colInterDc As Collection)
        If colCurDcElem Is Nothing Then Exit Sub
        Dim ZmBoundingBox As BoundingBoxXYZ = Nothing
        ' The box is computed before the empty check on colDc2, so it runs even when there is
        ' nothing to test.
        GetZMArrayBoundingBox(m_doc, colCurDcElem, V3D, ZmBoundingBox)
        If colDc2.Count = 0 Then Exit Sub
        If colInterDc Is Nothing Then colInterDc = New Global.Microsoft.VisualBasic.Collection

        Dim strElemType As String = String.Empty
        Dim zmElemHost As Element = Nothing
        Dim strZmElemHostType As String = String.Empty
        For Each curElem As Element In colDc2
            strElemType = RevitDBOClass.GetProperValue(curElem, m_doc, strComponentTypeParam)

            If strElemType = strDcName Then

                zmElemHost = GetComponentHost(curElem)
                If zmElemHost IsNot Nothing Then
                    strZmElemHostType = RevitDBOClass.GetProperValue(zmElemHost, m_doc, strComponentTypeParam)
                    If strZmElemHostType = strWallName OrElse _
                       strZmElemHostType = strDLJCName OrElse _
                       strZmElemHostType = strZhuName OrElse _
                       strZmElemHostType = strKuangliangName OrElse _
                       strZmElemHostType = strLLName OrElse _
                       strZmElemHostType = strSlabEdgeName Then

                        If strZmElemHostType = strSlabEdgeName AndAlso zmElemHost.Id.IntegerValue < curEle.Id.IntegerValue Then
                            '是同个图纸上的板边，板边建模在前的不作为扣板条件
                            Continue For
                        End If

                        Dim curElemBoundingBox As BoundingBoxXYZ = Nothing
                        GetElementBoundingBox(m_doc, curElem, V3D, curElemBoundingBox)
                        ' No elevation test is made here; only host type, the slab-edge rule above
                        ' and the plan overlap decide membership.
                        If ZmBoundingBox Is Nothing OrElse curElemBoundingBox Is Nothing OrElse IsBoundingBoxCrossXY(ZmBoundingBox, curElemBoundingBox) Then
                            colInterDc.Add(curElem)
                        End If
                    End If
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Keeps items of colCrossZM whose host is accepted, whose elevations cross those of curHost
    ''' and whose box crosses the combined box of the whole colCrossZM set in plan.
    ''' </summary>
    Public Overrides Sub GetIntersectZm(ByVal curHost As Element, ByVal colCrossZM As Collection, ByRef colInterZm As Collection)
        If colCrossZM Is Nothing Then Exit Sub
        If colInterZm Is Nothing Then colInterZm = New Global.Microsoft.VisualBasic.Collection

        Dim elemLowElev As Double = 0, elemTopElev As Double = 0
        ' Elevation comes from curHost, while the plan check uses the array box, so the two tests
        ' measure against different references.
        ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, curHost, elemLowElev, elemTopElev)
        Dim ZmBoundingBox As BoundingBoxXYZ = Nothing
        GetZMArrayBoundingBox(m_doc, colCrossZM, V3D, ZmBoundingBox)

        Dim strElemType As String = String.Empty
        Dim zmElemHost As Element = Nothing
        Dim strZmElemHostType As String = String.Empty
        For Each curElem As Element In colCrossZM
            strElemType = RevitDBOClass.GetProperValue(curElem, m_doc, strComponentTypeParam)

            If strElemType = strZmName Then

                zmElemHost = GetComponentHost(curElem)
                If zmElemHost IsNot Nothing Then
                    strZmElemHostType = RevitDBOClass.GetProperValue(zmElemHost, m_doc, strComponentTypeParam)
                    If strZmElemHostType = strWallName OrElse _
                       strZmElemHostType = strDLJCName OrElse _
                       strZmElemHostType = strZhuName OrElse _
                       strZmElemHostType = strKuangliangName OrElse _
                       strZmElemHostType = strLLName OrElse _
                       strZmElemHostType = strSlabEdgeName Then

                        ' Uses <=, so a slab-edge host whose Id equals curHost's Id is also
                        ' skipped: with curHost Id 300, host Ids 250 and 300 are skipped and 301
                        ' is kept.
                        If strZmElemHostType = strSlabEdgeName AndAlso zmElemHost.Id.IntegerValue <= curHost.Id.IntegerValue Then
                            '是同个图纸上的板边，板边建模不在后的不作为组墙扣减条件
                            Continue For
                        End If

                        Dim zmElemEleLowElev As Double = 0, zmElemEleTopElev As Double = 0
                        ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, curElem, zmElemEleLowElev, zmElemEleTopElev)
                        ' Same rounding as the other elevation checks: Double values become
                        ' Integers before IsCross compares them.
                        Dim iElemLowElev As Integer = elemLowElev
                        Dim iElemTopElev As Integer = elemTopElev
                        Dim iCurElemLowElev As Integer = zmElemEleLowElev
                        Dim iCurElemTopElev As Integer = zmElemEleTopElev
                        Dim result As Integer = 0
                        If IsCross(iElemLowElev, iElemTopElev, iCurElemLowElev, iCurElemTopElev, result) Then
                            Dim curElemBoundingBox As BoundingBoxXYZ = Nothing
                            GetElementBoundingBox(m_doc, curElem, V3D, curElemBoundingBox)
                            If ZmBoundingBox Is Nothing OrElse curElemBoundingBox Is Nothing OrElse IsBoundingBoxCrossXY(ZmBoundingBox, curElemBoundingBox) Then
                                colInterZm.Add(curElem)
                            End If
                        End If

                    End If
                End If

            End If
        Next

    End Sub


    ''' <summary>
    ''' 扣减排序
    ''' </summary>
    ''' <param name="countItem"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OrderCountItem(ByRef countItem As Collection)
        ' An empty or missing list is left as it is; otherwise the caller's collection is replaced
        ' by a new one.
        If countItem Is Nothing OrElse countItem.Count = 0 Then Exit Sub
        ' The nine fixed names always lead, in this order, even if the input lacks them; they must
        ' be distinct, because Collection.Add raises an error on a repeated key.
        Dim newCol As New Global.Microsoft.VisualBasic.Collection
        newCol.Add(strWQGL, strWQGL)
        newCol.Add(strCountItemName2, strCountItemName2)
        newCol.Add(strCountItemName3, strCountItemName3)
        newCol.Add(strCountItemName4, strCountItemName4)
        newCol.Add(strCountItemName5, strCountItemName5)
        newCol.Add(strCountItemName6, strCountItemName6)
        newCol.Add(strCountItemName7, strCountItemName7)
        newCol.Add(strYGFName, strYGFName)
        newCol.Add(strGYBName, strGYBName)
        ' Remaining items keep their input order and are added only once. For example, input {"A",
        ' strYGFName, "A"} gives the nine fixed names followed by a single "A". Collection keys
        ' compare without case, so items that differ only in case also count as repeats.
        For Each item As String In countItem
            If Not newCol.Contains(item) Then
                newCol.Add(item, item)
            End If
        Next
        countItem = newCol
    End Sub

    ''' <summary>
    ''' 默认扣减项目设置
    ''' </summary>
    ''' <param name="tfDed"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetTFDeduction(ByRef tfDed As TFDeductionSetting)
        ' A new object is always created, so any settings the caller passed in are discarded
        ' rather than merged.
        tfDed = New TFDeductionSetting

        ' Only the listed switches are set to True here; every other member keeps the value given
        ' by the TFDeductionSetting constructor.
        tfDed.isJKKW = True

        tfDed.isMTJ = True
        tfDed.isDLJC = True
        tfDed.isZD = True
        tfDed.isJSJ = True
        tfDed.isJCL = True

        tfDed.isTXJC = True
    End Sub

    ''' <summary>
    ''' 扣减默认设置
    ''' </summary>
    ''' <param name="httDed"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetHTTDeduction(ByRef httDed As HTTDeductionSetting)
        ' As with SetTFDeduction, the incoming object is replaced and the fifteen listed switches
        ' are turned on.
        httDed = New HTTDeductionSetting
        httDed.isTF = True
        httDed.isMTJ = True
        httDed.isDLJC = True
        httDed.isJSJ = True
        httDed.isJCL = True
        httDed.isTXJC = True
        httDed.isPole = True
        httDed.isDC = True
        httDed.isZM = True
        httDed.isQZ = True
        httDed.isKJZ = True
        httDed.isGirder = True
        httDed.isLL = True
        httDed.isTQ = True
        httDed.isXJB = True
    End Sub

End Class
