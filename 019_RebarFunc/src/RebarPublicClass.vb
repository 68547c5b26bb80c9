' Static helpers for rebar work that turn Revit girders into 2D outlines and 3D corner points.
' They cover section-type and class-name lookups, trimming a girder's plan centreline against the
' columns and framing that overlap it, and building the top and bottom face corners of straight
' and arc girders into a NewGriderInfo. GetGirderAndPoleOver and GetPoleAndGirder call each other
' and share two caller-owned records: a Collection of trimmed lines keyed by element id string,
' and a list of visited ids. GetUpDownFace drives GetMidLineCurve and then GetGirderUpDownXYZ,
' which relies on GetUpDownPlanarFace, GetPlanarFaceCenter and NormalParallel. Model lengths in
' feet are turned into millimetres by multiplying by 304.8.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports RevitCXConversionLib
Imports RevitLib.ViewOperation
Imports RevitLib
Imports GraphicsMathLib
Imports ElevationLib
Imports Autodesk.Revit.DB.Architecture
Imports ElevationLib.MemoryProperDataClass
Imports Graphics2DLib
Imports CxGeometryLib
''' <summary>
''' Every member is Shared and the class keeps no fields, so all state, such as the document, caches
''' and visited lists, comes in through parameters or the shared PubModule values.
''' </summary>
Public Class RebarPublicClass

    ''' <summary>
    ''' Returns the section type string that SameGraphyClass.GetJMType works out from the element's
    ''' full 2D graphic; when Graphics2D.GetGraphy reports failure the result is "" rather than
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetSection(ByVal doc As Document, ByVal ele As Element) As String
        Dim getTempobj As CadLib.GraphicsBlock = Nothing
        If Graphics2D.GetGraphy(doc, doc.Application, ele, getTempobj) = False Then Return ""
        Dim JMType As String = GraphicsMathLib.SameGraphyClass.GetJMType(getTempobj)
        Return JMType
    End Function
    Public Shared Function GetDisplayClassName(ele As Element, doc As Document) As String
        ''//获取梁种类
        Dim eleType As Element = doc.GetElement(ele.GetTypeId)
        ' The class name is read from the element's type element, not the instance, which is the
        ' difference from GetClassName below; both read through RevitDBOClass.GetPropertyValue,
        ' each with its own property key.
        Dim typeClassName As String = RevitDBOClass.GetPropertyValue(eleType, ConstLinkStringClass.TypeClassName, doc)
        Return typeClassName
    End Function
    Public Shared Function GetClassName(ele As Element, doc As Document) As String
        ''//获取梁种类
        Dim className As String = RevitDBOClass.GetPropertyValue(ele, ConstLinkStringClass.ElementClass, doc)
        Return className
    End Function

    Public Shared Function GetGirderJMXZ(m_doc As Document, ele As Element) As String
        ' Same idea as GetSection, but this classifies the girder's section-area graphic; a girder
        ' with no such graphic gives "".
        Dim tempobj As GraphicsBlock = Graphics2D.GetGirderSectionAreaGraphy(m_doc, ele)
        If tempobj Is Nothing Then Return ""

        Dim JMType As String = GraphicsMathLib.SameGraphyClass.GetJMType(tempobj)
        Return JMType

    End Function
    ''获取横梁上面的柱子
    Public Shared Sub GetGirderAndPoleOver(ByVal CadObj As CadCore, ByVal poleList As List(Of Element),
       ByVal eleIdList As List(Of ElementId), ByVal girderEle As Element,
        ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByRef tempobj As GraphicsBlock,
        ByVal girderList As List(Of ElementId), ByVal beamObj As GraphicsBlock, ByRef byBeamList As List(Of ElementId), ByRef col As Collection, b As Boolean)

        ' Results are memoised per girder in col under the id string, so a girder already trimmed
        ' hands back its stored line at once. byBeamList then stops the same girder being
        ' processed twice in one pass, which also keeps the mutual recursion with GetPoleAndGirder
        ' from looping. The second early return leaves tempobj as the caller passed it.
        If (col.Contains(girderEle.Id.ToString)) Then
            tempobj = col.Item(girderEle.Id.ToString)
            Return
        End If
        If byBeamList.Contains(girderEle.Id) Then Return
        byBeamList.Add(girderEle.Id)


        ''//先算出横梁的中心线 
        Dim tempGirderObj As CadLib.GraphicsBlock = Graphics2D.GetLocationGraphy(doc, app, girderEle)
        Dim pO As New PointDouble

        Dim pE As New PointDouble
        Dim pl As New PointDouble
        Dim pr As New PointDouble
        ' pO and pE are the girder's plan centreline ends, and GetLocationLeftAndRight orders them
        ' into a left point pl and a right point pr. These two points are the only state the pole
        ' loop moves: each overlapping column or framing member can pull pl or pr to its own edge,
        ' and the final line from pl to pr becomes tempobj.
        tempGirderObj.GetBegEndPoint(pO, pE)
        Call RebarGeometry.GetLocationLeftAndRight(pO, pE, pl, pr)

        ' angle is fixed from the untrimmed centreline and is reused for every probe extension
        ' below, so moving pl or pr never changes the direction of the probe lines.
        Dim angle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pl, pr)
        Dim GirderHeight As Double = 0 ''//梁变截面提取的最大宽度
        ' The third argument is passed as 0 and GirderHeight receives the value. Half of it is the
        ' outline size given to crossing framing members, and the full value is part of the offset
        ' limit checked after the loop.
        Call MemoryProperDataClass.GetGriderHeight(doc, girderEle, 0, GirderHeight)
        Dim eleList As New List(Of Element)
        Dim poleMbrList As New List(Of GraphicsBlock)
        For i As Integer = 0 To poleList.Count - 1
            ' Elements named in eleIdList are never treated as supports here. The class is read
            ' from the type element: column classes use their full 2D graphic, structural framing
            ' gets an outline only when its centreline crosses this girder's centreline, and every
            ' other class is skipped.
            If eleIdList.Contains(poleList.Item(i).Id) Then Continue For
            Dim curEle As Element = poleList.Item(i)
            Dim curObj As GraphicsBlock = Nothing
            Dim className As String = RevitLib.RevitDBOClass.GetPropertyValue(doc.GetElement(curEle.GetTypeId()), ConstLinkStringClass.ElementClass, doc)
            If className.Contains(LJStringClass.BeamCol) Then
                Graphics2D.GetGraphy(doc, app, curEle, curObj)
            ElseIf className.Contains(LJStringClass.StructuralFraming) Then
                Dim curLineObj As GraphicsBlock = Graphics2D.GetLocationGraphy(doc, app, curEle)
                If curLineObj Is Nothing Then Continue For
                Dim bXZPO As New PointDouble
                Dim bXZPE As New PointDouble
                ' bXZPO and bXZPE are read from the untrimmed girder centreline on every pass, so
                ' this crossing test ignores any trimming already applied to pl and pr.
                tempGirderObj.GetBegEndPoint(bXZPO, bXZPE)

                Dim pO2 As New PointDouble
                Dim pE2 As New PointDouble
                curLineObj.GetBegEndPoint(pO2, pE2)

                If Not ComponentMath.IsLineChLine(bXZPO, bXZPE, pO2, pE2) Then Continue For
                curObj = BeamClass.ConstructGirder(doc, app, curEle, GirderHeight * 0.5)
                Dim isOverObjMBR As Boolean = False
                ' A framing outline that overlaps any support already accepted in poleMbrList is
                ' dropped, so two members occupying the same spot do not both trim the girder.
                For Each mbrObj As GraphicsBlock In poleMbrList
                    isOverObjMBR = GraphicsMathLib.OverlayClass.IsOverGraphy(mbrObj, curObj)
                    If isOverObjMBR Then Exit For
                Next
                If isOverObjMBR Then Continue For
            Else
                Continue For
            End If
            If curObj Is Nothing Then Continue For
            Dim ObjList() As GraphicsBlock = Nothing
            Dim SQPO As New PointDouble
            Dim SQPE As New PointDouble
            Dim XQPO As New PointDouble
            Dim XQPE As New PointDouble
            Dim isOverBegLine As Boolean = False
            Dim isOverEndLine As Boolean = False
            ' Left end: the support counts when pl lies inside its graphic or on its outline. A
            ' probe line from the point 5000 along angle from pl to pr is overlaid on the support,
            ' and for each returned piece pl is set to whichever piece end lies farther from pr;
            ' with several pieces the last one decides. The support is then recorded in
            ' poleMbrList and, once, in byBeamList and eleList.
            If GraphicsMathLib.LayerObjectClass.IsVisible(curObj, pl) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(curObj, pl) Then
                If isOverBegLine = False Then
                    ObjList = Nothing

                    Dim newpPO As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(pl, angle, 5000)

                    Dim newobj As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(newpPO, pr)
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(CadObj, newobj, curObj, ObjList)
                    If Not ObjList Is Nothing Then
                        For j As Integer = 0 To ObjList.Length - 1
                            ObjList(j).GetBegEndPoint(SQPE, SQPO)
                            Dim newobj1 As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(SQPE, pr)
                            Dim newobj2 As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(SQPO, pr)
                            If newobj1.CalcLen > newobj2.CalcLen Then pl = SQPE Else pl = SQPO
                        Next
                        isOverBegLine = True
                    End If
                    poleMbrList.Add(curObj)
                    If Not byBeamList.Contains(curEle.Id) Then
                        byBeamList.Add(curEle.Id)
                        eleList.Add(curEle)
                    End If
                End If
            End If
            ' The right end mirrors the left. The probe runs from the possibly updated pl to the
            ' point GetExtendPt gives with -3000 from pr, and pr is set to the piece end farther
            ' from pl. A support touching both ends enters eleList once because byBeamList is
            ' checked first.
            If GraphicsMathLib.LayerObjectClass.IsVisible(curObj, pr) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(curObj, pr) Then
                If isOverEndLine = False Then
                    Dim newpnr As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(pr, angle, -3000)
                    Dim newobj2 As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pl, newpnr)
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(CadObj, newobj2, curObj, ObjList)

                    If ObjList IsNot Nothing Then
                        For j As Integer = 0 To ObjList.Length - 1
                            ObjList(j).GetBegEndPoint(SQPE, SQPO)

                            Dim obj1 As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(SQPE, pl)
                            Dim obj2 As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(SQPO, pl)
                            If obj1.CalcLen > obj2.CalcLen Then pr = SQPE Else pr = SQPO
                        Next
                        isOverEndLine = True
                    End If
                    poleMbrList.Add(curObj)
                    If Not byBeamList.Contains(curEle.Id) Then
                        byBeamList.Add(curEle.Id)
                        eleList.Add(curEle)
                    End If
                End If
            End If

        Next

        ' tempobj is rebuilt from the final pl and pr, but it is cached in col only in the
        ' parallel case below; a non-parallel result goes back through the ByRef parameter without
        ' being memoised.
        tempobj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pl, pr)
        ''//柱子跟梁平行
        If GraphicsMathLib.LayerObjectClass.IsParallelObj(tempobj, beamObj) Then
            pE = New PointDouble
            pO = New PointDouble
            Dim pe1 As New PointDouble
            Dim po1 As New PointDouble
            tempobj.GetBegEndPoint(pe1, po1)
            beamObj.GetBegEndPoint(pE, pO)
            ' For a line parallel to beamObj, normalPoNear is found by NormalLineInterSect from
            ' the beam point pE and this line's ends. tempLen is what ComponentMath.GetPtToLine
            ' measures between that point and the beam line through pO and pE.
            Dim normalPoNear As PointDouble = ComponentMath.NormalLineInterSect(pE, pe1, po1)
            Dim tempLen As Double = ComponentMath.GetPtToLine(pO, pE, normalPoNear)
            Dim GirderHeight2 As Double = 0 ''//梁变截面提取的最大宽度
            Call MemoryProperDataClass.GetGriderHeight(doc, girderEle, 0, GirderHeight2)
            ' Both sides are rounded to integers before comparing. For example, tempLen 599.6 with
            ' both heights 300 becomes 600 against 300 + 300; 600 is not greater than 600, so the
            ' line is moved by tempLen toward pO. GirderHeight2 comes from the same call as
            ' GirderHeight, so the limit is twice that value.
            If Not (CInt(tempLen) > CInt(GirderHeight2) + CInt(GirderHeight)) Then
                tempobj = GraphicsMathLib.LayerObjectClass.GetMoveObj(tempobj, Math.Round(tempLen, 5), pO)
            End If

            If col.Contains(girderEle.Id.ToString) = False Then col.Add(tempobj, girderEle.Id.ToString)
        End If
        ''//还需要筛选
        If b = False Then
            If girderList.Count > 1 Then
                Call GetPoleAndGirder(eleList, tempobj, girderList, doc, app, col, girderEle, beamObj, byBeamList)
            End If
        End If

    End Sub
    Private Shared Sub GetPoleAndGirder(ByVal listPole As List(Of Element), ByRef tempObj As GraphicsBlock, ByVal girderList As List(Of ElementId), ByVal m_doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByRef col As Collection, ByVal girderEle As Element, ByVal curobj As GraphicsBlock, ByRef byBeamList As List(Of ElementId))
        ' Takes every support accepted on the girder and finds the elements touching it
        ' (LinkStringTable3, tolerance 10) that are other unprocessed girders from girderList.
        ' Each such neighbour is trimmed through a nested GetGirderAndPoleOver, then either offset
        ' like a parallel line or cut, together with tempObj, back to their crossing point.
        ' tempObj is ByRef, so the caller's girder line can be shortened here.
        For i As Integer = 0 To listPole.Count - 1

            Dim eleList As List(Of Element) = FilterElementClass.GetIntersectElements(m_doc,
                                                                                      listPole.Item(i),
                                                                                      ConstLinkStringClass.LinkStringTable3,
                                                                                      10)
            For Each interGirder As Element In eleList
                ' Skips the girder being processed, girders already cached in col, girders already
                ' visited, and anything outside girderList.
                If interGirder.Id = girderEle.Id Then Continue For
                If col.Contains(interGirder.Id.ToString) Then Continue For
                If byBeamList.Contains(interGirder.Id) Then Continue For
                If girderList.Contains(interGirder.Id) = False Then Continue For
                ' The neighbour's candidate supports are gathered under two table keys and
                ' combined. Duplicates between the two queries are not removed here, but the
                ' visited-list check inside GetGirderAndPoleOver adds each support to eleList
                ' once.
                Dim poleList As List(Of Element) = FilterElementClass.GetIntersectElements(
                                                                                  m_doc,
                                                                                  interGirder, ConstLinkStringClass.LinkStringTable2,
                                                                                  10)
                poleList.AddRange(FilterElementClass.GetIntersectElements(
                                                                                  m_doc,
                                                                                  interGirder, ConstLinkStringClass.LinkStringTable3,
                                                                                  10))
                Dim GirderObj As CadLib.GraphicsBlock = Nothing
                ' girderList is also passed as eleIdList, so no girder in the list can act as a
                ' support of another, and b = True stops this nested call from recursing back
                ' here. curobj, the original beam, stays the reference for the parallel test.
                GetGirderAndPoleOver(GraphicsMathLib.PubModule.CadObj, poleList, girderList, interGirder, m_doc, m_app, GirderObj, girderList, curobj, byBeamList, col, True)
                ''//判断是否跟梁平行
                If LayerObjectClass.IsParallelObj(GirderObj, curobj) Then
                    Dim girdertempLen As Double = 0
                    Call MemoryProperDataClass.GetGriderHeight(m_doc, interGirder, 0, girdertempLen)  '''的宽度
                    Dim peGirder As New PointDouble
                    Dim poGirder As New PointDouble
                    Dim pe1Girder As New PointDouble
                    Dim po1Girder As New PointDouble
                    GirderObj.GetBegEndPoint(pe1Girder, po1Girder)
                    curobj.GetBegEndPoint(peGirder, poGirder)
                    Dim normalPoNear As PointDouble = ComponentMath.NormalLineInterSect(peGirder, pe1Girder, po1Girder)
                    Dim tempLen As Double = ComponentMath.GetPtToLine(poGirder, peGirder, normalPoNear)
                    Dim girdertempLen2 As Double = 0
                    Call MemoryProperDataClass.GetGriderHeight(m_doc, girderEle, 0, girdertempLen2)  '''的宽度
                    ' This is the same limit as in GetGirderAndPoleOver, but here the sum is the
                    ' neighbour's height plus the original girder's height, both rounded to
                    ' integers before comparing.
                    If Not (CInt(tempLen) > CInt(girdertempLen2) + CInt(girdertempLen)) Then
                        GirderObj = GraphicsMathLib.LayerObjectClass.GetMoveObj(GirderObj, Math.Round(tempLen, 5), poGirder)
                    End If
                    If col.Contains(interGirder.Id.ToString) = False Then col.Add(GirderObj, interGirder.Id.ToString)
                Else
                    Dim po As New PointDouble
                    Dim pe As New PointDouble
                    tempObj.GetBegEndPoint(pe, po)
                    Dim po1 As New PointDouble
                    Dim pe1 As New PointDouble
                    GirderObj.GetBegEndPoint(pe1, po1)
                    ' Non-parallel case: poNear is where the two infinite lines meet. The segments
                    ' are trimmed only when poNear lies on both of them, each to its longer part
                    ' from poNear; for example, a 6000 long tempObj crossed 1000 from pe keeps the
                    ' 5000 piece from poNear to po.
                    Dim poNear As PointDouble = ComponentMath.GetTowLineIntersecPt(pe, po, pe1, po1)
                    If ComponentMath.IsOnSect(poNear, pe, po) AndAlso ComponentMath.IsOnSect(poNear, pe1, po1) Then

                        Dim obj1 As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(poNear, pe)
                        Dim obj2 As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(poNear, po)
                        If obj1.CalcLen > obj2.CalcLen Then tempObj = obj1 Else tempObj = obj2
                        obj1 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(poNear, pe1)
                        obj2 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(poNear, po1)
                        If obj1.CalcLen > obj2.CalcLen Then GirderObj = obj1 Else GirderObj = obj2

                    End If
                    ' The neighbour is cached even when the segments do not cross, and it is added
                    ' to byBeamList here. In the parallel branch the nested call has already put
                    ' it in that list.
                    If col.Contains(interGirder.Id.ToString) = False Then col.Add(GirderObj, interGirder.Id.ToString)
                    byBeamList.Add(interGirder.Id)
                End If

            Next
        Next
    End Sub
    '获取线或弧
    Public Shared Sub GetLineOrArc(ByVal line As Curve, ByRef reLine As GraphicsBlock)

        ''开始创建弧
        If TypeOf line Is Arc Then
            ' The arc's end parameters are treated as radians and converted to degrees for the 2D
            ' arc, and the radius goes from feet to millimetres. A curve that is neither Arc nor
            ' Line leaves reLine as it was.
            Dim tempArc As Arc = line
            Dim begAngle As Double = tempArc.GetEndParameter(0)
            begAngle = begAngle / Math.PI * 180
            Dim endAngle As Double = tempArc.GetEndParameter(1)
            endAngle = endAngle / Math.PI * 180
            Dim tempPO As PointDouble = TransformGraphy.XYToPointDouble(tempArc.Center)
            Dim R As Double = tempArc.Radius * 304.8
            reLine = GraphicsMathLib.LayerObjectClass.ConstructGraphy(tempPO, R, begAngle, endAngle)
        ElseIf TypeOf line Is Line Then
            Dim lineTempO As PointDouble = TransformGraphy.XYToPointDouble(line.GetEndPoint(0))
            Dim lineTempE As PointDouble = TransformGraphy.XYToPointDouble(line.GetEndPoint(1))
            reLine = GraphicsMathLib.LayerObjectClass.ConstructGraphy(lineTempO, lineTempE)
        End If
    End Sub
    Public Shared Function GetClassNameList(ByVal className As String, ByVal canNameCol As Collection, ByVal SupportCol As Collection) As List(Of String)
        ' Builds the list of class names linked to className. The first part comes from
        ' canNameCol; Framing has no entry of its own and is expanded into the FramingHH, BeamHH
        ' and LjbtBeamHH entries plus cstrBeam. SupportCol adds more names the same way, with
        ' mrightBeamCol expanding to its slope entries. Collection.Item raises an error for a
        ' missing key, so those expansion keys must exist in both collections.
        Dim tempstr As String = ""
        If canNameCol.Contains(className) Then
            tempstr = canNameCol.Item(className).ToString
        ElseIf className = LJStringClass.Framing Then
            tempstr = canNameCol.Item(LJStringClass.FramingHH).ToString
            tempstr += ConstIntString.StrColon & canNameCol.Item(LJStringClass.BeamHH).ToString
            tempstr += ConstIntString.StrColon & canNameCol.Item(LJStringClass.LjbtBeamHH).ToString
            tempstr += GirderPropertyClass.cstrBeam
        End If
        If SupportCol.Contains(className) Then
            tempstr += ConstIntString.StrColon & SupportCol.Item(className).ToString
        ElseIf className = LJStringClass.Framing Then
            tempstr += ConstIntString.StrColon & SupportCol.Item(LJStringClass.FramingHH).ToString
            tempstr += ConstIntString.StrColon & SupportCol.Item(LJStringClass.BeamHH).ToString
            tempstr += ConstIntString.StrColon & SupportCol.Item(LJStringClass.LjbtBeamHH).ToString
            tempstr += GirderPropertyClass.cstrBeam
        ElseIf className = LJStringClass.mrightBeamCol Then
            tempstr += ConstIntString.StrColon & SupportCol.Item(LJStringClass.slope).ToString
            tempstr += ConstIntString.StrColon & SupportCol.Item(LJStringClass.slopeArea).ToString
        End If
        ' Marker substrings from ConstIntString are stripped before splitting. ajcol14 is appended
        ' whenever ajcol1 appears anywhere in the text, and className itself is added last, so it
        ' is in the result even when neither collection knows it.
        tempstr = tempstr.Replace(ConstIntString.StrHBZ2, "")
        tempstr = tempstr.Replace(ConstIntString.parenthesesRight, "")
        tempstr = tempstr.Replace(ConstIntString.parenthesesLeft, "")
        tempstr = tempstr.Replace(ConstIntString.lineStr, "")
        tempstr = tempstr.Replace(ConstIntString.cPlusStr, "")
        If tempstr.Contains(LJStringClass.ajcol1) Then tempstr += LJStringClass.ajcol14
        tempstr += ConstIntString.StrColon & className

        ' The text is split on commas, and Distinct keeps the first copy of each name in order, so
        ' a name listed by both collections appears once.
        Dim tempList As List(Of String) = tempstr.Split(","c).ToList
        tempList = tempList.Distinct.ToList
        Return tempList
    End Function
    Public Shared Function GetAllLinkClassName(Str As String) As String
        ' Maps a variant class name to the group name that GetClassNameList expands. The slope
        ' names fold to mrightBeamCol, the three framing names to Framing and ajcol15 to ajcol1,
        ' while two other sets map to fixed literal group names. Unmatched names come back
        ' unchanged, and Nothing or empty input returns "".
        If Str Is Nothing OrElse Str = "" Then Return ""
        Select Case Str
            Case LJStringClass.ajRBeam1, LJStringClass.StrCol, LJStringClass.ajRBeam2 : Str = "梁保护层"
            Case LJStringClass.SlsceFrame, LJStringClass.SlsceFrameHH : Str = "集水坑横梁"
            Case LJStringClass.slope, LJStringClass.slopeArea : Str = LJStringClass.mrightBeamCol
            Case LJStringClass.FramingHH, LJStringClass.BeamHH, LJStringClass.LjbtBeamHH : Str = LJStringClass.Framing
            Case LJStringClass.ajcol15 : Str = LJStringClass.ajcol1
        End Select
        Return Str
    End Function
    ''判断上下线是否相交
    ''上线部分在下线两侧的处理
    Public Shared Function IsCross(ByVal upheight1 As Double, ByVal downHeight1 As Double, ByVal upheight2 As Double, ByVal downHeight2 As Double, ByRef CrossHeight As Double) As Boolean
        ' Tests whether two vertical ranges, each given as a top and a bottom, overlap, using a
        ' 0.0001 tolerance on comparisons, and returns the overlap depth in CrossHeight: the lower
        ' top minus the higher bottom. Example: range 1 from 4 to 10 and range 2 from 2 to 8 take
        ' the first branch; 8 > 4, so they cross, and 4 > 2 gives CrossHeight = 8 - 4 = 4. A lower
        ' top at or below the other range's bottom returns False with CrossHeight 0.
        CrossHeight = 0
        If upheight1 - 0.0001 > upheight2 Then
            If upheight2 - 0.0001 > downHeight1 Then
                If downHeight1 - 0.0001 > downHeight2 Then
                    CrossHeight = upheight2 - downHeight1
                Else
                    CrossHeight = upheight2 - downHeight2
                End If
                Return True
            Else
                Return False
            End If
        ElseIf upheight1 + 0.0001 < upheight2 Then
            If upheight1 - 0.0001 > downHeight2 Then
                If downHeight1 - 0.0001 > downHeight2 Then
                    CrossHeight = upheight1 - downHeight1
                Else
                    CrossHeight = upheight1 - downHeight2
                End If
                Return True
            Else
                Return False
            End If
        End If
        ' Reached only when the two tops match within tolerance. This case always reports a
        ' crossing, and CrossHeight is the shared top minus the higher of the two bottoms.
        If downHeight1 - 0.0001 >= downHeight2 Then
            CrossHeight = upheight1 - downHeight1
        Else
            CrossHeight = upheight2 - downHeight2
        End If
        Return True
    End Function

    '获取横梁上下表面XYZ
    Public Shared Sub GetUpDownFace(ByVal m_doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByVal gInfo As NewGriderInfo, ByRef Upfaces As Collection, ByRef Downfaces As Collection)
        ' Both outputs are replaced with new collections first, so a girder info without an
        ' element yields two empty collections instead of stale data.
        Upfaces = New Collection()
        Downfaces = New Collection()
        If gInfo.Obj.element Is Nothing Then Exit Sub
        ' Corner points are computed on demand: if either top begin corner is missing, the midline
        ' and curve are filled and the full corner set is rebuilt. If that rebuild exits early,
        ' the points remain Nothing and are still placed in the lists.
        If gInfo.GirderMidLineInfo.XYZ_UpLeftBeg Is Nothing Or gInfo.GirderMidLineInfo.XYZ_UpRightBeg Is Nothing Then
            Call GetMidLineCurve(m_doc, m_app, gInfo.Obj.element, gInfo.GirderMidLine, gInfo.GirderMidLineAngle, gInfo.GirderCurve)
            Call GetGirderUpDownXYZ(m_doc, m_app, gInfo.Obj.element, gInfo)
        End If


        ' Each collection holds one list of four corners in loop order (left-begin, left-end,
        ' right-end, right-begin), so consecutive points trace the face outline around the girder.
        Dim listUps As New List(Of XYZ)
        listUps.Add(gInfo.GirderMidLineInfo.XYZ_UpLeftBeg)
        listUps.Add(gInfo.GirderMidLineInfo.XYZ_UpLeftEnd)
        listUps.Add(gInfo.GirderMidLineInfo.XYZ_UpRightEnd)
        listUps.Add(gInfo.GirderMidLineInfo.XYZ_UpRightBeg)
        Upfaces.Add(listUps)
        Dim listdowns As New List(Of XYZ)
        listdowns.Add(gInfo.GirderMidLineInfo.XYZ_DownLeftBeg)
        listdowns.Add(gInfo.GirderMidLineInfo.XYZ_DownLeftEnd)
        listdowns.Add(gInfo.GirderMidLineInfo.XYZ_DownRightEnd)
        listdowns.Add(gInfo.GirderMidLineInfo.XYZ_DownRightBeg)
        Downfaces.Add(listdowns)

    End Sub
    ''' <summary>
    ''' Fills gInfo with the girder's top and bottom corner points, face normals, per-end heights
    ''' and widths, the down-to-up ratio and a centre curve through the section centres. It needs
    ''' gInfo.GirderCurve, so GetMidLineCurve must run first; a missing curve, or one that is
    ''' neither Line nor Arc, leaves gInfo unchanged. Heights come from intersecting lines through
    ''' the curve ends with the girder's top and bottom planar faces, with a bounding-box fallback
    ''' when those faces are not found.
    ''' </summary>
    Public Shared Sub GetGirderUpDownXYZ(ByVal m_doc As Document,
                                         ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element,
                                         ByRef gInfo As NewGriderInfo)

        Dim tempGirderCurve As Curve = gInfo.GirderCurve
        If tempGirderCurve Is Nothing Then Exit Sub
        If TypeOf tempGirderCurve Is Line Then
            Dim tempCosAngleXS As Double = 1
            ' tempCosAngleXS starts at 1 and is changed by GetGirderXSValue only for a noticeable
            ' tilt.
            Call GetGirderXSValue(m_doc, m_app, elm, tempCosAngleXS)
            Dim BegPoint As XYZ = (CType(tempGirderCurve, Line)).GetEndPoint(0)
            Dim EndPoint As XYZ = (CType(tempGirderCurve, Line)).GetEndPoint(1)
            ' LeftPoint and RightPoint sit one internal unit (a foot) inside each end along the
            ' unit Direction. They are the second probe positions, tried when the lines through
            ' the exact ends miss a face.
            Dim LeftPoint As XYZ = BegPoint + (CType(tempGirderCurve, Line)).Direction
            Dim RightPoint As XYZ = EndPoint - (CType(tempGirderCurve, Line)).Direction
            ' GirderHeight and GirderWidth are filled from the element's data. They serve as the
            ' fallback and the cap for the measured heights below and are compared with millimetre
            ' values.
            Call MemoryProperDataClass.GetGriderHeight(m_doc, elm, gInfo.GirderHeight, gInfo.GirderWidth, m_app)  '''提取的宽度
            Dim LeftUpSection As XYZ = Nothing
            Dim LeftDownSection As XYZ = Nothing
            Dim LeftDownPoint As XYZ = Nothing
            Dim RightDownPoint As XYZ = Nothing
            Dim leftUpHight As Double = 0
            Dim rightUpHight As Double = 0
            Dim UpFaceGire As PlanarFace = Nothing
            Dim DownFaceGire As PlanarFace = Nothing
            ''//首先获取梁识别的上表面
            Call GetUpDownPlanarFace(m_doc, m_app, elm, BegPoint, EndPoint, UpFaceGire, DownFaceGire) '默认是识别到了梁的top上表面
            ' Without both faces, the down direction comes from the bounding box (min Z minus max
            ' Z, normalised), so it points straight down, and both end heights fall back to
            ' GirderHeight. With no usable bounding box the method exits before writing any
            ' corners.
            If UpFaceGire Is Nothing Or DownFaceGire Is Nothing Then

                Dim bbox As BoundingBoxXYZ = RevitIntersectClass.GetElementBoundingBoxXYZ(elm)

                If Not bbox Is Nothing AndAlso (Not bbox.Max Is Nothing And Not bbox.Min Is Nothing) Then
                    Dim zHeightMin As Double = bbox.Min.Z
                    Dim zHeightMax As Double = bbox.Max.Z
                    LeftUpSection = New XYZ(BegPoint.X, BegPoint.Y, zHeightMin).Subtract(New XYZ(BegPoint.X, BegPoint.Y, zHeightMax)).Normalize
                    LeftDownSection = LeftUpSection.Negate
                End If
                If LeftUpSection Is Nothing Or LeftDownSection Is Nothing Then Exit Sub
                leftUpHight = gInfo.GirderHeight
                rightUpHight = gInfo.GirderHeight

            Else

                Dim XyzAxisX01 As Double = 0
                Dim XyzAxisX02 As Double = 0
                Dim XyzAxisX03 As Double = 0
                Dim XyzAxisX04 As Double = 0

                ''//梁左上表面
                LeftUpSection = UpFaceGire.ComputeNormal(New UV(0.5, 0.5)).Negate().Normalize()
                LeftDownSection = DownFaceGire.ComputeNormal(New UV(0.5, 0.5)).Negate().Normalize()

                ' Unbounded lines through both exact ends along the down direction are intersected
                ' with both faces. Only when all four hits exist are the heights taken as
                ' hit-to-hit distances, turned from feet to millimetres and rounded to three
                ' places.
                Dim LeftUpCurve As Curve = Line.CreateUnbound(BegPoint, LeftUpSection)
                Dim LeftUpAlign() As XYZ = RevitGeometryLib.GeometryCalculation.GetCurveFaceIntersection(LeftUpCurve, UpFaceGire)
                Dim LeftDownAlign() As XYZ = RevitGeometryLib.GeometryCalculation.GetCurveFaceIntersection(LeftUpCurve, DownFaceGire)

                Dim rightUpCurve As Curve = Line.CreateUnbound(EndPoint, LeftUpSection)
                Dim rightUpAlign() As XYZ = RevitGeometryLib.GeometryCalculation.GetCurveFaceIntersection(rightUpCurve, UpFaceGire)
                Dim rightDownAlign() As XYZ = RevitGeometryLib.GeometryCalculation.GetCurveFaceIntersection(rightUpCurve, DownFaceGire)
                If Not LeftUpAlign Is Nothing AndAlso LeftUpAlign.Count > 0 AndAlso Not LeftDownAlign Is Nothing AndAlso LeftDownAlign.Count > 0 AndAlso
                    Not rightUpAlign Is Nothing AndAlso rightUpAlign.Count > 0 AndAlso Not rightDownAlign Is Nothing AndAlso rightDownAlign.Count > 0 Then
                    XyzAxisX01 = LeftUpAlign(0).Z
                    XyzAxisX02 = LeftDownAlign(0).Z
                    XyzAxisX03 = rightUpAlign(0).Z
                    XyzAxisX04 = rightDownAlign(0).Z
                    leftUpHight = Math.Round(LeftUpAlign(0).DistanceTo(LeftDownAlign(0)) * 304.8, 3)
                    rightUpHight = Math.Round(rightUpAlign(0).DistanceTo(rightDownAlign(0)) * 304.8, 3)
                Else
                    ''//这是找左右边中线
                    Dim LeftUpCurve2 As Curve = Line.CreateUnbound(LeftPoint, LeftUpSection)
                    Dim LeftUpAlign2() As XYZ = RevitGeometryLib.GeometryCalculation.GetCurveFaceIntersection(LeftUpCurve2, UpFaceGire)
                    Dim LeftDownAlign2() As XYZ = RevitGeometryLib.GeometryCalculation.GetCurveFaceIntersection(LeftUpCurve2, DownFaceGire)
                    Dim rightUpCurve2 As Curve = Line.CreateUnbound(RightPoint, LeftUpSection)
                    Dim rightUpAlign2() As XYZ = RevitGeometryLib.GeometryCalculation.GetCurveFaceIntersection(rightUpCurve2, UpFaceGire)
                    Dim rightDownAlign2() As XYZ = RevitGeometryLib.GeometryCalculation.GetCurveFaceIntersection(rightUpCurve2, DownFaceGire)

                    If Not LeftUpAlign2 Is Nothing AndAlso LeftUpAlign2.Count > 0 AndAlso Not LeftDownAlign2 Is Nothing AndAlso LeftDownAlign2.Count > 0 AndAlso
                        Not rightUpAlign2 Is Nothing AndAlso rightUpAlign2.Count > 0 AndAlso Not rightDownAlign2 Is Nothing AndAlso rightDownAlign2.Count > 0 Then
                        XyzAxisX01 = LeftUpAlign2(0).Z
                        XyzAxisX02 = LeftDownAlign2(0).Z
                        XyzAxisX03 = rightUpAlign2(0).Z
                        XyzAxisX04 = rightDownAlign2(0).Z
                        leftUpHight = Math.Round(LeftUpAlign2(0).DistanceTo(LeftDownAlign2(0)) * 304.8, 3)
                        rightUpHight = Math.Round(rightUpAlign2(0).DistanceTo(rightDownAlign2(0)) * 304.8, 3)
                    Else
                        ''找到柱子左侧柱子的顶面
                        RebarGeometry.GetPointFaceCross(BegPoint, UpFaceGire, DownFaceGire, XyzAxisX01, XyzAxisX02)
                        RebarGeometry.GetPointFaceCross(EndPoint, UpFaceGire, DownFaceGire, XyzAxisX03, XyzAxisX04)

                        leftUpHight = Math.Round(XyzAxisX01 - XyzAxisX02, 3)  ''//左侧柱子的上面的钢筋
                        rightUpHight = Math.Round(XyzAxisX03 - XyzAxisX04, 3) ''//右侧柱子的上面的钢筋
                        ''//左
                        If leftUpHight - 10 > gInfo.GirderHeight Then
                            If Not LeftUpAlign2 Is Nothing AndAlso LeftUpAlign2.Count > 0 AndAlso (LeftDownAlign2 Is Nothing OrElse LeftDownAlign2.Count = 0) Then
                                Dim tempHG As Double = Math.Sqrt(leftUpHight * leftUpHight - gInfo.GirderHeight * gInfo.GirderHeight)
                                BegPoint = RebarGeometry.GetVectorExpenPt(BegPoint, CType(tempGirderCurve, Line).Direction, tempHG)
                                leftUpHight = gInfo.GirderHeight
                            ElseIf Not LeftUpAlign2 Is Nothing AndAlso LeftUpAlign2.Count > 0 Then
                                leftUpHight = gInfo.GirderHeight
                            End If
                        End If

                        ' The right end repeats the same test, stepping EndPoint back against
                        ' Direction instead of forward.
                        If rightUpHight - 10 > gInfo.GirderHeight Then ''//右侧
                            If Not rightUpAlign2 Is Nothing AndAlso rightUpAlign2.Count > 0 AndAlso (rightDownAlign2 Is Nothing OrElse rightDownAlign2.Count = 0) Then
                                Dim tempHG As Double = Math.Sqrt(rightUpHight * rightUpHight - gInfo.GirderHeight * gInfo.GirderHeight)
                                EndPoint = RebarGeometry.GetVectorExpenPt(EndPoint, -CType(tempGirderCurve, Line).Direction, tempHG)
                                rightUpHight = gInfo.GirderHeight
                            ElseIf Not rightUpAlign2 Is Nothing AndAlso rightUpAlign2.Count > 0 Then
                                rightUpHight = gInfo.GirderHeight
                            End If
                        End If
                    End If
                End If
            End If

            ' The bottom point under each end follows the down direction by that end's height.
            ' GetVectorExpenPt distances in this method are in millimetres, matching the
            ' CovertToMilliMeters calls used with it.
            LeftDownPoint = RebarGeometry.GetVectorExpenPt(BegPoint, LeftUpSection, leftUpHight)
            RightDownPoint = RebarGeometry.GetVectorExpenPt(EndPoint, LeftUpSection, rightUpHight)

            ''///匹配平面
            Call MemoryProperDataClass.GetGriderLeftRightHeight(m_doc, m_app, elm, gInfo.LeftRightNormal_MidLine, BegPoint, EndPoint, leftUpHight, rightUpHight, gInfo.GirderHeight_left, gInfo.GirderWidth_left, gInfo.GirderHeight_right, gInfo.GirderWidth_right, gInfo.GirderMidLineInfo.GraphyLeft, gInfo.GirderMidLineInfo.GraphyRight, gInfo.GirderMidLineInfo.pf_CorrespondLeft, gInfo.GirderMidLineInfo.pf_CorrespondRight)

            gInfo.GirderHeight_left = GraphicsMathLib.Unit.CovertToMilliMeters(BegPoint.DistanceTo(LeftDownPoint))
            gInfo.GirderHeight_right = GraphicsMathLib.Unit.CovertToMilliMeters(EndPoint.DistanceTo(RightDownPoint))

            ' Heights within 0.01 of each other or of the probed value are snapped together and
            ' rounded, so a uniform girder reports equal left and right heights despite
            ' floating-point noise.
            If Math.Abs(gInfo.GirderHeight_left - gInfo.GirderHeight_right) < 0.01 Then gInfo.GirderHeight_right = Math.Round(gInfo.GirderHeight_left, 3)

            If Math.Abs(leftUpHight - gInfo.GirderHeight_left) < 0.01 Then gInfo.GirderHeight_left = Math.Round(leftUpHight, 3)
            If Math.Abs(rightUpHight - gInfo.GirderHeight_right) < 0.01 Then gInfo.GirderHeight_right = Math.Round(rightUpHight, 3)
            ' v1 runs along the girder and v2 down from its start, so their cross product is the
            ' side normal across the girder. SideNormal_Out is its negation, found by subtracting
            ' it from the zero vector. Which side counts as "in" depends on the direction the
            ' girder was drawn.
            Dim v1 As XYZ = EndPoint.Subtract(BegPoint)
            Dim v2 As XYZ = LeftDownPoint.Subtract(BegPoint)
            Dim mLeftZ As XYZ = New XYZ()
            gInfo.GirderMidLineInfo.SideNormal_In = v1.CrossProduct(v2).Normalize()
            gInfo.GirderMidLineInfo.SideNormal_Out = mLeftZ.Subtract(gInfo.GirderMidLineInfo.SideNormal_In).Normalize()

            Dim v_In As XYZ = gInfo.GirderMidLineInfo.SideNormal_In
            Dim v_Out As XYZ = gInfo.GirderMidLineInfo.SideNormal_Out

            ' A non-positive per-end width from GetGriderLeftRightHeight falls back to the overall
            ' GirderWidth; the arc branch below prefers the overall width instead.
            gInfo.GirderWidth_left = Math.Round(CDbl(IIf(gInfo.GirderWidth_left > 0, gInfo.GirderWidth_left, gInfo.GirderWidth)), 3)
            gInfo.GirderWidth_right = Math.Round(CDbl(IIf(gInfo.GirderWidth_right > 0, gInfo.GirderWidth_right, gInfo.GirderWidth)), 3)

            Dim same_Left_Right As Boolean = True
            ' When one face serves both ends, the two centres coincide. The shared centre is kept
            ' at the end it is nearer to, and the other end gets a copy shifted by the girder
            ' length along the girder. When either face is missing, the mid-height points at each
            ' end stand in.
            Dim LeftPoint_Face As XYZ = GetPlanarFaceCenter(gInfo.GirderMidLineInfo.pf_CorrespondLeft)
            Dim RightPoint_Face As XYZ = GetPlanarFaceCenter(gInfo.GirderMidLineInfo.pf_CorrespondRight)
            If Not LeftPoint_Face Is Nothing And Not RightPoint_Face Is Nothing Then
                If LeftPoint_Face.IsAlmostEqualTo(RightPoint_Face) Then
                    If LeftPoint_Face.DistanceTo(BegPoint) > LeftPoint_Face.DistanceTo(EndPoint) Then
                        LeftPoint_Face = RebarGeometry.GetVectorExpenPt(RightPoint_Face, (BegPoint - EndPoint).Normalize, GraphicsMathLib.Unit.CovertToMilliMeters((CType(tempGirderCurve, Line)).Length))
                    Else
                        RightPoint_Face = RebarGeometry.GetVectorExpenPt(LeftPoint_Face, (EndPoint - BegPoint).Normalize, GraphicsMathLib.Unit.CovertToMilliMeters((CType(tempGirderCurve, Line)).Length))
                    End If
                End If
            Else

                LeftPoint_Face = (BegPoint + LeftDownPoint) * 0.5
                RightPoint_Face = (EndPoint + RightDownPoint) * 0.5
            End If


            ' same_Left_Right holds when each face centre lies along the down direction from its
            ' end point within 0.01 radians; then the corners are built around the end points
            ' themselves, otherwise around the face centres.
            If (Not LeftPoint_Face Is Nothing AndAlso Not LeftPoint_Face.IsAlmostEqualTo(New XYZ)) _
                 And (Not RightPoint_Face Is Nothing AndAlso Not RightPoint_Face.IsAlmostEqualTo(New XYZ)) Then
                ''//匹配法向
                same_Left_Right = NormalParallel((LeftPoint_Face - BegPoint).Normalize, LeftUpSection, 0.01)
                If same_Left_Right Then same_Left_Right = NormalParallel((RightPoint_Face - EndPoint).Normalize, LeftUpSection, 0.01)
            End If

            If same_Left_Right Then
                ''上面
                gInfo.GirderMidLineInfo.PlanarFaceNormal_Up = LeftUpSection
                ' Top corners sit half the end width out and in from each end point.
                gInfo.GirderMidLineInfo.XYZ_UpLeftBeg = RebarGeometry.GetVectorExpenPt(BegPoint, v_Out, gInfo.GirderWidth_left * 0.5)
                gInfo.GirderMidLineInfo.XYZ_UpLeftEnd = RebarGeometry.GetVectorExpenPt(BegPoint, v_In, gInfo.GirderWidth_left * 0.5)
                gInfo.GirderMidLineInfo.XYZ_UpRightBeg = RebarGeometry.GetVectorExpenPt(EndPoint, v_Out, gInfo.GirderWidth_right * 0.5)
                gInfo.GirderMidLineInfo.XYZ_UpRightEnd = RebarGeometry.GetVectorExpenPt(EndPoint, v_In, gInfo.GirderWidth_right * 0.5)

                ''下面
                gInfo.GirderMidLineInfo.PlanarFaceNormal_Down = LeftDownSection
                ' Bottom corners repeat the top layout from the bottom points. The ratio that
                ' follows divides the length of the bottom outer edge by the length of the top
                ' outer edge.
                gInfo.GirderMidLineInfo.XYZ_DownLeftBeg = RebarGeometry.GetVectorExpenPt(LeftDownPoint, v_Out, gInfo.GirderWidth_left * 0.5)
                gInfo.GirderMidLineInfo.XYZ_DownLeftEnd = RebarGeometry.GetVectorExpenPt(LeftDownPoint, v_In, gInfo.GirderWidth_left * 0.5)
                gInfo.GirderMidLineInfo.XYZ_DownRightBeg = RebarGeometry.GetVectorExpenPt(RightDownPoint, v_Out, gInfo.GirderWidth_right * 0.5)
                gInfo.GirderMidLineInfo.XYZ_DownRightEnd = RebarGeometry.GetVectorExpenPt(RightDownPoint, v_In, gInfo.GirderWidth_right * 0.5)

                ''//取高端宽度  低段宽度，做一个缩小比例（1比ratiovalue）
                gInfo.GirderMidLineInfo.DownUpRatioValue = gInfo.GirderMidLineInfo.XYZ_DownLeftBeg.DistanceTo(gInfo.GirderMidLineInfo.XYZ_DownRightBeg) / gInfo.GirderMidLineInfo.XYZ_UpLeftBeg.DistanceTo(gInfo.GirderMidLineInfo.XYZ_UpRightBeg)

                ' Each end's section centre is the midpoint of a diagonal of its corner rectangle:
                ' bottom-out with top-in at the start, top-out with bottom-in at the end. The
                ' centre line joins those two centres.
                Dim tempStartpt As XYZ = (gInfo.GirderMidLineInfo.XYZ_DownLeftBeg + gInfo.GirderMidLineInfo.XYZ_UpLeftEnd).Multiply(0.5)
                Dim tempEndtpt As XYZ = (gInfo.GirderMidLineInfo.XYZ_UpRightBeg + gInfo.GirderMidLineInfo.XYZ_DownRightEnd).Multiply(0.5)
                gInfo.GirderMidCurve = Line.CreateBound(tempStartpt, tempEndtpt)
            Else
                ' Face centres are treated as mid-height points, so stepping back half the end
                ' height against the down direction gives the top point, and a full height forward
                ' from there gives the bottom point.
                LeftPoint_Face = RebarGeometry.GetVectorExpenPt(LeftPoint_Face, LeftUpSection, -leftUpHight * 0.5)
                RightPoint_Face = RebarGeometry.GetVectorExpenPt(RightPoint_Face, LeftUpSection, -rightUpHight * 0.5)

                ''上面
                gInfo.GirderMidLineInfo.PlanarFaceNormal_Up = LeftUpSection
                gInfo.GirderMidLineInfo.XYZ_UpLeftBeg = RebarGeometry.GetVectorExpenPt(LeftPoint_Face, v_Out, gInfo.GirderWidth_left * 0.5)
                gInfo.GirderMidLineInfo.XYZ_UpLeftEnd = RebarGeometry.GetVectorExpenPt(LeftPoint_Face, v_In, gInfo.GirderWidth_left * 0.5)
                gInfo.GirderMidLineInfo.XYZ_UpRightBeg = RebarGeometry.GetVectorExpenPt(RightPoint_Face, v_Out, gInfo.GirderWidth_right * 0.5)
                gInfo.GirderMidLineInfo.XYZ_UpRightEnd = RebarGeometry.GetVectorExpenPt(RightPoint_Face, v_In, gInfo.GirderWidth_right * 0.5)

                Dim LeftDownFace As XYZ = RebarGeometry.GetVectorExpenPt(LeftPoint_Face, LeftUpSection, leftUpHight)
                Dim RightDownFace As XYZ = RebarGeometry.GetVectorExpenPt(RightPoint_Face, LeftUpSection, rightUpHight)

                ''下面
                gInfo.GirderMidLineInfo.PlanarFaceNormal_Down = LeftDownSection
                gInfo.GirderMidLineInfo.XYZ_DownLeftBeg = RebarGeometry.GetVectorExpenPt(LeftDownFace, v_Out, gInfo.GirderWidth_left * 0.5)
                gInfo.GirderMidLineInfo.XYZ_DownLeftEnd = RebarGeometry.GetVectorExpenPt(LeftDownFace, v_In, gInfo.GirderWidth_left * 0.5)
                gInfo.GirderMidLineInfo.XYZ_DownRightBeg = RebarGeometry.GetVectorExpenPt(RightDownFace, v_Out, gInfo.GirderWidth_right * 0.5)
                gInfo.GirderMidLineInfo.XYZ_DownRightEnd = RebarGeometry.GetVectorExpenPt(RightDownFace, v_In, gInfo.GirderWidth_right * 0.5)

                ''//取高端宽度  低段宽度，做一个缩小比例（1比ratiovalue）
                gInfo.GirderMidLineInfo.DownUpRatioValue = gInfo.GirderMidLineInfo.XYZ_DownLeftBeg.DistanceTo(gInfo.GirderMidLineInfo.XYZ_DownRightBeg) / gInfo.GirderMidLineInfo.XYZ_UpLeftBeg.DistanceTo(gInfo.GirderMidLineInfo.XYZ_UpRightBeg)

                Dim tempStartpt As XYZ = (gInfo.GirderMidLineInfo.XYZ_DownLeftBeg + gInfo.GirderMidLineInfo.XYZ_UpLeftEnd).Multiply(0.5)
                Dim tempEndtpt As XYZ = (gInfo.GirderMidLineInfo.XYZ_UpRightBeg + gInfo.GirderMidLineInfo.XYZ_DownRightEnd).Multiply(0.5)
                ' The guard keeps Line.CreateBound away from coincident ends; in that case
                ' GirderMidCurve keeps its earlier value.
                If Not tempStartpt.IsAlmostEqualTo(tempEndtpt) Then gInfo.GirderMidCurve = Line.CreateBound(tempStartpt, tempEndtpt)
            End If

        ElseIf TypeOf tempGirderCurve Is Arc Then
            Dim ArcBegPoint As XYZ = (CType(tempGirderCurve, Arc)).GetEndPoint(0)
            Dim ArcEndPoint As XYZ = (CType(tempGirderCurve, Arc)).GetEndPoint(1)
            ' ColIsArc is set first, so it is True even when the method exits because the 2D
            ' midline is not an ArcBlock.
            gInfo.ColIsArc = True
            With gInfo.ArcXYZInfo
                .GirderLocation = gInfo.GirderMidLine
                If TypeOf .GirderLocation Is CadLib.ArcBlock Then
                    .ori = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(DirectCast(.GirderLocation, GraphicsBlock).DblMbr)
                    .oriXYZ_Up = CType(tempGirderCurve, Arc).Center
                    .Radius = GraphicsMathLib.ComponentMath.GetRadiusByMbr(.GirderLocation.DblMbr)
                    ' Arc data mixes two sources: centre, midpoint and tangents come from the
                    ' Revit arc, and radius and angles from the 2D ArcBlock. The included angle is
                    ' in degrees, so a 5000 radius over 90 degrees gives Perimeter 31415.9 and
                    ' ArcLen 7854.0.
                    .Perimeter = 2 * Math.PI * .Radius
                    .MidPt = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(.GirderLocation)
                    .MidXYZ_Up = (CType(tempGirderCurve, Arc)).Evaluate(0.5, True)
                    .BegTangent = RebarGeometry.GetArcXYZTangent(CType(tempGirderCurve, Arc), ArcBegPoint, .oriXYZ_Up)
                    .EndTangent = RebarGeometry.GetArcXYZTangent(CType(tempGirderCurve, Arc), ArcEndPoint, .oriXYZ_Up)
                    .MidTangent = RebarGeometry.GetArcXYZTangent(CType(tempGirderCurve, Arc), .MidXYZ_Up, .oriXYZ_Up)
                    Dim angStart As Double = CType(.GirderLocation, CadLib.ArcBlock).StartAng
                    Dim angEnd As Double = CType(.GirderLocation, CadLib.ArcBlock).EndAng
                    .IncludedAngle = GraphicsMathLib.ComponentMath.GetArcAngle(angStart, angEnd)
                    .ArcLen = .IncludedAngle / 360 * .Perimeter
                Else
                    Exit Sub
                End If

            End With


            Call MemoryProperDataClass.GetGriderHeight(m_doc, elm, gInfo.GirderHeight, gInfo.GirderWidth, m_app)  '''提取的宽度
            Dim arcLeftUpVector As XYZ = Nothing
            Dim arcrightUpVector As XYZ = Nothing
            Dim arcleftDownVector As XYZ = Nothing
            Dim arcrightDownVector As XYZ = Nothing
            Dim UpFaceGire As PlanarFace = Nothing
            Dim DownFaceGire As PlanarFace = Nothing
            Call GetUpDownPlanarFace(m_doc, m_app, elm, ArcBegPoint, ArcEndPoint, UpFaceGire, DownFaceGire) '默认是识别到了梁的top上表面
            ' The bounding-box fallback mirrors the straight case: straight down for the top
            ' normal, its negation for the bottom, and every bottom point GirderHeight below its
            ' top point.
            If UpFaceGire Is Nothing Or DownFaceGire Is Nothing Then
                Dim bbox As BoundingBoxXYZ = RevitIntersectClass.GetElementBoundingBoxXYZ(elm)

                If Not bbox Is Nothing AndAlso (Not bbox.Max Is Nothing And Not bbox.Min Is Nothing) Then
                    Dim zHeightMin As Double = bbox.Min.Z
                    Dim zHeightMax As Double = bbox.Max.Z
                    arcLeftUpVector = New XYZ(ArcBegPoint.X, ArcBegPoint.Y, zHeightMin).Subtract(New XYZ(ArcBegPoint.X, ArcBegPoint.Y, zHeightMax)).Normalize
                    arcrightUpVector = arcLeftUpVector.Negate
                    arcleftDownVector = RebarGeometry.GetVectorExpenPt(ArcBegPoint, arcLeftUpVector, gInfo.GirderHeight)
                    arcrightDownVector = RebarGeometry.GetVectorExpenPt(ArcEndPoint, arcLeftUpVector, gInfo.GirderHeight)

                    gInfo.ArcXYZInfo.MidXYZ_Down = RebarGeometry.GetVectorExpenPt(gInfo.ArcXYZInfo.MidXYZ_Up, arcLeftUpVector, gInfo.GirderHeight)
                    gInfo.ArcXYZInfo.oriXYZ_Down = RebarGeometry.GetVectorExpenPt(gInfo.ArcXYZInfo.oriXYZ_Up, arcLeftUpVector, gInfo.GirderHeight)

                End If
                If arcLeftUpVector Is Nothing Or arcrightUpVector Is Nothing Then Exit Sub
                gInfo.GirderHeight_left = gInfo.GirderHeight
                gInfo.GirderHeight_right = gInfo.GirderHeight
            Else
                ''//梁左上表面
                arcLeftUpVector = UpFaceGire.ComputeNormal(New UV(0.5, 0.5)).Negate().Normalize()
                ' Here arcrightUpVector is the bottom face normal flipped, and it is stored as the
                ' bottom-face normal further down.
                arcrightUpVector = DownFaceGire.ComputeNormal(New UV(0.5, 0.5)).Negate().Normalize()

                Dim LeftUpHight As Double = 0
                Dim LeftDownHight As Double = 0
                Dim RightUpHight As Double = 0
                Dim RightDownHight As Double = 0
                RebarGeometry.GetPointFaceCross(ArcBegPoint, UpFaceGire, DownFaceGire, LeftUpHight, LeftDownHight)
                RebarGeometry.GetPointFaceCross(ArcEndPoint, UpFaceGire, DownFaceGire, RightUpHight, RightDownHight)

                ' When both ends have the same top level within 0.01, the bottom points step along
                ' the face-derived down direction. Otherwise they drop straight down in Z by the
                ' height converted with Unit.CovertToYC. The midpoint and arc centre use the
                ' right-end height in both cases.
                If Math.Abs(LeftUpHight - RightUpHight) < 0.01 Then
                    arcleftDownVector = RebarGeometry.GetVectorExpenPt(ArcBegPoint, arcLeftUpVector, LeftUpHight - LeftDownHight)
                    arcrightDownVector = RebarGeometry.GetVectorExpenPt(ArcEndPoint, arcLeftUpVector, RightUpHight - RightDownHight)
                    gInfo.ArcXYZInfo.MidXYZ_Down = RebarGeometry.GetVectorExpenPt(gInfo.ArcXYZInfo.MidXYZ_Up, arcLeftUpVector, RightUpHight - RightDownHight)
                    gInfo.ArcXYZInfo.oriXYZ_Down = RebarGeometry.GetVectorExpenPt(gInfo.ArcXYZInfo.oriXYZ_Up, arcLeftUpVector, RightUpHight - RightDownHight)
                Else
                    arcleftDownVector = New XYZ(ArcBegPoint.X, ArcBegPoint.Y, ArcBegPoint.Z - GraphicsMathLib.Unit.CovertToYC(LeftUpHight - LeftDownHight))
                    arcrightDownVector = New XYZ(ArcEndPoint.X, ArcEndPoint.Y, ArcEndPoint.Z - GraphicsMathLib.Unit.CovertToYC(RightUpHight - RightDownHight))
                    gInfo.ArcXYZInfo.MidXYZ_Down = New XYZ(gInfo.ArcXYZInfo.MidXYZ_Up.X, gInfo.ArcXYZInfo.MidXYZ_Up.Y, gInfo.ArcXYZInfo.MidXYZ_Up.Z - GraphicsMathLib.Unit.CovertToYC(RightUpHight - RightDownHight))
                    gInfo.ArcXYZInfo.oriXYZ_Down = New XYZ(gInfo.ArcXYZInfo.oriXYZ_Up.X, gInfo.ArcXYZInfo.oriXYZ_Up.Y, gInfo.ArcXYZInfo.oriXYZ_Up.Z - GraphicsMathLib.Unit.CovertToYC(RightUpHight - RightDownHight))


                End If

                gInfo.GirderHeight_left = GraphicsMathLib.Unit.CovertToMilliMeters(ArcBegPoint.DistanceTo(arcleftDownVector))
                gInfo.GirderHeight_right = GraphicsMathLib.Unit.CovertToMilliMeters(ArcEndPoint.DistanceTo(arcrightDownVector))
                If Math.Abs(gInfo.GirderHeight_left - gInfo.GirderHeight_right) < 0.01 Then gInfo.GirderHeight_right = Math.Round(gInfo.GirderHeight_left, 3)

                If Math.Abs(gInfo.GirderHeight - gInfo.GirderHeight_left) < 0.01 Then gInfo.GirderHeight_left = Math.Round(gInfo.GirderHeight, 3)
                If Math.Abs(gInfo.GirderHeight - gInfo.GirderHeight_right) < 0.01 Then gInfo.GirderHeight_right = Math.Round(gInfo.GirderHeight, 3)
            End If

            ''///匹配平面
            Call MemoryProperDataClass.GetGriderLeftRightHeight(m_doc, m_app, elm, gInfo.LeftRightNormal_MidLine, ArcBegPoint, ArcEndPoint, gInfo.GirderHeight_left, gInfo.GirderHeight_right, gInfo.GirderHeight_left, gInfo.GirderWidth_left, gInfo.GirderHeight_right, gInfo.GirderWidth_right, gInfo.GirderMidLineInfo.GraphyLeft, gInfo.GirderMidLineInfo.GraphyRight, gInfo.GirderMidLineInfo.pf_CorrespondLeft, gInfo.GirderMidLineInfo.pf_CorrespondRight)

            ' The matched-face call just above receives the per-end heights both as inputs and as
            ' outputs, so it may overwrite them. v1 is the zero vector, used to negate the "in"
            ' normals; each "in" normal is the arc tangent crossed with the downward step at the
            ' start, end or midpoint.
            Dim v1 As New XYZ()

            Dim v_BegTangent_In As XYZ = gInfo.ArcXYZInfo.BegTangent.Direction.CrossProduct(arcleftDownVector.Subtract(ArcBegPoint)).Normalize
            Dim v_BegTangent_Out As XYZ = v1.Subtract(v_BegTangent_In).Normalize
            Dim v_EndTangent_In As XYZ = gInfo.ArcXYZInfo.EndTangent.Direction.CrossProduct(arcrightDownVector.Subtract(ArcEndPoint)).Normalize
            Dim v_EndTangent_Out As XYZ = v1.Subtract(v_EndTangent_In).Normalize
            Dim v_Midtangent_In As XYZ = gInfo.ArcXYZInfo.MidTangent.Direction.CrossProduct(gInfo.ArcXYZInfo.MidXYZ_Down.Subtract(gInfo.ArcXYZInfo.MidXYZ_Up)).Normalize
            Dim v_Midtangent_Out As XYZ = v1.Subtract(v_Midtangent_In).Normalize

            ' Unlike the straight branch, the overall GirderWidth wins whenever it is positive,
            ' and the per-end widths are used only otherwise.
            gInfo.GirderWidth_left = Math.Round(CDbl(IIf(gInfo.GirderWidth > 0, gInfo.GirderWidth, gInfo.GirderWidth_left)), 3)
            gInfo.GirderWidth_right = Math.Round(CDbl(IIf(gInfo.GirderWidth > 0, gInfo.GirderWidth, gInfo.GirderWidth_right)), 3)


            gInfo.GirderMidLineInfo.PlanarFaceNormal_Up = arcLeftUpVector  '上表面 
            gInfo.GirderMidLineInfo.XYZ_UpLeftBeg = RebarGeometry.GetVectorExpenPt(ArcBegPoint, v_BegTangent_Out, gInfo.GirderWidth_left * 0.5)
            gInfo.GirderMidLineInfo.XYZ_UpLeftEnd = RebarGeometry.GetVectorExpenPt(ArcBegPoint, v_BegTangent_In, gInfo.GirderWidth_left * 0.5)
            ' Mid corners use half the average of the end widths: with 300 and 400, each side sits
            ' (300 + 400) * 0.5 * 0.5 = 175 from the midpoint.
            gInfo.GirderMidLineInfo.XYZ_UpMidBeg = RebarGeometry.GetVectorExpenPt(gInfo.ArcXYZInfo.MidXYZ_Up, v_Midtangent_Out, (gInfo.GirderWidth_left + gInfo.GirderWidth_right) * 0.5 * 0.5)
            gInfo.GirderMidLineInfo.XYZ_UpMidEnd = RebarGeometry.GetVectorExpenPt(gInfo.ArcXYZInfo.MidXYZ_Up, v_Midtangent_In, (gInfo.GirderWidth_left + gInfo.GirderWidth_right) * 0.5 * 0.5)
            gInfo.GirderMidLineInfo.XYZ_UpRightBeg = RebarGeometry.GetVectorExpenPt(ArcEndPoint, v_EndTangent_Out, gInfo.GirderWidth_right * 0.5)
            gInfo.GirderMidLineInfo.XYZ_UpRightEnd = RebarGeometry.GetVectorExpenPt(ArcEndPoint, v_EndTangent_In, gInfo.GirderWidth_right * 0.5)

            gInfo.GirderMidLineInfo.PlanarFaceNormal_Down = arcrightUpVector  '下表面 
            gInfo.GirderMidLineInfo.XYZ_DownLeftBeg = RebarGeometry.GetVectorExpenPt(arcleftDownVector, v_BegTangent_Out, gInfo.GirderWidth_left * 0.5)
            gInfo.GirderMidLineInfo.XYZ_DownLeftEnd = RebarGeometry.GetVectorExpenPt(arcleftDownVector, v_BegTangent_In, gInfo.GirderWidth_left * 0.5)
            gInfo.GirderMidLineInfo.XYZ_DownMidBeg = RebarGeometry.GetVectorExpenPt(gInfo.ArcXYZInfo.MidXYZ_Down, v_Midtangent_Out, (gInfo.GirderWidth_left + gInfo.GirderWidth_right) * 0.5 * 0.5)
            gInfo.GirderMidLineInfo.XYZ_DownMidEnd = RebarGeometry.GetVectorExpenPt(gInfo.ArcXYZInfo.MidXYZ_Down, v_Midtangent_In, (gInfo.GirderWidth_left + gInfo.GirderWidth_right) * 0.5 * 0.5)
            gInfo.GirderMidLineInfo.XYZ_DownRightBeg = RebarGeometry.GetVectorExpenPt(arcrightDownVector, v_EndTangent_Out, gInfo.GirderWidth_right * 0.5)
            gInfo.GirderMidLineInfo.XYZ_DownRightEnd = RebarGeometry.GetVectorExpenPt(arcrightDownVector, v_EndTangent_In, gInfo.GirderWidth_right * 0.5)

            ''//取高端宽度  低段宽度，做一个缩小比例（1比ratiovalue）
            gInfo.GirderMidLineInfo.DownUpRatioValue = gInfo.GirderMidLineInfo.XYZ_DownLeftBeg.DistanceTo(gInfo.GirderMidLineInfo.XYZ_DownRightBeg) / gInfo.GirderMidLineInfo.XYZ_UpLeftBeg.DistanceTo(gInfo.GirderMidLineInfo.XYZ_UpRightBeg)

            ' Section centres at the start, middle and end are found from rectangle diagonals as
            ' in the straight case, and Arc.Create threads the centre arc through all three;
            ' coincident ends skip the rebuild.
            Dim tempStartpt As XYZ = (gInfo.GirderMidLineInfo.XYZ_DownLeftBeg + gInfo.GirderMidLineInfo.XYZ_UpLeftEnd).Multiply(0.5)
            Dim tempEndtpt As XYZ = (gInfo.GirderMidLineInfo.XYZ_UpRightBeg + gInfo.GirderMidLineInfo.XYZ_DownRightEnd).Multiply(0.5)
            Dim tempMidtpt As XYZ = (gInfo.GirderMidLineInfo.XYZ_DownMidBeg + gInfo.GirderMidLineInfo.XYZ_UpMidEnd).Multiply(0.5)


            If Not tempStartpt.IsAlmostEqualTo(tempEndtpt) Then
                gInfo.GirderMidCurve = Arc.Create(tempStartpt, tempEndtpt, tempMidtpt)
            End If
            Dim tempArc As Arc = CType(gInfo.GirderMidCurve, Arc)

        Else
            ' Curves other than Line or Arc return with gInfo untouched.
            Return


        End If

    End Sub
    Private Shared Sub GetGirderXSValue(ByVal m_doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByVal tempEle As Element, ByRef tempCosAngleXS As Double)
        ' Replaces tempCosAngleXS with the cosine of the tilt only when the tilt exceeds 3
        ' degrees, or when the tilt in radians times the graphic's length exceeds 50. Example: a 2
        ' degree tilt (0.0349 radians) on a graphic 2000 long gives 69.8, so the value becomes cos
        ' 2° ≈ 0.99939. Because GetGirderTiltXS returns 1/cos, the stored value equals
        ' 1/tempxsValue; a level girder returns 1, Acos(1) is 0, and nothing changes.
        Dim Graphy As CadLib.GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, tempEle)
        If TypeOf tempEle.Location Is LocationCurve Then
            Dim tempxsValue As Double = GetGirderTiltXS(m_doc, m_app, Graphy, tempEle)  ''//获取截面的倾斜角度cos值
            If Math.Acos(1 / tempxsValue) * 180 / Math.PI > 3 Or Math.Acos(1 / tempxsValue) * Graphy.CalcLen > 50 Then tempCosAngleXS = Math.Cos(Math.Acos(1 / tempxsValue))
        End If
    End Sub
    Private Shared Function GetGirderTiltXS(ByVal m_doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByVal obj As GraphicsBlock, ByVal elem As Element) As Double
        ' For a location-curve element, the tilt comes from the drop between the curve ends over
        ' the curve length. Graphylen cancels, so the ratio passed to MathClass.CTDbl is the drop
        ' over the length. Example: length 5000 and drop 3000 give sine 0.6, cosine 0.8 and a
        ' result of 1.25. Equal end heights return 1.
        If TypeOf elem.Location Is LocationCurve Then
            Dim Graphylen As Double = obj.CalcLen
            Dim ObjHeight1 As Double = 0
            Dim ObjHeight2 As Double = 0

            Dim lineCurve As LocationCurve = CType(elem.Location, LocationCurve)
            Dim tempLine As Curve = lineCurve.Curve
            Dim tempLineLen As Double = tempLine.Length * 304.8
            ObjHeight1 = tempLine.GetEndPoint(0).Z * 304.8
            ObjHeight2 = tempLine.GetEndPoint(1).Z * 304.8

            Dim mDoubleHight As Double = Math.Abs(ObjHeight1 - ObjHeight2)

            If Math.Abs(ObjHeight1 - ObjHeight2) < 0.0001 Then Return 1

            Dim XSgraphyZWC2 As Double = Graphylen * mDoubleHight / tempLineLen
            Dim tempJD2 As Double = Math.Asin(MathClass.CTDbl(XSgraphyZWC2 / Graphylen))
            Return 1 / Math.Cos(tempJD2)
        Else

            ' Other elements use their bottom edges: the last edge whose two ends are level within
            ' 0.001 supplies the length and the two heights. With no bottom edges, or heights
            ' within 0.0001 of each other, the result is 1.
            Dim bblen As Double = obj.CalcLen
            Dim ObjMaxHeight1 As Double = 0
            Dim Objmidleht2 As Double = 0
            Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(CType(m_doc.GetElement(elem.OwnerViewId), View))
            Dim maxHt As Double = CInt(bb.Max.Z * 304.8)
            Dim minHT As Double = CInt(bb.Min.Z * 304.8)
            Dim MinFacelist As Collection = RevitGeometryLib.GeometryGraphy.GetBottomEdgeFromInstance(m_doc, m_app, elem)
            If MinFacelist Is Nothing OrElse MinFacelist.Count = 0 Then Return 1
            Dim tempGraphyXz As Double = 0
            Dim mDoubleHight As Double
            For i As Integer = 1 To MinFacelist.Count
                Dim v1 As Double = CType(MinFacelist.Item(i), Curve).GetEndPoint(0).Z
                Dim v2 As Double = CType(MinFacelist.Item(i), Curve).GetEndPoint(1).Z
                If Math.Abs(v1 - v2) < 0.001 Then
                    tempGraphyXz = CType(MinFacelist.Item(i), Curve).Length * 304.8
                    ObjMaxHeight1 = v1 * 304.8
                    Objmidleht2 = v2 * 304.8
                End If
            Next
            mDoubleHight = Math.Abs(ObjMaxHeight1 - Objmidleht2)

            If Math.Abs(ObjMaxHeight1 - Objmidleht2) < 0.0001 Then Return 1
            Dim cTihghtGraphyWC As Double = bblen * mDoubleHight / tempGraphyXz
            Dim tempTJDouble As Double = Math.Asin(MathClass.CTDbl(cTihghtGraphyWC / bblen))
            Return 1 / Math.Cos(tempTJDouble)
        End If
    End Function

    Private Shared Sub GetUpDownPlanarFace(ByVal m_doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByVal LineElm As Element,
                                           ByVal xyz_UpLeft As XYZ, ByVal xyz_UpRight As XYZ,
                                           ByRef UpFace As PlanarFace, ByRef DownFace As PlanarFace)

        ' The rules depend on how many faces GetElementAllUpDownFaces returns, and any output not
        ' assigned keeps the value the caller passed.
        Dim allFaces As List(Of PlanarFace) = RevitGeometryLib.GeometryGraphy.GetElementAllUpDownFaces(m_doc, m_app, LineElm)
        If allFaces.Count > 2 Then
            ''//看开始是线还是圆弧
            If Not LineElm.Location Is Nothing AndAlso TypeOf LineElm.Location Is LocationCurve Then
                Dim locCurve As Curve = CType(LineElm.Location, LocationCurve).Curve
                ''//获取圆弧还是直线
                Dim LineDircetory As XYZ = XYZ.Zero
                If TypeOf locCurve Is Line Then
                    LineDircetory = CType(locCurve, Line).Direction.Normalize
                ElseIf TypeOf locCurve Is Arc Then
                    Dim tepLeftPO2 As XYZ = locCurve.GetEndPoint(0)
                    Dim tepLeftPO1 As XYZ = locCurve.GetEndPoint(1)
                    LineDircetory = (tepLeftPO1 - tepLeftPO2).Normalize
                End If


                ' -9999 and 9999 are starting bounds that any real face level replaces, so a
                ' single candidate becomes both UpFace and DownFace.
                Dim UpHeight As Double = -9999
                Dim DownHeight As Double = 9999
                For Each curFace As Face In allFaces
                    If TypeOf curFace Is PlanarFace Then
                        Dim pf As PlanarFace = DirectCast(curFace, PlanarFace)
                        Dim faceNormal As XYZ = curFace.ComputeNormal(New UV(0.5, 0.5)) ''//获取face
                        If Math.Abs(faceNormal.DotProduct(LineDircetory)) < 0.001 Then
                            If pf.Origin.Z > UpHeight Then
                                UpHeight = pf.Origin.Z
                                UpFace = pf
                            End If
                            If pf.Origin.Z < DownHeight Then
                                DownHeight = pf.Origin.Z
                                DownFace = pf
                            End If
                        End If
                    End If
                Next
            End If

        ElseIf allFaces.Count = 2 Then ''//有2个面，一个是top一个是bottom

            ' With exactly two faces, the first is the default top. A face whose origin Z lies
            ' within 0.0003 of either probe point's Z is taken as the top, checking the first face
            ' before the second; failing both, the higher origin wins.
            UpFace = allFaces(0)
            DownFace = allFaces(1)
            If Math.Abs(xyz_UpLeft.Z - allFaces(0).Origin.Z) < 0.0003 Or Math.Abs(xyz_UpRight.Z - allFaces(0).Origin.Z) < 0.0003 Then
                UpFace = allFaces(0)
                DownFace = allFaces(1)
            ElseIf Math.Abs(xyz_UpLeft.Z - allFaces(1).Origin.Z) < 0.0003 Or Math.Abs(xyz_UpRight.Z - allFaces(1).Origin.Z) < 0.0003 Then
                UpFace = allFaces(1)
                DownFace = allFaces(0)
            ElseIf allFaces(1).Origin.Z > allFaces(0).Origin.Z Then
                UpFace = allFaces(1)
                DownFace = allFaces(0)
            End If
        ElseIf allFaces.Count > 0 Then
            ' A single face fills only one output: a normal within 45 degrees of +Z makes it the
            ' top face, any other normal the bottom face, and the other output stays as passed in.
            Dim pf As PlanarFace = allFaces(0)
            Dim nLineAngle As Double = pf.ComputeNormal(New UV(0.5, 0.5)).AngleTo(New XYZ(0, 0, 1))

            If nLineAngle < Math.PI / 4 Then
                UpFace = pf
            Else
                DownFace = pf
            End If

        End If
    End Sub
    Private Shared Function GetPlanarFaceCenter(pf As PlanarFace) As XYZ
        Dim tempGetPoint As XYZ = Nothing
        ' Returns the centre of the axis-aligned box around the start point of every edge in every
        ' loop; in a closed loop each edge starts where the previous one ends, so every vertex is
        ' covered. A square face with corners (0,0,0), (2,0,0), (2,4,0), (0,4,0) gives (1,2,0). A
        ' missing face, or one without loops, returns Nothing.
        If Not pf Is Nothing AndAlso Not pf.GetEdgesAsCurveLoops() Is Nothing AndAlso pf.GetEdgesAsCurveLoops().Count > 0 Then


            Dim minX As Double = Double.MaxValue
            Dim minY As Double = Double.MaxValue
            Dim minZ As Double = Double.MaxValue

            Dim maxX As Double = Double.MinValue
            Dim maxY As Double = Double.MinValue
            Dim maxZ As Double = Double.MinValue
            For Each p As CurveLoop In pf.GetEdgesAsCurveLoops()
                For Each edgeCurve As Curve In p
                    Dim pt As XYZ = edgeCurve.GetEndPoint(0)
                    minX = Math.Min(minX, pt.X)
                    minY = Math.Min(minY, pt.Y)
                    minZ = Math.Min(minZ, pt.Z)


                    maxX = Math.Max(maxX, pt.X)
                    maxY = Math.Max(maxY, pt.Y)
                    maxZ = Math.Max(maxZ, pt.Z)
                Next
            Next
            tempGetPoint = New XYZ((minX + maxX) * 0.5, (minY + maxY) * 0.5, (minZ + maxZ) * 0.5)
        End If
        Return tempGetPoint
    End Function
    Public Shared Sub GetMidLineCurve(reObj As Collection)
        ' Fills midline data for each NewGriderInfo in the one-based Collection and for each entry
        ' of its ObjCol, skipping entries without an element. It works against the shared
        ' PubModule document and application.
        Dim cou As Integer = reObj.Count
        For i As Integer = 1 To cou
            Dim Ginfo As NewGriderInfo = reObj.Item(i)
            If Ginfo.Obj.element Is Nothing Then Continue For
            Call GetMidLineCurve(PubModule.m_doc, PubModule.m_app, Ginfo.Obj.element, Ginfo.GirderMidLine, Ginfo.GirderMidLineAngle, Ginfo.GirderCurve)
            Dim cc As Integer = Ginfo.ObjCol.Count
            For j As Integer = 1 To cc
                Dim Ginfo2 As NewGriderInfo = Ginfo.ObjCol.Item(j)
                If Ginfo2.Obj.element Is Nothing Then Continue For
                Call GetMidLineCurve(PubModule.m_doc, PubModule.m_app, Ginfo2.Obj.element, Ginfo2.GirderMidLine, Ginfo2.GirderMidLineAngle, Ginfo2.GirderCurve)
            Next
        Next
    End Sub
    ''//获取梁属性线curve
    Public Shared Sub GetMidLineCurve(ByVal m_doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByVal element As Element, ByRef MidLine As GraphicsBlock, ByRef MidLineAngle As Double, ByRef MidCurve As Curve)
        If element Is Nothing Then Exit Sub

        ' Only missing pieces are filled: an existing MidLine keeps the angle passed in, and an
        ' existing MidCurve is not replaced, so a repeated call only retries what is still
        ' Nothing.
        If MidLine Is Nothing Then
            Graphics2D.GetLocationGraphy(m_doc, m_app, element, MidLine)
            MidLineAngle = Cx2DGeometry.GetLineAngle(MidLine, True)
        End If
        If MidCurve Is Nothing Then MidCurve = GetLocationCurve(element, MidLine)
    End Sub
    ''//取梁的curve
    Public Shared Function GetLocationCurve(element As Element, MidLine As GraphicsBlock) As Curve
        ' The element's own location curve is used when present. Otherwise the 2D midline, with
        ' coordinates divided by 304.8 to go from millimetres to feet, is lifted to the height of
        ' the first top face at its parameter centre. A PolyLineBlock becomes a line between its
        ' ends and an ArcBlock a three-point arc through its midpoint; other block types give
        ' Nothing. The top-face lookup expects at least one face in the list.
        Dim MidCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(element)
        If MidCurve Is Nothing Then
            If MidLine Is Nothing Then Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, element, MidLine)
            If Not MidLine Is Nothing Then
                Dim AllTopFace As List(Of PlanarFace) = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(PubModule.m_doc, PubModule.m_app, element) ''//获取属性体的所有顶面facelist(listFace)
                Dim girderHeight As Double = AllTopFace(0).Evaluate(New UV(0.5, 0.5)).Z
                If TypeOf (MidLine) Is PolyLineBlock Then
                    Dim begpoint1 As New PointDouble, endpoint1 As New PointDouble
                    MidLine.GetBegEndPoint(begpoint1, endpoint1)
                    MidCurve = Line.CreateBound(New XYZ(begpoint1.X / 304.8, begpoint1.Y / 304.8, girderHeight), New XYZ(endpoint1.X / 304.8, endpoint1.Y / 304.8, girderHeight))

                ElseIf TypeOf (MidLine) Is ArcBlock Then
                    Dim begpoint1 As New PointDouble, endpoint1 As New PointDouble
                    MidLine.GetBegEndPoint(begpoint1, endpoint1)
                    Dim tempMiddlePt As PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(MidLine)
                    MidCurve = Arc.Create(New XYZ(begpoint1.X / 304.8, begpoint1.Y / 304.8, girderHeight), New XYZ(endpoint1.X / 304.8, endpoint1.Y / 304.8, girderHeight), New XYZ(tempMiddlePt.X / 304.8, tempMiddlePt.Y / 304.8, girderHeight))
                End If
            End If
        End If
        Return MidCurve
    End Function
    ''//判断2个法向是否平行
    Public Shared Function NormalParallel(Normal1 As XYZ, Normal2 As XYZ, Optional Precision As Double = 0.001) As Boolean
        ' Zero vectors never count as parallel. AngleTo gives 0 to π, so vectors in the same or
        ' opposite direction both pass within Precision radians; the 0.01 used by
        ' GetGirderUpDownXYZ is about 0.57 degrees.
        If Normal1.IsAlmostEqualTo(New XYZ) Then Return False
        If Normal2.IsAlmostEqualTo(New XYZ) Then Return False
        Dim angle As Double = Normal1.AngleTo(Normal2)
        If Math.Abs(angle) < Precision Or Math.Abs(Math.Abs(angle) - Math.PI) < Precision Then Return True

        Return False
    End Function
    ''//右侧找另外2个点的法向量的外面
    Public Shared Function GetOutsideXYZ(LineXYZ1 As XYZ, LineXYZ2 As XYZ, x As Double, y As Double, z As Double, GJType As String) As XYZ
        ' Returns a point offset from LineXYZ2 by amounts converted with Unit.CovertToYC, along
        ' the first axis that the segment from LineXYZ1 is not parallel to. Unless GJType contains
        ' SectionCol, the Z axis is tried first, moving up for ajcol55c and down otherwise; after
        ' that come X, Y and the x,y,z diagonal, each moved in the negative direction.
        Dim tempXYZ1 As XYZ = LineXYZ2 - LineXYZ1
        Dim PXYZ1 As XYZ = Nothing
        ' Example: a segment along X with z = 50 and a GJType containing neither SectionCol nor
        ' ajcol55c is not parallel to (0, 0, 50), so the result is LineXYZ2 lowered by
        ' CovertToYC(50). A zero amount makes a zero test vector, which NormalParallel rejects, so
        ' that axis test passes.
        If Not GJType.Contains(LJStringClass.SectionCol) AndAlso Not NormalParallel(tempXYZ1, New XYZ(0, 0, z), 0.001) Then
            If GJType.Contains(LJStringClass.ajcol55c) Then
                PXYZ1 = New XYZ(LineXYZ2.X, LineXYZ2.Y, LineXYZ2.Z + GraphicsMathLib.Unit.CovertToYC(z))
            Else
                PXYZ1 = New XYZ(LineXYZ2.X, LineXYZ2.Y, LineXYZ2.Z - GraphicsMathLib.Unit.CovertToYC(z))
            End If
        ElseIf Not NormalParallel(tempXYZ1, New XYZ(x, 0, 0), 0.001) Then
            PXYZ1 = New XYZ(LineXYZ2.X - GraphicsMathLib.Unit.CovertToYC(x), LineXYZ2.Y, LineXYZ2.Z)
        ElseIf Not NormalParallel(tempXYZ1, New XYZ(0, y, 0), 0.001) Then
            PXYZ1 = New XYZ(LineXYZ2.X, LineXYZ2.Y - GraphicsMathLib.Unit.CovertToYC(y), LineXYZ2.Z)
        ElseIf Not NormalParallel(tempXYZ1, New XYZ(x, y, z), 0.001) Then
            PXYZ1 = New XYZ(LineXYZ2.X - GraphicsMathLib.Unit.CovertToYC(x), LineXYZ2.Y - GraphicsMathLib.Unit.CovertToYC(y), LineXYZ2.Z - GraphicsMathLib.Unit.CovertToYC(z))
        Else
            PXYZ1 = GetOutsideXYZ(LineXYZ1, LineXYZ2, x + 1.0, y + 2.0, z + 3.0, "")
        End If
        Return PXYZ1
    End Function

    ''//获取垂直立管和跨板立杆编组
    Public Shared Sub GetfjAndKbmjGroup(doc As Document, ByRef elem As Element)
        ' Only a Group with no class value of its own is examined. elem is replaced by the first
        ' member whose class is strhh, DictionaryHH or FddiHH, and stays the Group when no member
        ' matches. Property reads and member lookups go through PubModule.m_doc, not the doc
        ' parameter.
        If TypeOf elem Is Group Then
            Dim elemStr As String = RevitDBOClass.GetPropertyValue(elem, ConstLinkStringClass.ElementClass, PubModule.m_doc)
            If elemStr = "" Or elemStr = Nothing Then
                Dim GroupIdliststance As Group = elem
                Dim idlist As List(Of ElementId) = GroupIdliststance.GetMemberIds()
                For Each iD As ElementId In idlist
                    ''//如果编组中有分集管
                    Dim tempelem As Element = PubModule.m_doc.GetElement(iD)
                    elemStr = RevitDBOClass.GetPropertyValue(tempelem, ConstLinkStringClass.ElementClass, PubModule.m_doc)
                    If elemStr = LJStringClass.strhh Then
                        elem = tempelem
                        Exit For
                    ElseIf elemStr = LJStringClass.DictionaryHH Then
                        elem = tempelem
                        Exit For
                    ElseIf elemStr = LJStringClass.FddiHH Then
                        elem = tempelem
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

#Region "获取筛选钢筋构件"
    ''//获取筛选钢筋构件
    Public Shared Function GetEntityRebar(doc As Document) As FilteredElementCollector
        ' Looks up the GUID stored under SpecificMark, builds an extensible-storage quick filter
        ' for it through RevitVersionClass, and returns the collector without iterating it, so
        ' callers can chain more filters before elements are fetched.
        Dim g As New Guid
        If RevitDBOClass.m_GJGuidColl.Contains(LJStringClass.SpecificMark) Then g = RevitDBOClass.m_GJGuidColl.Item(LJStringClass.SpecificMark)
        Dim filter As ElementQuickFilter = RevitVersionClass.NewExtensibleStorageFilter(g)
        Dim colObject As FilteredElementCollector = New FilteredElementCollector(doc).WherePasses(filter)
        Return colObject
    End Function

    '获取所有楼层标高
    Public Shared Function GetAllLevels(ByVal m_doc As Document) As List(Of Element)
        Dim ListFloorAll As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(m_doc)
        Dim tempList As New List(Of Element)
        ' The loop stops at Count - 2, so the last FloorDefinition from GetRevitFloor is left out,
        ' and one or no floors give an empty list. Each remaining entry is resolved to its Element
        ' through mElementId.
        For i As Integer = 0 To ListFloorAll.Count - 2
            Dim elm As FloorDefinition = ListFloorAll(i)
            Dim curelem As Element = m_doc.GetElement(elm.mElementId)
            tempList.Add(curelem)
        Next
        Return tempList
    End Function
#End Region
End Class
