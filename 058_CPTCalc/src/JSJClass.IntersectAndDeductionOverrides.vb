' Overrides of BasicClass hooks that sort nearby Revit elements into deduction groups, fix the
' order of counted item names and switch on the deduction flags of two setting types. The three
' GetIntersect methods share one pattern. Each reads a property from each candidate through
' RevitDBOClass.GetProperValue and keeps candidates with a given value. It then reads the same
' property from the candidate's host via GetComponentHost and acts only when the host value is one
' of four fixed values. For one of those host values a candidate is kept only when an element Id
' is not lower than a reference Id, and GetIntersectDc and GetIntersectZm also require an XY
' bounding-box overlap.
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports RevitLib
Imports btFy13pd5uf4WC4h18

Partial Public Class JSJClass : Inherits BasicClass

    ''' <summary>
    ''' Fills tfInterCat with elements touching tfElem, sorted into five collections. An existing
    ''' tfInterCat is added to rather than replaced, and an early return leaves it as passed,
    ''' possibly Nothing.
    ''' </summary>
    Public Overrides Sub GetIntersectTF(tfElem As Element, ByRef tfInterCat As TFIntersectCategory)
        If tfElem Is Nothing Then Return
        Dim colPreInter As Collection = New Collection()
        If IsSingleComponentCalc OrElse IsSomeComponentCalc Then
            ' In single or selected-component mode, candidates come from a geometric intersection
            ' with tfElem limited to FamilyInstance elements of the generic model category.
            ' Otherwise the whole colTf member is taken as candidates without any geometric test.
            Dim lstInter As List(Of Element) = Intersect.GetIntersectElementWithoutExpend(m_doc, tfElem, GetType(FamilyInstance), BuiltInCategory.OST_GenericModel)

            If lstInter Is Nothing OrElse lstInter.Count = 0 Then Return

            For Each e As Element In lstInter
                colPreInter.Add(e)
            Next

        ElseIf colTf IsNot Nothing AndAlso colTf.Count > 0 Then
            For Each ele As Element In colTf
                colPreInter.Add(ele)
            Next
        End If

        If colPreInter.Count = 0 Then Return

        If tfInterCat Is Nothing Then
            tfInterCat = New TFIntersectCategory()
        End If

        Dim Y8Return As String = String.Empty
        Dim curDoorHost As Element = Nothing
        Dim curYpHostCompany As String = String.Empty

        For Each perEle As Element In colPreInter
            ' Y8Return decides the route: one value goes straight into colIntersectJKKWTF, another
            ' is judged by its host's value of the same property, and any other value is ignored.
            Y8Return = RevitDBOClass.GetProperValue(perEle, m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))

            If Y8Return = kgbOBx7BanbFa22Hp9.ol99ukmDA(2174) Then
                tfInterCat.colIntersectJKKWTF.Add(perEle)
                Continue For
            End If

            If Y8Return = kgbOBx7BanbFa22Hp9.ol99ukmDA(3816) Then
                curDoorHost = GetComponentHost(perEle)
                If curDoorHost IsNot Nothing Then
                    curYpHostCompany = RevitDBOClass.GetProperValue(curDoorHost, m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                    ' Only four host values are accepted, each mapped to its own collection by the
                    ' Select Case below.
                    If curYpHostCompany = kgbOBx7BanbFa22Hp9.ol99ukmDA(7402) OrElse
                            curYpHostCompany = kgbOBx7BanbFa22Hp9.ol99ukmDA(7390) OrElse
                            curYpHostCompany = kgbOBx7BanbFa22Hp9.ol99ukmDA(7462) OrElse
                            curYpHostCompany = kgbOBx7BanbFa22Hp9.ol99ukmDA(2164) Then
                        Select Case curYpHostCompany
                            Case kgbOBx7BanbFa22Hp9.ol99ukmDA(7390)
                                tfInterCat.colIntersectMTJTF.Add(perEle)
                            Case kgbOBx7BanbFa22Hp9.ol99ukmDA(7402)
                                tfInterCat.colIntersectDLJCTF.Add(perEle)
                            Case kgbOBx7BanbFa22Hp9.ol99ukmDA(7462)
                                tfInterCat.colIntersectZDTF.Add(perEle)
                            Case kgbOBx7BanbFa22Hp9.ol99ukmDA(2164)
                                ' The Id test keeps one side: with tfElem Id 500, a candidate with
                                ' Id 520 or 500 is added and one with Id 480 is skipped.
                                If perEle.Id.IntegerValue >= tfElem.Id.IntegerValue Then
                                    tfInterCat.colIntersectJSJTF.Add(perEle)
                                End If
                        End Select
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Collects elements of the colDc2 member, not of colCurDcElem, that match by property and host
    ''' and overlap colCurDcElem in XY; colCurDcElem only supplies the combined bounding box.
    ''' </summary>
    Public Overrides Sub GetIntersectDc(colCurDcElem As Collection, ByRef colInterDc As Collection)
        If colCurDcElem Is Nothing Then Return
        Dim colCurDcBox As BoundingBoxXYZ = Nothing
        GetZMArrayBoundingBox(m_doc, colCurDcElem, V3D, colCurDcBox)

        ' colInterDc stays as passed when colDc2 is empty, and colDc2 must not be Nothing here.
        If colDc2.Count = 0 Then Return
        If colInterDc Is Nothing Then
            colInterDc = New Collection()
        End If

        Dim Y8Return As String = String.Empty
        Dim curDcHost As Element = Nothing
        Dim curYpHostCompany As String = String.Empty

        For Each perEle As Element In colDc2
            Y8Return = RevitDBOClass.GetProperValue(perEle, m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))

            If Y8Return = kgbOBx7BanbFa22Hp9.ol99ukmDA(7424) Then
                curDcHost = GetComponentHost(perEle)
                If curDcHost IsNot Nothing Then
                    curYpHostCompany = RevitDBOClass.GetProperValue(curDcHost, m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                    If curYpHostCompany = kgbOBx7BanbFa22Hp9.ol99ukmDA(7402) OrElse
                            curYpHostCompany = kgbOBx7BanbFa22Hp9.ol99ukmDA(7390) OrElse
                            curYpHostCompany = kgbOBx7BanbFa22Hp9.ol99ukmDA(7462) OrElse
                            curYpHostCompany = kgbOBx7BanbFa22Hp9.ol99ukmDA(2164) Then

                        Select Case curYpHostCompany
                            Case kgbOBx7BanbFa22Hp9.ol99ukmDA(2164)
                                ' For this host value the candidate is kept only when its host's
                                ' Id is not below the curEle member's Id; the other three host
                                ' values skip this test.
                                If curDcHost.Id.IntegerValue >= curEle.Id.IntegerValue Then
                                Else
                                    Continue For
                                End If
                        End Select

                        Dim perEleBox As BoundingBoxXYZ = Nothing
                        GetElementBoundingBox(m_doc, perEle, V3D, perEleBox)

                        ' A missing box on either side counts as an overlap, so such elements are
                        ' added rather than dropped.
                        If colCurDcBox Is Nothing OrElse perEleBox Is Nothing OrElse IsBoundingBoxCrossXY(colCurDcBox, perEleBox) Then
                            colInterDc.Add(perEle)
                        End If
                    End If
                End If

            End If
        Next
    End Sub


    ''' <summary>
    ''' Adds to colInterZm the elements of colCrossZM whose property and host match, whose elevation
    ''' range crosses curHost's, and whose box overlaps the combined box of colCrossZM in XY.
    ''' </summary>
    Public Overrides Sub GetIntersectZm(curHost As Element, colCrossZM As Collection, ByRef colInterZm As Collection)
        If colCrossZM Is Nothing Then Return

        If colInterZm Is Nothing Then
            colInterZm = New Collection()
        End If

        Dim curStartElev As Double = 0.0
        Dim curEndElev As Double = 0.0
        ' curHost's elevations are read once, before the loop, and reused for every candidate.
        MemoryProperDataClass.GetComponentElevation(m_doc, curHost, curStartElev, curEndElev)

        Dim colCrossZMBox As BoundingBoxXYZ = Nothing
        GetZMArrayBoundingBox(m_doc, colCrossZM, V3D, colCrossZMBox)

        Dim Y8Return As String = String.Empty
        Dim curZmHost As Element = Nothing
        Dim curYpHostCompany As String = String.Empty

        Dim intCurStartElev As Integer = 0
        Dim intCurEndElev As Integer = 0
        Dim intPerStartElev As Integer = 0
        Dim intPerEndElev As Integer = 0

        For Each perEle As Element In colCrossZM
            Y8Return = RevitDBOClass.GetProperValue(perEle, m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))

            If Y8Return = kgbOBx7BanbFa22Hp9.ol99ukmDA(7432) Then
                curZmHost = GetComponentHost(perEle)
                If curZmHost IsNot Nothing Then
                    curYpHostCompany = RevitDBOClass.GetProperValue(curZmHost, m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                    If curYpHostCompany = kgbOBx7BanbFa22Hp9.ol99ukmDA(7402) OrElse
                            curYpHostCompany = kgbOBx7BanbFa22Hp9.ol99ukmDA(7390) OrElse
                            curYpHostCompany = kgbOBx7BanbFa22Hp9.ol99ukmDA(7462) OrElse
                            curYpHostCompany = kgbOBx7BanbFa22Hp9.ol99ukmDA(2164) Then
                        Select Case curYpHostCompany
                            Case kgbOBx7BanbFa22Hp9.ol99ukmDA(2164)
                                ' Same Id rule as in GetIntersectDc, compared here against curHost
                                ' instead of curEle.
                                If curZmHost.Id.IntegerValue >= curHost.Id.IntegerValue Then
                                Else
                                    Continue For
                                End If
                        End Select

                        Dim perStartElev As Double = 0.0
                        Dim perEndElev As Double = 0.0
                        MemoryProperDataClass.GetComponentElevation(m_doc, perEle, perStartElev, perEndElev)

                        ' CInt rounds to the nearest whole number with ties to even, so 2.5
                        ' becomes 2 and 3.5 becomes 4. Differences under half a unit are lost
                        ' before IsCross compares the ranges, and values outside the Integer range
                        ' raise OverflowException.
                        intCurStartElev = CInt(curStartElev)
                        intCurEndElev = CInt(curEndElev)
                        intPerStartElev = CInt(perStartElev)
                        intPerEndElev = CInt(perEndElev)
                        Dim isCrossFlag As Integer = 0
                        If IsCross(intCurStartElev, intCurEndElev, intPerStartElev, intPerEndElev, isCrossFlag) Then
                            Dim perEleBox As BoundingBoxXYZ = Nothing
                            GetElementBoundingBox(m_doc, perEle, V3D, perEleBox)
                            If colCrossZMBox Is Nothing OrElse perEleBox Is Nothing OrElse IsBoundingBoxCrossXY(colCrossZMBox, perEleBox) Then
                                colInterZm.Add(perEle)
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds countItem so that nine fixed names come first in a set order, followed by the other
    ''' names in their original order.
    ''' </summary>
    Public Overrides Sub OrderCountItem(ByRef countItem As Collection)
        If countItem Is Nothing OrElse countItem.Count = 0 Then Return
        Dim lstCompName As Collection = New Collection()
        ' Each name is added with itself as key so Contains can test membership by key. The fixed
        ' names are present in the result even when countItem lacked them.
        lstCompName.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(25020), kgbOBx7BanbFa22Hp9.ol99ukmDA(25020))
        lstCompName.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(7946), kgbOBx7BanbFa22Hp9.ol99ukmDA(7946))
        lstCompName.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(8276), kgbOBx7BanbFa22Hp9.ol99ukmDA(8276))
        lstCompName.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(25034), kgbOBx7BanbFa22Hp9.ol99ukmDA(25034))
        lstCompName.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(25064), kgbOBx7BanbFa22Hp9.ol99ukmDA(25064))
        lstCompName.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(8580), kgbOBx7BanbFa22Hp9.ol99ukmDA(8580))
        lstCompName.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(8602), kgbOBx7BanbFa22Hp9.ol99ukmDA(8602))
        lstCompName.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(8626), kgbOBx7BanbFa22Hp9.ol99ukmDA(8626))
        lstCompName.Add(kgbOBx7BanbFa22Hp9.ol99ukmDA(8650), kgbOBx7BanbFa22Hp9.ol99ukmDA(8650))

        ' Collection keys compare without case, so duplicates are dropped, as is a name differing
        ' only in case from an earlier one; every item must be a String. Example: {A, the third
        ' fixed name, B} becomes the nine fixed names, then A, B.
        For Each kvp As String In countItem
            If Not lstCompName.Contains(kvp) Then
                lstCompName.Add(kvp, kvp)
            End If
        Next
        ' The caller's reference is replaced by the new Collection; the original object is not
        ' modified.
        countItem = lstCompName
    End Sub


    Public Overrides Sub SetTFDeduction(ByRef tfDed As TFDeductionSetting)
        ' A new instance replaces whatever the caller passed, so all five flags read True
        ' afterwards and any field not set here keeps the default of a new instance.
        tfDed = New TFDeductionSetting()
        tfDed.isJKKW = True
        tfDed.isMTJ = True
        tfDed.isDLJC = True
        tfDed.isZD = True
        tfDed.isJSJ = True
    End Sub
    Public Overrides Sub SetHTTDeduction(ByRef httDed As HTTDeductionSetting)
        ' Same replacement as SetTFDeduction, here switching on fifteen flags; fields not assigned
        ' keep their defaults.
        httDed = New HTTDeductionSetting()
        httDed.isTF = True
        httDed.isMTJ = True
        httDed.isDLJC = True
        httDed.isJSJ = True
        httDed.isJCL = True
        httDed.isTXJC = True
        httDed.isPole = True
        httDed.isDC = True
        httDed.isZM = True
        httDed.isKJZ = True
        httDed.isQZ = True
        httDed.isGirder = True
        httDed.isLL = True
        httDed.isTQ = True
        httDed.isXJB = True
    End Sub
End Class
