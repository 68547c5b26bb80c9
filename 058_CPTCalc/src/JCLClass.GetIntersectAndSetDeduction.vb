' These methods pick, from candidate elements, those that overlap a reference element, and set the
' order of count items and the deduction flags. GetIntersectDc and GetIntersectZm resolve each
' candidate's host with GetComponentHost and keep only hosts of five categories. For framing hosts
' they keep one side of an id comparison. They then keep a candidate only if its XY box crosses
' the combined box of a reference collection. GetVolumeIntersectTXJC and GetVolumeIntersectJCL
' sort crossing elements into a returned match collection and ByRef groups, comparing heights with
' a tolerance of 1. All of them read the class members m_doc and V3D, and some also read curEle or
' m_app.
Imports Autodesk.Revit.DB
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitLib

Partial Public Class JCLClass
    Inherits BasicClass

    ''' <summary>
    ''' Candidates come from colDc2, not from colCurDcElem, which only supplies the reference box.
    ''' If colCurDcElem is Nothing or colDc2 is empty, colInterDc is returned exactly as the caller
    ''' passed it. Otherwise it is created if needed and matches are appended to it.
    ''' </summary>
    Public Overrides Sub GetIntersectDc(colCurDcElem As Collection, ByRef colInterDc As Collection)
        Dim colCrossZmArBox As BoundingBoxXYZ = Nothing
        If colCurDcElem IsNot Nothing Then
            ' The combined box of colCurDcElem in view V3D can stay Nothing. The check below then
            ' lets every remaining candidate through.
            GetZMArrayBoundingBox(m_doc, colCurDcElem, V3D, colCrossZmArBox)

            If colDc2.Count <> 0 Then
                If colInterDc Is Nothing Then
                    colInterDc = New Collection
                End If
                Dim strFid As String = String.Empty
                Dim bigestEle As Element = Nothing
                Dim curHostCategory As String = String.Empty
                For Each dcEle As Element In colDc2
                    ' Only elements whose category value equals str_Insert are examined. The
                    ' category of their host decides whether they are kept.
                    If RevitDBOClass.GetProperValue(dcEle, m_doc, str_Category) = str_Insert Then
                        bigestEle = GetComponentHost(dcEle)
                        If bigestEle IsNot Nothing Then
                            curHostCategory = RevitDBOClass.GetProperValue(bigestEle, m_doc, str_Category)
                            If curHostCategory = strWall OrElse
                                        curHostCategory = strStructuralColumn OrElse
                                        curHostCategory = strArchitecturalColumns OrElse
                                        curHostCategory = strStructuralPile OrElse
                                        curHostCategory = strStructuralFraming Then
                                ' A framing host whose id is lower than curEle's id is skipped.
                                ' For example, with curEle id 200, a host with id 150 is skipped
                                ' and one with id 250 is kept. An equal id is kept here, while
                                ' GetIntersectZm skips it.
                                If curHostCategory = strStructuralFraming AndAlso bigestEle.Id.IntegerValue < curEle.Id.IntegerValue Then
                                Else
                                    Dim curBox As BoundingBoxXYZ = Nothing
                                    GetElementBoundingBox(m_doc, dcEle, V3D, curBox)
                                    ' A missing box on either side counts as a crossing. Elements
                                    ' without geometry are therefore kept rather than dropped.
                                    If colCrossZmArBox Is Nothing OrElse curBox Is Nothing OrElse IsBoundingBoxCrossXY(colCrossZmArBox, curBox) Then
                                        colInterDc.Add(dcEle)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' This follows the same filter as GetIntersectDc but walks colCrossZM itself. It also requires
    ''' the elevation pair of each candidate to pass BaseGraphy.IsCross against curHost's pair
    ''' before the XY box test. Nothing happens when colCrossZM is Nothing.
    ''' </summary>
    Public Overrides Sub GetIntersectZm(curHost As Element, colCrossZM As Collection, ByRef colInterZm As Collection)
        If colCrossZM IsNot Nothing Then
            If colInterZm Is Nothing Then
                colInterZm = New Collection
            End If
            Dim hEle As Double = 0
            Dim hTre As Double = 0
            ' hEle and hTre are filled ByRef with curHost's elevation values. They are compared
            ' with each candidate's values inside the loop.
            MemoryProperDataClass.GetComponentElevation(m_doc, curHost, hEle, hTre)
            Dim colCrossZmArBox As BoundingBoxXYZ = Nothing
            GetZMArrayBoundingBox(m_doc, colCrossZM, V3D, colCrossZmArBox)

            Dim strFid As String = String.Empty
            Dim bigestEle As Element = Nothing
            Dim curHostCategory As String = String.Empty
            For Each zmEle As Element In colCrossZM
                If RevitDBOClass.GetProperValue(zmEle, m_doc, str_Category) = str_构件 Then
                    bigestEle = GetComponentHost(zmEle)
                    If bigestEle IsNot Nothing Then
                        curHostCategory = RevitDBOClass.GetProperValue(bigestEle, m_doc, str_Category)
                        If curHostCategory = strWall OrElse
                                        curHostCategory = strStructuralColumn OrElse
                                        curHostCategory = strArchitecturalColumns OrElse
                                        curHostCategory = strStructuralPile OrElse
                                        curHostCategory = strStructuralFraming Then
                            ' Because this uses <=, a framing host whose id equals curHost's id is
                            ' skipped, as is any lower id.
                            If curHostCategory = strStructuralFraming AndAlso bigestEle.Id.IntegerValue <= curHost.Id.IntegerValue Then
                            Else
                                Dim thisEle As Double = 0
                                Dim thisTre As Double = 0
                                MemoryProperDataClass.GetComponentElevation(m_doc, zmEle, thisEle, thisTre)
                                ' CInt rounds to the nearest whole number, with halves going to
                                ' the even number, so 2.5 becomes 2 and 3.5 becomes 4. Differences
                                ' smaller than one unit can therefore vanish before IsCross
                                ' compares the pairs.
                                Dim x1 As Integer = CInt(hEle)
                                Dim y1 As Integer = CInt(hTre)
                                Dim x2 As Integer = CInt(thisEle)
                                Dim y2 As Integer = CInt(thisTre)
                                Dim isCr As Integer = 0
                                ' Only candidates for which IsCross returns True go on to the
                                ' bounding box test.
                                If (BaseGraphy.IsCross(x1, y1, x2, y2, isCr)) Then
                                    Dim curBox As BoundingBoxXYZ = Nothing
                                    GetElementBoundingBox(m_doc, zmEle, V3D, curBox)
                                    If colCrossZmArBox Is Nothing OrElse curBox Is Nothing OrElse IsBoundingBoxCrossXY(colCrossZmArBox, curBox) Then
                                        colInterZm.Add(zmEle)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a new collection whose first nine keys are fixed and in a fixed order. It then
    ''' appends the remaining keys of countItem in their original order. The nine keys appear even
    ''' if countItem lacked them. For example, an input of strQZ and "X" yields the nine fixed keys
    ''' followed by "X".
    ''' </summary>
    Public Overrides Sub OrderCountItem(ByRef countItem As Collection)
        If countItem IsNot Nothing AndAlso countItem.Count <> 0 Then
            Dim ordercountItem As Collection = New Collection
            ordercountItem.Add(strJKKW, strJKKW)
            ordercountItem.Add(strMTJ, strMTJ)
            ordercountItem.Add(strZD, strZD)
            ordercountItem.Add(strDLJC, strDLJC)
            ordercountItem.Add(strJSJ, strJSJ)
            ordercountItem.Add(strJCL, strJCL)
            ordercountItem.Add(strDC, strDC)
            ordercountItem.Add(strZM, strZM)
            ordercountItem.Add(strQZ, strQZ)
            ' Every item of countItem must be a String, or the For Each cast throws. Items are
            ' added with themselves as key, so Contains detects keys already present.
            For Each strKey As String In countItem
                If Not ordercountItem.Contains(strKey) Then
                    ordercountItem.Add(strKey, strKey)
                End If
            Next
            ' The caller's reference is replaced by the new collection. The collection passed in
            ' is left unchanged.
            countItem = ordercountItem
        End If
    End Sub
    ''' <summary>
    ''' 设置土方灰土的扣减设置
    ''' </summary>
    ''' <param name="tfDed"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetTFDeduction(ByRef tfDed As TFDeductionSetting)
        ' A fresh object replaces whatever the caller passed. Flags not set below keep the
        ' defaults of TFDeductionSetting.
        tfDed = New TFDeductionSetting
        tfDed.isJKKW = True
        tfDed.isMTJ = True
        tfDed.isDLJC = True
        tfDed.isZD = True
        tfDed.isJSJ = True
        tfDed.isJCL = True
    End Sub
    ''' <summary>
    ''' 设置MT系列的扣减对象
    ''' </summary>
    ''' <param name="httDed"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetHTTDeduction(ByRef httDed As HTTDeductionSetting)
        ' A fresh object replaces the caller's value. Each flag below is switched on, and any
        ' others keep their defaults.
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
        httDed.isKJZ = True
        httDed.isQZ = True
        httDed.isGirder = True
        httDed.isLL = True
        httDed.isTQ = True
        httDed.isXJB = True
    End Sub
    ''' <summary>
    ''' 计算桥台基础与通行降板相交的体积
    ''' </summary>
    ''' <param name="jcl"></param>
    ''' <param name="colCrossJCL"></param>
    ''' <param name="colBottomCrossJCL"></param>
    ''' <param name="colCrossJCL2">和降板相交</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetVolumeIntersectTXJC(jcl As Element, colCrossJCL As Collection, ByRef colBottomCrossJCL As Collection, ByRef colCrossJCL2 As Collection) As Collection
        ' On Nothing input the function returns Nothing and leaves both ByRef collections
        ' untouched.
        If jcl Is Nothing OrElse colCrossJCL Is Nothing Then
            Return Nothing
        End If
        ' When jcl has no curve location, every crossing element counts as both bottom-crossing
        ' and matched. colCrossJCL2 is not assigned in that case.
        If Not TypeOf jcl.Location Is LocationCurve Then
            colBottomCrossJCL = colCrossJCL
            Return colCrossJCL
        End If
        Dim matchJCL As Collection = New Collection
        colBottomCrossJCL = New Collection
        colCrossJCL2 = New Collection
        Dim hJCL As Double = 0
        Dim bottomJcl As Double = 0
        If jcl.Location IsNot Nothing AndAlso TypeOf jcl.Location Is LocationCurve Then
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, jcl, hJCL)
            MemoryProperDataClass.GetGriderHeight(m_doc, jcl, bottomJcl)
            For Each curEle As Element In colCrossJCL
                Dim hQF As Double = 0
                Dim hGrider As Double = 0
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, hQF)
                MemoryProperDataClass.GetGriderHeight(m_doc, curEle, hGrider)
                ' Each element goes to exactly one of matchJCL and colCrossJCL2. With bottomJcl
                ' 10, a value of 10.4 is matched because it is above 10. A value of 9.6 lies
                ' within 1 and IsBigger decides. A value of 8.5 goes to colCrossJCL2.
                If hGrider > bottomJcl Then
                    matchJCL.Add(curEle)
                ElseIf Math.Abs(hGrider - bottomJcl) < 1 Then
                    If IsBigger(jcl, curEle) Then
                        matchJCL.Add(curEle)
                    Else
                        colCrossJCL2.Add(curEle)
                    End If
                Else
                    colCrossJCL2.Add(curEle)
                End If
                ' The bottom test is separate from the grouping above, so an element can be both
                ' matched and bottom-crossing. The tolerance branch only covers hQF from hJCL up
                ' to just under hJCL plus 1, because lower values are caught first.
                If hQF < hJCL Then
                    colBottomCrossJCL.Add(curEle)
                ElseIf Math.Abs(hQF - hJCL) < 1 Then
                    If IsBigger(jcl, curEle) Then
                        colBottomCrossJCL.Add(curEle)
                    End If
                End If
            Next
        Else
            colBottomCrossJCL = colCrossJCL
            For Each curEle As Element In colCrossJCL
                If curEle.Id.IntegerValue < jcl.Id.IntegerValue Then
                    matchJCL.Add(curEle)
                End If
            Next
        End If
        Return matchJCL
    End Function
    ''' <summary>
    ''' 计算基础梁相交体积
    ''' </summary>
    ''' <param name="jcl"></param>
    ''' <param name="colCrossJCL">土方、灰土、柱墩、持力层搜索的相交基础梁</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetVolumeIntersectJCL(jcl As Element, colCrossJCL As Collection, ByRef colBottomCrossJCL As Collection, ByRef colCrossJCL1 As Collection, ByRef colCrossJCL2 As Collection) As Collection
        ' The function returns the matched elements. colCrossJCL1 and colCrossJCL2 record how each
        ' one was judged, and colBottomCrossJCL lists those lying at or below jcl's height. On
        ' Nothing input it returns Nothing and leaves every ByRef collection untouched.
        If jcl Is Nothing OrElse colCrossJCL Is Nothing Then
            Return Nothing
        End If
        If Not TypeOf jcl.Location Is LocationCurve Then
            colBottomCrossJCL = colCrossJCL
            Return colCrossJCL
        End If
        Dim matchJCL As Collection = New Collection
        colBottomCrossJCL = New Collection
        colCrossJCL1 = New Collection
        colCrossJCL2 = New Collection
        Dim hJCL As Double = 0
        Dim bottomJcl As Double = 0
        Dim jclLineGraphy As CadLib.GraphicsBlock
        Dim jclAreaGraphy As GraphicsBlock
        Dim jclBegPt As PointDouble
        Dim jclEndPt As PointDouble

        If jcl.Location Is Nothing OrElse Not TypeOf (jcl.Location) Is LocationCurve Then
            colBottomCrossJCL = colCrossJCL
            For Each crossEle As Element In colCrossJCL
                If crossEle.Id.IntegerValue < jcl.Id.IntegerValue Then
                    matchJCL.Add(crossEle)
                End If
            Next
        Else
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, jcl, hJCL)
            MemoryProperDataClass.GetGriderHeight(m_doc, jcl, bottomJcl)
            ' jcl's end points are taken from its line graphics. They drive the shared end point
            ' test and the containment tests below.
            jclLineGraphy = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, jcl)
            jclBegPt = New PointDouble
            jclEndPt = New PointDouble
            jclLineGraphy.GetBegEndPoint(jclBegPt, jclEndPt)
            jclAreaGraphy = Nothing
            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, curEle, jclAreaGraphy)
            For Each tmpEle As Element In colCrossJCL
                ' Crossing elements without a curve location go to colCrossJCL2 only. They never
                ' reach the bottom test at the end of the loop.
                If tmpEle.Location Is Nothing OrElse Not TypeOf (tmpEle.Location) Is LocationCurve Then
                    colCrossJCL2.Add(tmpEle)
                    Continue For
                End If
                Dim hQF As Double = 0
                Dim hGrider As Double = 0
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, tmpEle, hQF)
                MemoryProperDataClass.GetGriderHeight(m_doc, tmpEle, hGrider)
                Dim tmpLineGraphy As CadLib.GraphicsBlock
                Dim tmpAreaGraphy As GraphicsBlock
                Dim qtBegPt As PointDouble
                Dim qtEndPt As PointDouble

                tmpLineGraphy = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpEle)
                qtBegPt = New PointDouble
                qtEndPt = New PointDouble
                tmpLineGraphy.GetBegEndPoint(qtBegPt, qtEndPt)
                tmpAreaGraphy = Nothing
                MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, tmpEle, tmpAreaGraphy)
                ' This branch handles elements that share any end point with jcl. Here a tie in
                ' girder height is settled by IsBigger and then by the parallel and id tests, and
                ' no containment check is made.
                If ComponentMath.IsSamePoint(jclBegPt, qtBegPt) OrElse ComponentMath.IsSamePoint(jclBegPt, qtEndPt) OrElse ComponentMath.IsSamePoint(jclEndPt, qtBegPt) OrElse ComponentMath.IsSamePoint(jclEndPt, qtEndPt) Then
                    ' When IsBigger holds at a shared end point, the element is matched but
                    ' recorded in colCrossJCL2, not colCrossJCL1.
                    If hGrider > bottomJcl Then
                        matchJCL.Add(tmpEle)
                        colCrossJCL1.Add(tmpEle)
                    ElseIf Math.Abs(hGrider - bottomJcl) < 1 Then
                        If IsBigger(jcl, tmpEle) Then
                            matchJCL.Add(tmpEle)
                            colCrossJCL2.Add(tmpEle)
                        ElseIf ComponentMath.IsParallel(jclBegPt, jclEndPt, qtBegPt, qtEndPt) Then
                            If curEle.Id.IntegerValue < tmpEle.Id.IntegerValue Then
                                matchJCL.Add(tmpEle)
                                colCrossJCL1.Add(tmpEle)
                            Else
                                colCrossJCL2.Add(tmpEle)
                            End If
                        Else
                            colCrossJCL2.Add(tmpEle)
                        End If
                    Else
                        colCrossJCL2.Add(tmpEle)
                    End If
                Else
                    If hGrider > bottomJcl Then
                        matchJCL.Add(tmpEle)
                        colCrossJCL1.Add(tmpEle)
                    ElseIf Math.Abs(hGrider - bottomJcl) < 1 Then
                        ' At equal girder height, tmpEle's area may contain an end of jcl while
                        ' jcl's area contains no end of tmpEle. In that case tmpEle is matched
                        ' outright. It joins the bottom list only when hQF is within 1 of hJCL,
                        ' and Continue For skips the final hQF test.
                        If LayerObjectClass.IsVisible(tmpAreaGraphy, jclBegPt) OrElse LayerObjectClass.IsVisible(tmpAreaGraphy, jclEndPt) Then
                            If LayerObjectClass.IsVisible(jclAreaGraphy, qtBegPt) OrElse LayerObjectClass.IsVisible(jclAreaGraphy, qtEndPt) Then
                            Else
                                matchJCL.Add(tmpEle)
                                colCrossJCL1.Add(tmpEle)
                                If Math.Abs(hQF - hJCL) < 1 Then
                                    colBottomCrossJCL.Add(tmpEle)
                                End If
                                Continue For
                            End If
                        ElseIf LayerObjectClass.IsVisible(jclAreaGraphy, qtBegPt) OrElse LayerObjectClass.IsVisible(jclAreaGraphy, qtEndPt) Then
                            If LayerObjectClass.IsVisible(tmpAreaGraphy, jclBegPt) OrElse LayerObjectClass.IsVisible(tmpAreaGraphy, jclEndPt) Then
                            Else
                                colCrossJCL2.Add(tmpEle)
                                Continue For
                            End If
                        End If
                        ' This point is reached when both or neither area contains the other's
                        ' ends. IsBigger decides first, then the parallel test and the id order.
                        If IsBigger(jcl, tmpEle) Then
                            matchJCL.Add(tmpEle)
                            colCrossJCL1.Add(tmpEle)
                            ' The hQF >= hJCL guard keeps elements slightly below hJCL out of this
                            ' branch. They are added at the final hQF < hJCL test instead, so no
                            ' element is added twice.
                            If Math.Abs(hQF - hJCL) < 1 AndAlso hQF >= hJCL Then
                                colBottomCrossJCL.Add(tmpEle)
                            End If
                        ElseIf ComponentMath.IsParallel(jclBegPt, jclEndPt, qtBegPt, qtEndPt) Then
                            If curEle.Id.IntegerValue < tmpEle.Id.IntegerValue Then
                                matchJCL.Add(tmpEle)
                                colCrossJCL1.Add(tmpEle)
                                If Math.Abs(hQF - hJCL) < 1 AndAlso hQF >= hJCL Then
                                    colBottomCrossJCL.Add(tmpEle)
                                End If
                            Else
                                colCrossJCL2.Add(tmpEle)
                            End If
                        Else
                            colCrossJCL2.Add(tmpEle)
                        End If
                    Else
                        colCrossJCL2.Add(tmpEle)
                    End If
                End If
                ' This applies to every element that reaches the end of the loop, whichever group
                ' it joined. For example, with hJCL 5, an element with hQF 4.2 is added here.
                If hQF < hJCL Then
                    colBottomCrossJCL.Add(tmpEle)
                End If
            Next
        End If

        ' matchJCL is a new collection, so the caller's colCrossJCL is not altered when matching
        ' elements are chosen.
        Return matchJCL
    End Function
End Class
