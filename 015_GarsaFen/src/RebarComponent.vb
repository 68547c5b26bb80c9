' Draws a slab rebar mark in the active Revit view: a detail line clipped to the host floor, end
' markers shaped by the rebar type's component-type property, and a centred text note built from
' the type's name and rebar-spec property. Both NewGroup_MJ overloads read the type element, open
' one transaction, create the line and text, ask LineG for the markers, restyle everything with a
' Lines subcategory matching the component type when one exists, and group the pieces. The group
' then gets the entity read from the text type and the owning host ids, and
' GeometryClass.UpdateIds is called for each host with the group id. The list overload clips an
' extended stroke against several hosts and merges the pieces into one line. UpdateHostElemInfo
' keeps a semicolon-separated id list on a host and drops ids whose elements no longer exist.
Imports Autodesk.Revit.DB
Imports ComponentFunctionLib
Imports Autodesk.Revit.UI
Imports RevitGeometryLib
Imports RevitLibIxreVik

Public Class RebarComponent
    ''' <summary>
    ''' Scales keepSpace when the text origin is shifted along VecOne.
    ''' </summary>
    Private Shared TextSpace As Double = 0.6

    ''' <summary>
    ''' Single-host version: exits silently on a missing type id or element, and shows a message box
    ''' for a non-line stroke or missing rebar spec.
    ''' </summary>
    Public Shared Sub NewGroup_MJ(ByVal doc As Document, ByVal curve As Curve, ByVal typeId As ElementId, ByVal hostElem As Element)
        If typeId Is Nothing Then Exit Sub
        Dim rebarType As Element = doc.GetElement(typeId)
        If rebarType Is Nothing Then Exit Sub

        ' Only a straight Line stroke is accepted; the message asks the user to draw with a
        ' straight line.
        If TypeOf curve Is Line = False Then
            MsgBox("请使用直线绘制！", , "提示：")
            Exit Sub
        End If

        Dim fname As String = RevitDBOClass.GetPropertyValue(rebarType, "构件类型", doc)

        Dim KeepOut As Integer = 1   ' 1上左 2下右
        Dim field As Integer = 1

        ' KeepOut becomes LineG's marker type: top-face bars get straight ticks (1), bottom-face
        ' bars get arcs (2), temperature bars get crossed ticks (3), and any other value keeps 1.
        Select Case fname
            Case "板面筋"
                KeepOut = 1
                field = 1
            Case "板底筋"
                KeepOut = 2
                field = -1
            Case "板温度筋"
                KeepOut = 3
                field = 1
        End Select


        Dim subCategory As Category = Nothing
        ' The subcategory is looked up by the exact component-type text, so an unmatched name
        ' leaves the default line style.
        If doc.Settings.Categories.Item(BuiltInCategory.OST_Lines).SubCategories.Contains(fname) Then
            subCategory = doc.Settings.Categories.Item(BuiltInCategory.OST_Lines).SubCategories.Item(fname)
        End If

        '钢筋信息
        Dim content As String = RevitDBOClass.GetPropertyValue(rebarType, "钢筋型号", doc)
        ' VB string comparison treats Nothing as equal to "", so a missing property also stops
        ' here, before any transaction is opened.
        If content = "" Then
            MsgBox("钢筋信息不完整", , "提示：")
            Exit Sub
        End If
        ' The label joins type name and spec with a colon, e.g. name "B1" and spec "C10@200" give
        ' "B1:C10@200".
        content = rebarType.Name + ":" + content

        ' All elements below live in this one transaction; Finally commits whatever is still open,
        ' including after an early Exit Sub inside the Try.
        Dim T As New Transaction(doc, "New Group")
        T.Start()
        Dim Group As Autodesk.Revit.DB.Group = Nothing
        Try
            Dim curve1 As Curve = GeometryMath.GetCurveInFloor(doc, curve, hostElem)
            ' Exit Sub here still runs Finally, which commits a transaction in which nothing has
            ' been created yet.
            If (curve1 Is Nothing) Then Exit Sub
            Dim ths As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, curve1)

            Dim keepSpace As Integer = 0
            Dim spaceSpace As Double = 0
            Dim VecZero As XYZ = XYZ.BasisX
            Dim VecOne As XYZ = XYZ.BasisY
            Dim VecTwo As XYZ = XYZ.Zero

            ' An exact type check, so only a Line result gets direction vectors; leaving at the
            ' Else still commits the detail line already drawn.
            If curve1.GetType = GetType(Line) Then
                VecZero = CType(curve1, Line).Direction
                ' VecOne comes from rotating VecZero by −π/2 with MeMatrix and serves as the
                ' text's up direction.
                VecOne = RevitGeometryLib.MeMatrix.MatrixRotationOnZ(VecZero, -Math.PI / 2)
            Else
                Exit Sub
            End If

            ' The same element is used as the rebar type and as a TextNoteType; if it is not a
            ' TextNoteType, the implicit cast throws and the Catch rolls back.
            Dim tnt As TextNoteType = doc.GetElement(typeId)


            ' Because VecTwo is zero and keepSpace and spaceSpace are 0, the origin is the line
            ' midpoint, e.g. ends (0,0,0) and (10,0,0) give (5,0,0).
            Dim OriginPoint As XYZ = (curve1.GetEndPoint(0) + curve1.GetEndPoint(1)) / 2 _
                                  - VecTwo - VecOne * TextSpace * keepSpace + spaceSpace * VecOne
            ' The width grows with the label, e.g. 20 characters give 20 × 0.005 = 0.1.
            Dim tn As TextNote = RevitVersionClass.NewTextNote _
                            (doc, doc.ActiveView, tnt, OriginPoint, VecZero, VecOne, content.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, content)
            tn.TextNoteType = tnt

            ' Markers are built on the clipped detail line's ends, so they sit at the slab edges
            ' rather than at the drawn stroke's ends.
            Dim line_s As List(Of CurveElement) = LineG(doc, ths, KeepOut)
            If Not subCategory Is Nothing Then
                ths.LineStyle = subCategory.GetGraphicsStyle(GraphicsStyleType.Projection)
                For Each ite As CurveElement In line_s
                    ite.LineStyle = subCategory.GetGraphicsStyle(GraphicsStyleType.Projection)
                Next
            End If


            Dim ids As New List(Of ElementId)
            ids.Add(ths.Id)
            For Each item As Element In line_s
                ids.Add(item.Id)
            Next
            ids.Add(tn.Id)
            ' The group holds the line, every marker LineG returned, and the text, in that order.
            Group = doc.Create.NewGroup(ids)
            If Not Group Is Nothing Then
                Dim entClassKuang As Autodesk.Revit.DB.ExtensibleStorage.Entity = Nothing
                entClassKuang = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(tn.TextNoteType)
                RevitDBOClass.AddProperty(Group, entClassKuang)
                ' The owning-component property stores the single host id as a decimal string.
                RevitDBOClass.SetProperValue(Group, doc, "所属构件", CStr(hostElem.Id.IntegerValue))

                GeometryClass.UpdateIds(doc, hostElem, fname, Group.Id, fname)
            End If
        Catch ex As Exception
            ' Rolling back here leaves the status not Started, so Finally does not commit as well.
            If T.GetStatus() = TransactionStatus.Started Then T.RollBack()
            MsgBox("成组异常", , "异常")
        Finally
            If T.GetStatus() = TransactionStatus.Started Then T.Commit()
        End Try
    End Sub


    ''' <summary>
    ''' Multi-host version; it returns True only when a group was created and its properties
    ''' written.
    ''' </summary>
    Public Shared Function NewGroup_MJ(ByVal doc As Document, ByVal curve As Curve, ByVal typeId As ElementId, ByVal hostElems As List(Of Element)) As Boolean
        Dim flag As Boolean = False
        If typeId Is Nothing Then Return flag
        Dim rebarType As Element = doc.GetElement(typeId)
        If rebarType Is Nothing Then Return flag

        If TypeOf curve Is Line = False Then
            MsgBox("请使用直线绘制！", , "提示：")
            Return flag

        End If

        ' The stroke is extended before clipping, so it can reach hosts past its drawn ends.
        curve = GeometryMath.ExtendCurve(curve, 10, 2, -9999)

        Dim fname As String = RevitDBOClass.GetPropertyValue(rebarType, "构件类型", doc)

        Dim KeepOut As Integer = 1   ' 1上左 2下右
        Dim field As Integer = 1

        Select Case fname
            Case "板面筋"
                KeepOut = 1
                field = 1
            Case "板底筋"
                KeepOut = 2
                field = -1
            Case "板温度筋"
                KeepOut = 3
                field = 1
        End Select


        Dim subCategory As Category = Nothing
        If doc.Settings.Categories.Item(BuiltInCategory.OST_Lines).SubCategories.Contains(fname) Then
            subCategory = doc.Settings.Categories.Item(BuiltInCategory.OST_Lines).SubCategories.Item(fname)
        End If
        '钢筋信息
        Dim content As String = RevitDBOClass.GetPropertyValue(rebarType, "钢筋型号", doc)
        If content = "" Then
            MsgBox("钢筋信息不完整", , "提示：")
            Return flag
        End If

        content = rebarType.Name + ":" + content

        Dim T As New Transaction(doc, "New Group")
        T.Start()
        Dim Group As Autodesk.Revit.DB.Group = Nothing
        Try

            ' eles and curves stay parallel: a host is kept only when clipping against it yields a
            ' curve.
            Dim eles As New List(Of Element)
            Dim curves As New List(Of Line)
            For Each ele As Element In hostElems
                Dim curve1 As Curve = GeometryMath.GetCurveInFloor(doc, curve, ele)
                If (curve1 Is Nothing) Then Continue For
                eles.Add(ele)
                curves.Add(curve1)
            Next
            ' The clipped pieces from all hosts are merged into one curve, which carries the
            ' single detail line, text and markers.
            Dim LCur As Curve = GeometryMath.MergerLines(curves)


            Dim ths As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, LCur)

            Dim keepSpace As Integer = 0
            Dim spaceSpace As Double = 0
            Dim VecZero As XYZ = XYZ.BasisX
            Dim VecOne As XYZ = XYZ.BasisY
            Dim VecTwo As XYZ = XYZ.Zero

            If LCur.GetType = GetType(Line) Then
                VecZero = CType(LCur, Line).Direction
                VecOne = RevitGeometryLib.MeMatrix.MatrixRotationOnZ(VecZero, -Math.PI / 2)
            Else
                ' Returning here runs Finally, which commits the detail line already created.
                Return flag
            End If

            Dim tnt As TextNoteType = doc.GetElement(typeId)


            Dim OriginPoint As XYZ = (LCur.GetEndPoint(0) + LCur.GetEndPoint(1)) / 2 _
                                  - VecTwo - VecOne * TextSpace * keepSpace + spaceSpace * VecOne
            Dim tn As TextNote = RevitVersionClass.NewTextNote _
                            (doc, doc.ActiveView, tnt, OriginPoint, VecZero, VecOne, content.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, content)
            tn.TextNoteType = tnt

            Dim line_s As List(Of CurveElement) = LineG(doc, ths, KeepOut)
            If Not subCategory Is Nothing Then
                ths.LineStyle = subCategory.GetGraphicsStyle(GraphicsStyleType.Projection)
                For Each ite As CurveElement In line_s
                    ite.LineStyle = subCategory.GetGraphicsStyle(GraphicsStyleType.Projection)
                Next
            End If


            Dim ids As New List(Of ElementId)
            ids.Add(ths.Id)
            For Each item As Element In line_s
                ids.Add(item.Id)
            Next
            ids.Add(tn.Id)
            Group = doc.Create.NewGroup(ids)
            If Not Group Is Nothing Then
                Dim entClassKuang As Autodesk.Revit.DB.ExtensibleStorage.Entity = Nothing
                entClassKuang = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(tn.TextNoteType)
                RevitDBOClass.AddProperty(Group, entClassKuang)
                ' Host ids are joined with ";" and no trailing separator, e.g. hosts 101 and 205
                ' give "101;205".
                Dim str As String = ""
                Dim index As Integer = 0
                For Each item As Element In eles
                    index += 1
                    str &= item.Id.IntegerValue
                    If Not index = eles.Count Then str += ";"
                Next

                RevitDBOClass.SetProperValue(Group, doc, "所属构件", str)
                ' Every contributing host is passed the same group id.
                For Each item As Element In eles
                    GeometryClass.UpdateIds(doc, item, fname, Group.Id, fname)
                Next
                flag = True
            End If
        Catch ex As Exception
            If T.GetStatus() = TransactionStatus.Started Then T.RollBack()
            MsgBox("成组异常", , "异常")
        Finally
            If T.GetStatus() = TransactionStatus.Started Then T.Commit()
        End Try
        Return flag
    End Function

    ''' <summary>
    ''' Builds end markers for dLine as new detail curves in the active view and returns those
    ''' selected by style: 2 both ends, 0 start only, 1 end only.
    ''' </summary>
    Public Shared Function LineG(ByVal doc As Document, ByVal dLine As DetailCurve, ByVal type As Integer, Optional ByVal style As Integer = 2) As List(Of CurveElement)

        Dim keepSymble As Integer = 1
        Dim vec As XYZ = New XYZ(1, 0, 0)
        Dim vec1 As XYZ = dLine.GeometryCurve.GetEndPoint(1) - dLine.GeometryCurve.GetEndPoint(0)
        ' The counter-clockwise angle from +X picks which side of the line the markers fall on.
        Dim angle As Double = GeometryMath.GetAngleCCW(vec, vec1)

        ' Angles in [0, 3π/4) and above 7π/4 give −1, and [3π/4, 7π/4) gives +1; exactly 7π/4
        ' keeps the initial 1.
        If angle >= 0 And angle < 3 * Math.PI / 4 Then
            keepSymble = -1
        ElseIf angle >= 3 * Math.PI / 4 And angle < 7 * Math.PI / 4 Then
            keepSymble = +1
        ElseIf angle > 7 * Math.PI / 4 Then
            keepSymble = -1
        End If

        ' Arc markers are flipped to the opposite side from tick markers.
        If type = 2 Then
            keepSymble = -keepSymble
        End If

        Dim space As Double = 0.6
        Dim ss As List(Of CurveElement) = New List(Of CurveElement)
        Dim line2 As Line = dLine.GeometryCurve
        ' Rotating the line about Z by ±π/2 gives the perpendicular; e.g. a line along +X with −1
        ' yields vec2 = (0,−0.6,0).
        Dim trf As Transform = Transform.CreateRotation(New XYZ(0, 0, 1), keepSymble * Math.PI / 2)
        Dim l1 As Curve = line2.CreateTransformed(trf)
        Dim vec2 As XYZ = l1.GetEndPoint(1) - l1.GetEndPoint(0)
        vec2 = vec2.Normalize * space

        ' Every detail curve is created in the view before style filters the list, so style only
        ' decides which ones the caller receives.
        If type = 1 Then
            Dim l31 As Line = Line.CreateBound(line2.GetEndPoint(0), line2.GetEndPoint(0) + vec2)
            Dim l32 As Line = Line.CreateBound(line2.GetEndPoint(1), line2.GetEndPoint(1) + vec2)
            Dim c1 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, l31)
            Dim c2 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, l32)
            If style = 2 Then
                ss.Add(c1)
                ss.Add(c2)
            ElseIf style = 0 Then
                ss.Add(c1)
            ElseIf style = 1 Then
                ss.Add(c2)
            End If
        ElseIf type = 2 Then
            Dim vec22 As XYZ = (line2.GetEndPoint(0) - line2.GetEndPoint(1)).Normalize * space
            Dim vec23 As XYZ = (line2.GetEndPoint(1) - line2.GetEndPoint(0)).Normalize * space
            ' Each arc joins an endpoint to endpoint+vec2 and bulges 0.3 beyond the line end; e.g.
            ' for (0,0)-(10,0) with vec2 = (0,0.6), the start arc passes through (−0.3,0.3).
            Dim l31 As Arc = Arc.Create(line2.GetEndPoint(0), line2.GetEndPoint(0) + vec2, (line2.GetEndPoint(0) + line2.GetEndPoint(0) + vec2) / 2 + vec22 * 0.5)
            Dim l32 As Arc = Arc.Create(line2.GetEndPoint(1), line2.GetEndPoint(1) + vec2, (line2.GetEndPoint(1) + line2.GetEndPoint(1) + vec2) / 2 + vec23 * 0.5)
            Dim c1 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, l31)
            Dim c2 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, l32)
            If style = 2 Then
                ss.Add(c1)
                ss.Add(c2)
            ElseIf style = 0 Then
                ss.Add(c1)
            ElseIf style = 1 Then
                ss.Add(c2)
            End If
        ElseIf type = 3 Then
            ' vec23 points inward from the start and vec22 points inward from the end, so each end
            ' gets a V of two strokes 0.6 along the line and ±0.6 across it.
            Dim vec22 As XYZ = (line2.GetEndPoint(0) - line2.GetEndPoint(1)).Normalize * space
            Dim vec23 As XYZ = (line2.GetEndPoint(1) - line2.GetEndPoint(0)).Normalize * space
            Dim l311 As Line = Line.CreateBound(line2.GetEndPoint(0), line2.GetEndPoint(0) + vec23 - vec2)
            Dim l312 As Line = Line.CreateBound(line2.GetEndPoint(0), line2.GetEndPoint(0) + vec23 + vec2)
            Dim l321 As Line = Line.CreateBound(line2.GetEndPoint(1), line2.GetEndPoint(1) + vec22 - vec2)
            Dim l322 As Line = Line.CreateBound(line2.GetEndPoint(1), line2.GetEndPoint(1) + vec22 + vec2)

            Dim c1 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, l311)
            Dim c2 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, l312)
            Dim c3 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, l321)
            Dim c4 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, l322)
            If style = 2 Then
                ss.Add(c1)
                ss.Add(c2)
                ss.Add(c3)
                ss.Add(c4)
            ElseIf style = 0 Then
                ss.Add(c1)
                ss.Add(c2)
            ElseIf style = 1 Then
                ss.Add(c3)
                ss.Add(c4)
            End If
        End If
        ' Any type other than 1–3 returns an empty list.
        Return ss
    End Function

    ''' <summary>
    ''' Appends newRebarId to the semicolon-separated id list stored on hostElem under ClassName and
    ''' writes it back.
    ''' </summary>
    Public Shared Sub UpdateHostElemInfo(ByVal doc As Document, _
                            ByVal hostElem As Element, _
                            ByVal ClassName As String, _
                            ByVal newRebarId As ElementId)
        Dim rebars As String = RevitDBOClass.GetPropertyValue(hostElem, ClassName, doc)

        ' An empty or missing list is replaced by just the new id.
        If rebars Is Nothing OrElse rebars = "" Then
            rebars = newRebarId.IntegerValue
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(hostElem, ClassName, rebars, doc)
            Exit Sub
        Else
            Dim msg() As String = rebars.Split(";")
            Dim newEids As New List(Of ElementId)
            For Each rebarNo As String In msg
                ' Empty tokens, such as those from a trailing ";", are skipped; a non-numeric
                ' token makes CInt throw.
                If rebarNo = "" Then Continue For
                Dim rebarId As New ElementId(CInt(rebarNo))
                Dim rebar As Element = doc.GetElement(rebarId)
                ' Ids whose element no longer exists are dropped, e.g. "12;;34" with 34 deleted
                ' and new id 56 becomes "12;56".
                If rebar Is Nothing Then
                    Continue For
                Else
                    newEids.Add(rebar.Id)
                End If
            Next
            ' The new id is appended without a duplicate check, so an id already in the list
            ' appears twice.
            newEids.Add(newRebarId)
            rebars = ""
            For i As Integer = 0 To newEids.Count - 1
                rebars += newEids(i).ToString
                If i = newEids.Count - 1 Then
                Else
                    rebars += ";"
                End If
            Next
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(hostElem, ClassName, rebars, doc)
        End If
    End Sub
End Class
