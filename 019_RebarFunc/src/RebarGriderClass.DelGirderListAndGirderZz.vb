' Prunes candidate Revit elements that might support a girder, and collects the support outlines
' that a girder line reaches. Both DelGirderList overloads edit the caller's templist in place.
' They first drop elements whose ids are in ids, then drop more using the "结构类型" property and
' geometric tests: parallelism with the girder line, and overlap of outlines inside objAre.
' GetListGirderZz filters elements against the support string stored under key and records each
' accepted outline in AreObjList, ZzListObj and temEleList. IsLineOverAreaGraphy is its reach
' test, and GetGriderKey picks the SupportCol entry to look up.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CadLib.ConstDefine
Imports Graphics2DLib
Imports GraphicsMathLib
Imports RebarEngine
Imports RevitLib

Partial Public Class RebarGriderClass

    ''' <summary>
    ''' Appends allLinkList to templist, removes ids, then removes elements by type rules driven by
    ''' resulstr, the string read from col under key.
    ''' </summary>
    Public Shared Sub DelGirderList(ByVal allLinkList As List(Of Element), ByRef templist As List(Of Element), ByVal m_doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByVal listCol As Collection, ByVal ids As ElementId(), ByVal girderEle As Element, ByVal key As String, ByVal val As String, ByVal col As Collection, ByVal lineObj As GraphicsBlock, ByVal SFYPXQWZZ As String)

        ' Items are appended, so entries already in templist stay and an element can appear twice.
        For Each ele As Element In allLinkList
            templist.Add(ele)
        Next
        If templist Is Nothing Then Exit Sub
        If templist.Count = 0 Then Exit Sub
        Dim delIndex As New List(Of Integer)
        For i As Integer = 0 To templist.Count - 1
            If ids Is Nothing Then Exit For
            If ids.Contains(templist(i).Id) Then
                delIndex.Add(i)
            Else

            End If
        Next
        For k As Integer = delIndex.Count - 1 To 0 Step -1
            templist.RemoveAt(delIndex(k))
        Next
        ' The girder's own structure type decides whether "1" is appended to resulstr.
        Dim sSql As String = RevitDBOClass.GetPropertyValue(girderEle, "结构类型", Func.PubModule.doc)
        Dim resulstr As String = ""
        If col.Contains(key) Then
            resulstr = col(key)

        End If
        ' And binds tighter than OrElse, so "1" is appended when the girder type is "梁" or when
        ' resulstr contains "单向拉".
        If sSql = "梁" AndAlso resulstr.Contains("单向拉") = False AndAlso resulstr.Contains("单向拉") = False _
                OrElse resulstr.Contains("单向拉") Then
            resulstr &= "1"

        End If
        ' Removals are collected and applied after the loop so the index loop over templist stays
        ' valid.
        Dim delList As New List(Of Element)
        For i As Integer = 0 To templist.Count - 1
            Dim objEle As Element = templist(i)
            Dim lhsType As String = RevitDBOClass.GetPropertyValue(objEle, "结构类型", m_doc)
            If lhsType IsNot Nothing AndAlso lhsType <> "" AndAlso lhsType.Equals("柱") = False Then
                Dim objAreGra As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, objEle)
                ' Types in structLineTypeCol are removed whatever resulstr holds.
                If ConstDefine.structLineTypeCol.Contains(lhsType) Then
                    delList.Add(objEle)
                Else
                    ' Contains(val) is a substring test, and "柱圈梁" is removed even when it
                    ' contains val.
                    If lhsType.Contains(val) = False OrElse lhsType = "柱圈梁" Then
                        delList.Add(objEle)
                    Else
                        ' Outside listCol, an element survives only when resulstr contains "1".
                        If listCol.Contains(objEle.Id.ToString) = False AndAlso resulstr.Contains("1") = False Then
                            delList.Add(objEle)
                        Else
                            ' When resulstr holds "1", "2" and "3", the element is kept regardless
                            ' of direction.
                            If resulstr.Contains("1") AndAlso resulstr.Contains("2") AndAlso resulstr.Contains("3") Then
                                Continue For
                            End If
                            If resulstr.Contains("1") AndAlso (resulstr.Contains("2") OrElse SFYPXQWZZ = "否") AndAlso LayerObjectClass.IsParallelObj(lineObj, objAreGra) Then
                                delList.Add(objEle)
                            Else
                                If resulstr.Contains("1") AndAlso resulstr.Contains("3") AndAlso LayerObjectClass.IsParallelObj(lineObj, objAreGra) = False Then
                                    delList.Add(objEle)
                                Else

                                End If
                            End If
                        End If
                    End If
                End If
            Else
                delList.Add(objEle)
            End If
        Next
        ' List.Remove deletes the first matching occurrence only.
        For k As Integer = 0 To delList.Count - 1
            templist.Remove(delList(k))
        Next
    End Sub
    ''' <summary>
    ''' After removing ids, the first pass removes elements whose girder outline overlaps another
    ''' support outline from ZzListObj inside objAre. The second pass resolves overlaps between
    ''' pairs of the remaining elements.
    ''' </summary>
    Public Shared Sub DelGirderList(ByRef templist As List(Of Element), ByVal objAre As GraphicsBlock, ByVal m_doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByVal listCol As Collection, ByVal ids As ElementId(), ByVal girderLineObj As GraphicsBlock, ByVal width As Double, ByVal ZzListObj As Dictionary(Of String, GraphicsBlock))
        If templist Is Nothing Then Exit Sub
        If templist.Count = 0 Then Exit Sub
        Dim delIndex As New List(Of Integer)
        For i As Integer = 0 To templist.Count - 1
            If ids Is Nothing Then Exit For
            If ids.Contains(templist(i).Id) Then
                delIndex.Add(i)
            Else

            End If
        Next
        For k As Integer = delIndex.Count - 1 To 0 Step -1
            templist.RemoveAt(delIndex(k))
        Next
        Dim result As Collection = New Collection
        Dim delList As New List(Of Element)
        For i As Integer = 0 To templist.Count - 1
            Dim objEle As Element = templist(i)
            Dim jkjkk = objEle.Id.ToString
            Dim sSql As String = RevitDBOClass.GetPropertyValue(objEle, "结构类型", m_doc)
            If sSql IsNot Nothing AndAlso sSql <> "" AndAlso sSql.Equals("柱") = False Then
                If structLineTypeCol.Contains(sSql) Then
                    delList.Add(objEle)
                Else
                    ' Elements listed in listCol skip the overlap test and are kept.
                    If listCol.Contains(jkjkk) Then Continue For
                    Dim girderGra As GraphicsBlock = Nothing
                    If result.Contains(jkjkk) Then
                        girderGra = result(jkjkk)
                    Else
                        girderGra = BeamClass.ConstructGirder(m_doc, m_app, objEle, 0)
                        result.Add(girderGra, jkjkk, , )
                    End If
                    ' Compares against every support outline except this element's own. The
                    ' element is removed as soon as one overlap piece touches objAre.
                    For Each pair In ZzListObj
                        Dim key As String = pair.Key
                        Dim tiaojianzzGraphy As GraphicsBlock = pair.Value
                        If key = jkjkk Then
                        Else
                            If OverlayClass.IsOverGraphy(tiaojianzzGraphy, girderGra) Then
                                Dim unions() As UnionBlock = Nothing
                                If OverlayClass.IsOverGraphy(tiaojianzzGraphy, girderGra) Then
                                    OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, tiaojianzzGraphy, girderGra, unions)

                                    Dim i1 As Boolean = False
                                    ' Continue For here moves on to the next ZzListObj pair, not
                                    ' the next element.
                                    If (unions Is Nothing) Then Continue For
                                    If (Not unions Is Nothing) Then
                                        For idx As Integer = 0 To unions.Length - 1
                                            If (OverlayClass.IsOverGraphy(unions(idx), objAre)) Then
                                                i1 = True
                                                Exit For
                                            End If
                                        Next

                                    End If
                                    If i1 = False Then Continue For
                                    Dim dfd As New List(Of String)
                                    If dfd.Contains(jkjkk) Then
                                    Else
                                        dfd.Add(jkjkk)
                                    End If
                                    Dim gjlx As String = ""
                                    If gjlx.Contains(jkjkk) Then
                                    Else
                                        gjlx &= "、" & jkjkk
                                    End If

                                    delList.Add(objEle)
                                    Exit For
                                Else

                                End If
                            Else

                            End If
                        End If

                    Next
                End If
            Else
                delList.Add(objEle)
            End If
        Next
        For k As Integer = 0 To delList.Count - 1
            templist.Remove(delList(k))
        Next
        ' Second pass: delList restarts, and each element i is compared with the later elements j
        ' > i.
        delList = New List(Of Element)
        For i As Integer = 0 To templist.Count - 1
            Dim girderEle As Element = templist(i)
            If delList.Contains(templist(i)) Then Continue For
            If listCol.Contains(girderEle.Id.ToString) Then Continue For

            Dim objAreGra As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, girderEle)

            Dim sSql As String = RevitDBOClass.GetPropertyValue(girderEle, "结构类型", m_doc)

            Dim girderGra As GraphicsBlock = Nothing

            If result.Contains(girderEle.Id.ToString) Then
                girderGra = result(girderEle.Id.ToString)
            Else

                girderGra = BeamClass.ConstructGirder(m_doc, m_app, girderEle, 0)
                result.Add(girderGra, girderEle.Id.ToString, , )
            End If
            Dim parallelFlag As Boolean = False

            parallelFlag = GraphicsMathLib.LayerObjectClass.IsParallelObj(girderLineObj, objAreGra)
            If parallelFlag AndAlso sSql.Contains("墙") = False Then
                delList.Add(girderEle)

            Else
                If parallelFlag Then
                    Continue For
                End If
                Dim girderLinePt As New PointDouble
                Dim girderLinePt2 As New PointDouble
                girderLineObj.GetBegEndPoint(girderLinePt, girderLinePt2)

                ' A wall is removed when both end points of girderLineObj lie on its outline path,
                ' or when both pass the IsVisible test.
                If sSql.Contains("墙") Then
                    If (GraphicsMathLib.OverlayClass.IsOnObjPath(girderGra, girderLinePt) AndAlso GraphicsMathLib.OverlayClass.IsOnObjPath(girderGra, girderLinePt2)) OrElse GraphicsMathLib.LayerObjectClass.IsVisible(girderGra, girderLinePt) AndAlso GraphicsMathLib.LayerObjectClass.IsVisible(girderGra, girderLinePt2) Then
                        delList.Add(girderEle)
                        Continue For
                    End If
                End If

                ' The inner loop stops once girderEle has been marked for removal.
                For j As Integer = i + 1 To templist.Count - 1
                    If delList.Contains(girderEle) Then Exit For
                    If delList.Contains(templist(j)) Then
                        Continue For

                    End If
                    Dim girderEle2 As Element = templist(j)

                    If listCol.Contains(girderEle2.Id.ToString) Then Continue For
                    sSql = RevitDBOClass.GetPropertyValue(girderEle2, "结构类型", m_doc)

                    Dim girderGra2 As GraphicsBlock = Nothing

                    If result.Contains(girderEle2.Id.ToString) Then
                        girderGra2 = result(girderEle2.Id.ToString)
                    Else

                        girderGra2 = BeamClass.ConstructGirder(m_doc, m_app, girderEle2, width)
                        result.Add(girderGra2, girderEle2.Id.ToString, , )
                    End If
                    ' Only overlaps whose pieces touch objAre make one of the pair be removed.
                    If OverlayClass.IsOverGraphy(girderGra, girderGra2) Then
                        Dim unions() As UnionBlock = Nothing
                        OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, girderGra, girderGra2, unions)

                        Dim i1 As Boolean = False
                        If unions IsNot Nothing Then
                            For idx As Integer = 0 To unions.Length - 1
                                If OverlayClass.IsOverGraphy(unions(idx), objAre) Then
                                    i1 = True
                                    Exit For
                                End If
                            Next
                        End If
                        If i1 = False Then Continue For
                        ' When both elements have entries in InsEleHeightCol, the one with the
                        ' greater downHeight is removed. For example, j at 300 against i at 200
                        ' removes j, and equal values remove i.
                        If Not InsEleHeightCol Is Nothing Then
                            If InsEleHeightCol.Contains(templist(i).Id.ToString) AndAlso InsEleHeightCol.Contains((templist(j).Id.ToString)) Then
                                Dim insData As InsDataClass = InsEleHeightCol(templist(j).Id.ToString)
                                Dim downHeight1 As Double = insData.downHeight
                                insData = InsEleHeightCol(templist(i).Id.ToString)
                                Dim downHeight2 = insData.downHeight
                                If downHeight1 > downHeight2 Then
                                    delList.Add(templist(j))
                                Else
                                    delList.Add(templist(i))
                                End If
                            Else
                                Dim gjlx As String = ""
                                If gjlx.Contains(templist(j).Id.ToString) Then
                                Else
                                    gjlx &= "、" & templist(j).Id.ToString
                                End If
                                ' Without height data, girderEle2 is removed when it runs parallel
                                ' to the girder line and is not in listCol; otherwise the choice
                                ' depends on listCol membership below.
                                Dim objAreGra1 As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, girderEle2)
                                If LayerObjectClass.IsParallelObj(girderLineObj, objAreGra1) AndAlso listCol.Contains(girderEle2.Id.ToString) = False Then
                                    delList.Add(girderEle2)
                                Else
                                    If listCol.Contains(girderEle.ToString) AndAlso listCol.Contains(girderEle2.Id.ToString) = True Then
                                    Else
                                        ' If girderEle2 is not in listCol, the earlier element
                                        ' girderEle is removed; otherwise girderEle2 is.
                                        If listCol.Contains(girderEle2.Id.ToString) = False Then
                                            delList.Add(girderEle)
                                        Else
                                            delList.Add(girderEle2)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            Dim gjlx As String = ""
                            If gjlx.Contains(templist(j).Id.ToString) Then
                            Else
                                gjlx &= "、" & templist(j).Id.ToString
                            End If
                            Dim objAreGra1 As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, girderEle2)
                            If LayerObjectClass.IsParallelObj(girderLineObj, objAreGra1) AndAlso listCol.Contains(girderEle2.Id.ToString) = False Then
                                delList.Add(girderEle2)
                            Else

                                If listCol.Contains(girderEle.ToString) AndAlso listCol.Contains(girderEle2.Id.ToString) = True Then
                                Else
                                    If listCol.Contains(girderEle2.Id.ToString) = False Then
                                        delList.Add(girderEle)
                                    Else
                                        delList.Add(girderEle2)
                                    End If
                                End If
                            End If
                        End If

                    End If

                Next
            End If
        Next
        For k As Integer = 0 To delList.Count - 1
            templist.Remove(delList(k))
        Next
    End Sub
    ''' <summary>
    ''' For className "梁", gjlx is looked up first; otherwise className is. If neither is found, the
    ''' ByRef key keeps the caller's value.
    ''' </summary>
    Public Shared Sub GetGriderKey(ByVal className As String, ByRef key As String, ByVal gjlx As String)
        If className = "梁" AndAlso RebarDbUtility.SupportCol.Contains(gjlx) Then
            key = RebarDbUtility.SupportCol(gjlx).ToString
        ElseIf RebarDbUtility.SupportCol.Contains(className) Then
            key = RebarDbUtility.SupportCol(className).ToString
        End If

    End Sub

    ''' <summary>
    ''' Forwards to the main overload below with its arguments reordered.
    ''' </summary>
    Private Shared Sub GetListGirderZz(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal host As Element, ByVal eleList As IList(Of Element), ByVal listCol As Collection, ByRef lineObj As GraphicsBlock, ByVal lineObj1 As GraphicsBlock, ByRef AreObjList As List(Of GriderZZClass), ByRef temEleList As List(Of Element), ByVal isAra As Boolean, ByVal key As String, ByVal className As String, ByVal floorNumber As Integer, ByVal delList As List(Of String), ByVal ZzListObj As Dictionary(Of String, GraphicsBlock))
        GetListGirderZz(doc, app, host, eleList, listCol, lineObj, isAra, key, className, floorNumber, AreObjList, temEleList, delList, ZzListObj)
    End Sub
    ''' <summary>
    ''' Tests whether the girder line reaches the target outline. If it does not, the test is
    ''' retried with the line lengthened by 150; for non-arc targets, a target lying within
    ''' girderWidth of the line is shifted via ByRef so that it does overlap.
    ''' </summary>
    Private Shared Function IsLineOverAreaGraphy(ByVal lineObj As GraphicsBlock, ByVal girderWidth As Double, ByRef TargetObj As GraphicsBlock, ByVal TargetObjIsArc As Boolean) As Boolean
        Dim result As Boolean = OverlayClass.IsLineOverAreaGraphy(lineObj, TargetObj)
        Dim wayBeginPt As New PointDouble
        Dim wayEndPt As New PointDouble
        lineObj.GetBegEndPoint(wayBeginPt, wayEndPt)
        If result = False Then
            ' GetNotOverPart of the extended line against the original gives the extra end pieces.
            ' The first piece that crosses the target is merged with the original end points into
            ' a longer line or arc.
            Dim lineObjExtend As GraphicsBlock = RebarGeometry.ExtendLine(lineObj, 150)
            Dim notOverPartObjs() As GraphicsBlock = Nothing
            Dim barObjs() As GraphicsBlock
            ReDim barObjs(0)
            barObjs(0) = lineObj
            Dim beamPts() As PointDouble
            ReDim beamPts(1)
            beamPts(0) = wayBeginPt
            beamPts(1) = wayEndPt
            OverlayClass.GetNotOverPart(lineObjExtend, barObjs, notOverPartObjs)
            If Not notOverPartObjs Is Nothing Then
                For Each obj As GraphicsBlock In notOverPartObjs
                    If OverlayClass.IsLineOverAreaGraphy(obj, TargetObj) Then
                        ' beamPts grows to four points (original ends plus the piece's ends).
                        ' After OrderArc or OrderLine sorts them, the first and last points span
                        ' the merged extent.
                        ReDim Preserve beamPts(3)
                        obj.GetBegEndPoint(beamPts(2), beamPts(3))
                        If TypeOf lineObj Is ArcBlock Then
                            OverlayClass.OrderArc(beamPts, lineObjExtend)
                            Dim radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(lineObj.DblMbr)
                            Dim pt0 As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(lineObj.DblMbr)
                            Dim angArr() As Double = Nothing
                            OverlayClass.UnionArc(beamPts, pt0, angArr)
                            lineObj = LayerObjectClass.ConstructGraphy(pt0, radius, angArr(0), angArr(angArr.Length - 1))
                        ElseIf TypeOf lineObj Is PolyLineBlock Then
                            Dim extBeginPt As New PointDouble
                            Dim extEndPt As New PointDouble
                            lineObjExtend.GetBegEndPoint(extBeginPt, extEndPt)
                            OverlayClass.OrderLine(beamPts, extBeginPt, extEndPt)
                            lineObj = LayerObjectClass.ConstructGraphy(beamPts(0), beamPts(beamPts.Length - 1))
                        End If
                        Exit For
                    End If
                Next

            End If
            If OverlayClass.IsLineOverAreaGraphy(lineObj, TargetObj) Then
                result = True
            Else
                If TargetObjIsArc = False Then
                    ' Uses the perpendicular from the target's bounding-box centre to the original
                    ' line ends. With a distance d where girderWidth/2 < d ≤ girderWidth, the
                    ' target moves by Round(d + 10 − girderWidth/2). For example, width 300 and d
                    ' 200 give a move of 60.
                    Dim aveX As Double = (TargetObj.DblMbr.XMin + TargetObj.DblMbr.XMax) / 2
                    Dim aveY As Double = (TargetObj.DblMbr.YMin + TargetObj.DblMbr.YMax) / 2
                    Dim centerPt As New PointDouble(aveX, aveY)
                    Dim interLine As New PointDouble
                    interLine = ComponentMath.NormalLineInterSect(centerPt, wayBeginPt, wayEndPt)
                    Dim spLine As GraphicsBlock = LayerObjectClass.ConstructGraphy(centerPt, interLine)
                    If spLine.CalcLen > girderWidth / 2 AndAlso spLine.CalcLen <= girderWidth Then
                        GraphicsMathLib.LayerObjectClass.GetMoveObj(TargetObj, Math.Round(spLine.CalcLen + 10 - girderWidth / 2), ComponentMath.GetLineAngle(interLine, centerPt), TargetObj)
                        result = True
                    End If
                End If
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Collects the elements that the girder line reaches as supports and appends their outlines to
    ''' AreObjList, ZzListObj and temEleList. The host girder's height is used as the outline width.
    ''' </summary>
    Private Shared Sub GetListGirderZz(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal host As Element, ByVal eleList As IList(Of Element), ByVal listCol As Collection, ByRef lineObj As GraphicsBlock, ByVal isAra As Boolean, ByVal key As String, ByVal className As String, ByVal floorNumber As Integer, ByRef AreObjList As List(Of GriderZZClass), ByRef temEleList As List(Of Element), ByVal delList As List(Of String), ByVal ZzListObj As Dictionary(Of String, GraphicsBlock))
        If eleList Is Nothing OrElse eleList.Count = 0 Then Exit Sub
        Dim supportStr As String = ""
        If RebarDbUtility.SupportCol.Contains(key) Then
            supportStr = RebarDbUtility.SupportCol(key)
        End If
        ' These support names are stripped from the list only where a comma follows them, so a
        ' final entry with no trailing comma stays.
        supportStr = supportStr.Replace("墙体,", "").Replace("墙体结合柱,", "").Replace("柱,", "").Replace("柱圈梁,", "").Replace("圈梁,", "")
        ' Appends ",1" so that "1" becomes its own list entry once the string is split.
        If supportStr.Contains("1") Then supportStr &= ",1"
        Dim supportList As List(Of String) = supportStr.Split(","c).ToList
        Dim height As Double = 0
        ' The host's height is used as the outline width for non-parallel elements and as
        ' girderWidth in the reach test.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(doc, host, Nothing, height, Nothing)
        Dim objAreGra As GraphicsBlock = Graphics2D.GetLocationGraphy(doc, app, host)
        Dim hostGirderGra As GraphicsBlock = BeamClass.ConstructGirder(doc, app, host, 0)
        For Each ele As Element In eleList
            Dim propType = RevitDBOClass.GetPropertyValue(ele, "结构类型", doc)
            If propType Is Nothing OrElse propType = "" Then Continue For
            Dim lhsType = propType
            ' Beam-like types are refined by GetTypeNameBeamSub. Any result containing "." &
            ' vbCrLf & "梁" is collapsed to exactly that string so it can match supportList.
            Select Case lhsType
                Case "梁", "基础", "基础梁", "柱圈梁"
                    lhsType = RebarDbClass.GetTypeNameBeamSub(lhsType, floorNumber, ele)
            End Select
            If lhsType.Contains("." & vbCrLf & "梁") Then lhsType = "." & vbCrLf & "梁"
            ' An element passes if its refined or raw type is in supportList, or if its id is in
            ' listCol.
            If supportList.Contains(lhsType) = False AndAlso supportList.Contains(propType) = False AndAlso Not listCol.Contains(ele.Id.ToString) Then
                Continue For
            End If

            Dim isArc As Boolean = False
            Dim objAreGra1 As GraphicsBlock = Nothing
            ' In area mode, floors use their board outline, and other elements use their largest
            ' outline or, failing that, their skew-column top face. isArc is set only in the
            ' non-area branch.
            If isAra Then
                If TypeOf ele Is Floor Then
                    Graphics2D.GetBoardGraphy(doc, app, ele, objAreGra1)
                Else
                    objAreGra1 = Graphics2D.GetMaxGraphy(doc, ele)
                    If objAreGra1 Is Nothing Then
                        objAreGra1 = Graphics2D.GetSkewColumnTopFace(doc, app, ele)
                    End If
                End If

            Else

                Dim objAreGra12 As GraphicsBlock = Graphics2D.GetLocationGraphy(doc, app, ele)
                If Not objAreGra12 Is Nothing Then
                    If TypeOf objAreGra12 Is ArcBlock Then
                        isArc = True
                    End If
                    ' Elements parallel to lineObj get a zero-width outline; others use the host
                    ' height as width.
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(objAreGra12, lineObj) Then
                        objAreGra1 = BeamClass.ConstructGirder(doc, app, ele, 0)
                    Else

                        objAreGra1 = BeamClass.ConstructGirder(doc, app, ele, height)
                    End If
                Else
                    objAreGra1 = BeamClass.ConstructGirder(doc, app, ele, 0)
                End If



            End If
            If objAreGra1 Is Nothing Then Continue For


            ' Elements outside listCol are skipped when GetIsOverGraghy returns True against
            ' temEleList and the host outlines.
            If listCol.Contains(ele.Id.ToString) = False Then
                Dim isOverAreGph = GetIsOverGraghy(doc, app, temEleList, ele, objAreGra1, hostGirderGra, objAreGra)
                If isOverAreGph = True Then
                    Continue For
                End If

            End If
            Dim lineIsOverAreaGraphy As Boolean = IsLineOverAreaGraphy(lineObj, height, objAreGra1, isArc)

            If lineIsOverAreaGraphy = False Then
                Continue For
            End If

            Dim GirderZz As New GriderZZClass
            ' Checked in order: line types give 3, column types 2, column-wall-line types 4, and
            ' anything else 1.
            If structLineTypeCol.Contains(propType) Then
                GirderZz.typeInde = 3
            ElseIf structColumnTypeCol.Contains(propType) Then
                GirderZz.typeInde = 2
            ElseIf structColumnWallLineTypeCol.Contains(propType) Then
                GirderZz.typeInde = 4
            Else
                GirderZz.typeInde = 1
            End If
            GirderZz.eleId = ele.Id.IntegerValue
            GirderZz.areObj = objAreGra1
            ' The loop leaves j equal to Count when no entry has this eleId, so duplicates are not
            ' added. If AreObjList is Nothing, only ZzListObj and temEleList are updated.
            If Not AreObjList Is Nothing Then
                Dim j As Integer = 0
                For j = 0 To AreObjList.Count - 1
                    If AreObjList(j).eleId = GirderZz.eleId Then
                        Exit For
                    End If
                Next
                If j > AreObjList.Count - 1 Then
                    AreObjList.Add(GirderZz)
                End If
            End If
            ' ZzListObj keeps the first outline stored for an id, while temEleList is appended
            ' without a duplicate check.
            If ZzListObj.ContainsKey(ele.Id.ToString) = False Then
                ZzListObj.Add(ele.Id.ToString, objAreGra1)
            End If

            temEleList.Add(ele)


        Next
    End Sub


End Class
