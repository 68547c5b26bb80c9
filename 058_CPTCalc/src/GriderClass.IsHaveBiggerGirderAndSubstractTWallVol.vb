' Works out how a girder meets the walls and other members that cross it, inside a partial
' GriderClass that shares the document (m_doc, m_app), the current girder (curEle) and the girder
' list (colGirder) across its files. IsHaveBiggerGirder checks whether another main girder at a
' shared end point is deeper than a reference girder, or equally deep. The two SubstractTWallVol
' overloads share one pipeline. Crossing elements are turned into plan areas tagged with
' elevations, grouped by elevation, and overlapped with the current girder's area. Only elements
' that also cross it vertically count. The public overload sums plan lengths, and the private one
' sums area times overlap height per category.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.Attributes
Imports System.Collections.ObjectModel
Imports ElevationLib
Imports WPFToolBar
Imports CadLib
Imports CptLib
Imports GraphicsMathLib
Imports System.Math


Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Looks for a main girder other than curGirder and the reference girder that is at least as
    ''' deep and touches the reference girder's end. It returns True with that girder in bigger as
    ''' soon as one is strictly deeper. Equally deep ones raise count and set IsEqual. IsEqual is
    ''' only ever set to True here, so the caller must start it as False.
    ''' </summary>
    Public Function IsHaveBiggerGirder(ByVal crossGirderParam As Collection, ByVal curAreaGraphy As GraphicsBlock, _
                       ByVal curGirder As Element, ByRef bigger As Element, ByRef IsEqual As Boolean, ByRef count As Double) As Boolean
        ' On this early return and the colGirder one below, count, bigger and IsEqual keep
        ' whatever the caller passed in.
        If crossGirderParam Is Nothing OrElse crossGirderParam.Count = 0 Then
            Return False
        End If
        ' crossGirderParam is a 1-based Collection read by position: girder, begin point, end
        ' point, upper and lower absolute heights, depth, and plan area object.
        Dim orgGirder As Element = crossGirderParam(1)
        Dim orgBegPt As PointDouble = crossGirderParam(2)
        Dim orgEndPt As PointDouble = crossGirderParam(3)
        Dim orgupHeight As Integer = crossGirderParam(4)
        Dim orgdownHeight As Integer = crossGirderParam(5)
        Dim orgcurHeight As Integer = crossGirderParam(6)
        Dim orgAreaObj As GraphicsBlock = crossGirderParam(7)
        ' At least two girders are needed, since the current and reference girders are both
        ' skipped in the loop.
        If colGirder Is Nothing OrElse colGirder.Count = 0 OrElse colGirder.Count = 1 Then
            Return False
        End If
        ' The count starts at 1 to include the reference girder, and each equally deep match adds
        ' one.
        count = 1
        Dim m_jdgt As Judgement = New Judgement
        For Each objEle As Element In colGirder
            If objEle.Id = curGirder.Id OrElse objEle.Id = orgGirder.Id Then
                Continue For
            End If
            ' Only girders that Judgement.IsMainGirder accepts can be compared.
            If m_jdgt.IsMainGirder(m_doc, objEle) = False Then
                Continue For
            End If
            Dim upHeight As Integer = 0
            Dim downHeight As Integer = 0
            ' This helper takes the lower height before the upper one; keep that order when
            ' reusing it.
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, objEle, downHeight, upHeight)
            If IsCross(orgupHeight, orgdownHeight, _
                       upHeight, downHeight) = True Then
                Dim perdepth As Integer = 0
                Dim bjdepth As Integer = 0
                MemoryProperDataClass.GetGriderHeight(m_doc, objEle, perdepth, bjdepth, m_app)
                ' A candidate needs a depth of at least the reference depth and a plan area that
                ' overlaps the reference area before its end points are checked.
                If perdepth >= orgcurHeight AndAlso _
                    OverlayClass.IsOverGraphy(ConstructGirderAreaObj(objEle), orgAreaObj) = True Then

                    Dim objlineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, objEle)
                    If objlineObj Is Nothing Then Continue For
                    Dim objBegPt As PointDouble = New PointDouble
                    Dim objEndPt As PointDouble = New PointDouble
                    objlineObj.GetBegEndPoint(objBegPt, objEndPt)

                    ' The end point is only tested when the begin point fails the IsVisible test
                    ' against curAreaGraphy. This means at most one end of the reference girder is
                    ' matched per candidate.
                    If LayerObjectClass.IsVisible(curAreaGraphy, orgBegPt) = True Then
                        If ComponentMath.IsSamePoint(objBegPt, orgBegPt) OrElse _
                            ComponentMath.IsSamePoint(objEndPt, orgBegPt) Then
                            ' With a reference depth of 600, a candidate of 700 returns at once as
                            ' bigger. A candidate of 600 makes count 2 and IsEqual True, and the
                            ' loop goes on.
                            If perdepth > orgcurHeight Then
                                bigger = objEle
                                Return True
                            Else
                                count = count + 1
                                IsEqual = True
                            End If
                        End If
                    ElseIf LayerObjectClass.IsVisible(curAreaGraphy, orgEndPt) = True Then
                        If ComponentMath.IsSamePoint(objBegPt, orgEndPt) OrElse _
                            ComponentMath.IsSamePoint(objEndPt, orgEndPt) Then
                            If perdepth > orgcurHeight Then
                                bigger = objEle
                                Return True
                            Else
                                count = count + 1
                                IsEqual = True
                            End If
                        End If
                    End If

                End If
            End If
        Next
        ' No strictly deeper girder was found, so bigger is left unchanged. The caller reads count
        ' and IsEqual for the equal case.
        Return False
    End Function

    ''' <summary>
    ''' Sums into TWallLen the plan length of crossing wall areas whose class name is one of two
    ''' listed names. Each wall that crosses curEle vertically is also appended to Poleobjs,
    ''' objParam and colTwallSolidElem.
    ''' </summary>
    Public Sub SubstractTWallVol(ByVal colCrossTwall As Collection, _
                        ByRef TWallLen As Double, ByRef Poleobjs() As GraphicsBlock, _
                        ByVal objParam As Collection, ByVal colEndCrossWall As Collection, ByRef colTwallSolidElem As Collection, _
                        ByRef col3DCheckId As Collection)
        ' objParam is passed ByVal, so a Collection created here is not seen by the caller. Items
        ' added to a Collection the caller supplied are seen, and any items it already holds join
        ' the overlap test.
        If objParam Is Nothing Then
            objParam = New Collection
        End If
        If colTwallSolidElem Is Nothing Then
            colTwallSolidElem = New Collection
        End If
        ' TWallLen is reset on every call, unlike the volume accumulators of the private overload.
        TWallLen = 0
        If Not colCrossTwall Is Nothing AndAlso colCrossTwall.Count <> 0 Then
            Dim upHeight As Integer = 0
            Dim downHeight As Integer = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, downHeight, upHeight)

            Dim orgArea As GraphicsBlock = ConstructGirderAreaObj(curEle)
            ' These five names, keyed by themselves, are passed to GetOverObjWithoutRepeat
            ' together with the overlap test.
            Dim colDed As Collection = New Collection
            colDed.Add("宝石蓝", "宝石蓝")
            colDed.Add("广告牌", "广告牌")
            colDed.Add("临街房", "临街房")
            colDed.Add("设备机房", "设备机房")
            colDed.Add("游泳池", "游泳池")
            For Each tWallEle As Element In colCrossTwall
                Dim TWallUpH As Integer = 0
                Dim TWallDownH As Integer = 0
                ' Unlike GetQFAbsoluteUDHeight, this helper takes the upper height first.
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, tWallEle, TWallUpH, TWallDownH)
                If IsCross(upHeight, downHeight, TWallUpH, TWallDownH) = True AndAlso Not GetWallMidlineObj(tWallEle) Is Nothing Then
                    Dim objArea As GraphicsBlock = Nothing
                    ' Walls whose id text is a key in colEndCrossWall get an extended area built
                    ' from their line graphic and the stored value. All other walls use their
                    ' plain wall graphic.
                    If Not colEndCrossWall Is Nothing AndAlso colEndCrossWall.Count > 0 AndAlso _
                        colEndCrossWall.Contains(CStr(tWallEle.Id.IntegerValue)) Then
                        Dim objparamline As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tWallEle)
                        objArea = ConstructExtensionWallAreaObj(tWallEle, objparamline, _
                         colEndCrossWall(CStr(tWallEle.Id.IntegerValue)), Poleobjs)
                    Else
                        objArea = GetWallGraphy(tWallEle)
                    End If
                    ' ReDim Preserve to the old Length grows the array by one. A length of 3
                    ' becomes indices 0 to 3, and the new area goes in slot 3. A Nothing array
                    ' becomes a single slot.
                    If (Poleobjs Is Nothing) Then
                        ReDim Preserve Poleobjs(0)
                    Else
                        ReDim Preserve Poleobjs(Poleobjs.Length)
                    End If
                    Poleobjs(Poleobjs.Length - 1) = objArea

                    Dim twallClass As OverObjClass = New OverObjClass
                    twallClass.obj = objArea
                    twallClass.id = tWallEle.Id.IntegerValue
                    twallClass.upHeight = TWallUpH
                    twallClass.downHeight = TWallDownH
                    objParam.Add(twallClass)

                    colTwallSolidElem.Add(tWallEle)
                End If
            Next

            Dim orgClass As OverObjClass = New OverObjClass
            orgClass.obj = orgArea
            orgClass.upHeight = upHeight
            orgClass.downHeight = downHeight
            orgClass.id = curEle.Id.IntegerValue

            ' Areas are grouped by elevation, and each group is overlapped with the girder area
            ' separately.
            Dim objParamArr As Collection = OrderAreaGraphysByElevation1(objParam)
            If Not objParamArr Is Nothing AndAlso objParamArr.Count > 0 Then
                For Each objColl As Collection In objParamArr
                    Dim resultArr As Collection = Nothing
                    GetOverObjWithoutRepeat(orgClass, Nothing, colDed, objColl, resultArr)
                    If Not resultArr Is Nothing AndAlso resultArr.Count > 0 Then
                        For j As Integer = 1 To resultArr.Count
                            Dim resultClass As OverObjClass = resultArr(j)
                            ' Results with id 0 have no element to look up, so they are skipped.
                            If Not IsDBNull(resultClass.id) AndAlso resultClass.id <> 0 Then
                                Dim tempH As Integer = 0
                                If IsCross(upHeight, downHeight, resultClass.upHeight, resultClass.downHeight, tempH) = True Then
                                    Dim classname As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(resultClass.id)), m_doc)
                                    ' Only these two class names add length. CalcLen is used here,
                                    ' not CalcArea.
                                    If classname = "平板" OrElse classname = "平板-虚" Then
                                        TWallLen = TWallLen + resultClass.obj.CalcLen()
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds, per category, the volume of crossing members that overlap the current girder in plan
    ''' and in height. Each volume is the overlapped area times the shared height. Accumulators are
    ''' not reset, so results add onto the values the caller passes in.
    ''' </summary>
    Private Sub SubstractTWallVol(ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, _
                             ByVal isDedUnparallel As Boolean, _
                            ByVal colCrossYZL As Collection, ByVal colCrossPole As Collection, ByVal colCrossHJD As Collection, _
                           ByVal colCrossTwall As Collection, ByRef yzlVol As Double, ByRef poleVol As Double, ByRef hjdVol As Double, _
                          ByRef TWallVol As Double, ByRef Poleobjs() As CadLib.GraphicsBlock, ByRef poleandtwallParam As Collection, _
                          ByVal colEndCrossWall As Collection, ByRef col3DCheckId As Collection, _
                          ByRef yzqVol As Double, ByVal colCrossYZQ As Collection, _
                          ByRef yzbVol As Double, ByVal colCrossYZB As Collection, _
                          ByRef yzneqVol As Double, ByRef yzzVol As Double, ByVal colCrossYZZ As Collection)
        ' Unlike objParam in the public overload, this Collection is ByRef, so one created here
        ' reaches the caller. It is handed to GetAreaLevelObj.
        If poleandtwallParam Is Nothing Then
            poleandtwallParam = New Collection
        End If
        ' The work runs only if at least one of the seven crossing collections is non-empty.
        If (Not colCrossTwall Is Nothing AndAlso colCrossTwall.Count <> 0) OrElse _
                (Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count <> 0) OrElse _
                (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) OrElse _
                 (Not colCrossHJD Is Nothing AndAlso colCrossHJD.Count <> 0) OrElse _
            (Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count <> 0) OrElse _
        (Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count <> 0) OrElse _
        (Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count <> 0) Then
            Dim upHeight As Integer = 0
            Dim downHeight As Integer = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, downHeight, upHeight)
            Dim orgArea As GraphicsBlock = ConstructGirderAreaObj(curEle)

            ' The three flags and all crossing collections are turned into one list of tagged
            ' areas, and the priority values read below come from this list.
            Dim objParam As List(Of OverObjClass) = GetAreaLevelObj(isDedParallel1, isDedParallel2, _
                isDedUnparallel, colCrossYZL, colCrossPole, colCrossHJD, colCrossTwall, poleandtwallParam, colEndCrossWall, colCrossYZQ, colCrossYZB, colCrossYZZ)

            Dim objParamArr As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(objParam)
            Dim orgClass As OverObjClass = New OverObjClass
            orgClass.obj = orgArea
            orgClass.upHeight = upHeight
            orgClass.downHeight = downHeight
            orgClass.id = curEle.Id.IntegerValue
            If Not objParamArr Is Nothing AndAlso objParamArr.Count > 0 Then
                For Each objColl As List(Of OverObjClass) In objParamArr
                    Dim resultArr As List(Of OverObjClass) = Nothing
                    GetOverObjWithoutRepeat(orgClass, objColl, resultArr)
                    If Not resultArr Is Nothing AndAlso resultArr.Count > 0 Then
                        For Each resultClass As OverObjClass In resultArr
                            If Not IsDBNull(resultClass.id) AndAlso resultClass.id <> 0 Then
                                Dim tempH As Integer = 0
                                ' The height written into tempH is used as the shared height that
                                ' multiplies the overlapped area.
                                If IsCross(upHeight, downHeight, resultClass.upHeight, resultClass.downHeight, tempH) = True Then
                                    Dim classname As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(resultClass.id)), m_doc)
                                    ' The priority picks the accumulator: 5, 2 and 3 each map to
                                    ' one total, and 1 is split by class name. An area of 0.2 with
                                    ' tempH of 300 adds 60 to the chosen total.
                                    If resultClass.priority = 5 Then
                                        TWallVol = TWallVol + resultClass.obj.CalcArea() * tempH
                                    ElseIf resultClass.priority = 2 Then
                                        poleVol = poleVol + resultClass.obj.CalcArea() * tempH
                                    ElseIf resultClass.priority = 3 Then
                                        hjdVol = hjdVol + resultClass.obj.CalcArea() * tempH
                                    ElseIf resultClass.priority = 1 Then
                                        ' A priority-1 result whose class name is not one of the
                                        ' listed names adds no volume, but it is still recorded
                                        ' below.
                                        If classname = "一止线" Then
                                            yzlVol = yzlVol + resultClass.obj.CalcArea() * tempH
                                        ElseIf classname = "一驳线" OrElse classname = "一驳线(虚)" Then
                                            yzqVol = yzqVol + resultClass.obj.CalcArea() * tempH
                                        ElseIf classname = "一板线" Then
                                            yzbVol = yzbVol + resultClass.obj.CalcArea() * tempH
                                        ElseIf classname = "一U" Then
                                            yzneqVol = yzneqVol + resultClass.obj.CalcArea() * tempH
                                        ElseIf classname = "一坡" Then
                                            yzzVol = yzzVol + resultClass.obj.CalcArea() * tempH
                                        End If
                                    End If
                                    ' col3DCheckId is used without a Nothing check, so the caller
                                    ' must supply it. The id doubles as the key, which prevents
                                    ' duplicates.
                                    If Not col3DCheckId.Contains(resultClass.id) Then
                                        col3DCheckId.Add(resultClass.id, resultClass.id)
                                    End If
                                    ' Every result that crosses vertically is appended to
                                    ' Poleobjs, whatever its category, using the same grow-by-one
                                    ' pattern as the public overload.
                                    If (Poleobjs Is Nothing) Then
                                        ReDim Preserve Poleobjs(0)
                                    Else
                                        ReDim Preserve Poleobjs(Poleobjs.Length)
                                    End If
                                    Poleobjs(Poleobjs.Length - 1) = resultClass.obj
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End If

    End Sub
End Class
