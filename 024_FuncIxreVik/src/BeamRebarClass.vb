' Assigns each Rebar element a classification label and its number parameter, and collects the
' results into a dictionary keyed by element id that GetReabrNumberDic can regroup by label.
' GetRebarDataClassList either dispatches on a key string to a framing or column classifier, or,
' in its two-argument form, reads stored parameters only. The framing classifier falls back to
' JudgeBeam, which picks one centerline curve and lets JudgeType measure its midpoint against the
' host's top and bottom faces, using GetBeamList when those faces do not cover that point.
' GetHoopLine separately builds short lines across every bar position.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Imports System.Windows.Forms
Imports GraphicsMathLib
Imports RevitGeometryLib
Imports Autodesk.Revit

Public Class BeamRebarClass
    ''' <summary>
    ''' 返回梁中钢筋分类和编号字典
    ''' </summary>
    ''' <param name="doc"></param>
    Public Shared Function GetRebarDataClassList(ByVal doc As Document, ByVal HostRebarList As List(Of Rebar), ByVal key As String) As Dictionary(Of ElementId, RebarClassData)
        Dim beamRebarDic As New Dictionary(Of ElementId, RebarClassData)
        Select Case key
            Case "梁"
                beamRebarDic = BeamRebarClass.GetBeamRebarDataClassList(doc, HostRebarList)
            Case "柱"
                beamRebarDic = BeamRebarClass.GetColumnRebarDataClassList(doc, HostRebarList)
        End Select
        Return beamRebarDic
    End Function
    ''' <summary>
    ''' 此函数不适用于钢筋与柱子交接处的钢筋获取，仅为获取钢筋归类信息，可应用归类修改
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="HostRebarList"></param>
    ''' <returns></returns>
    Public Shared Function GetRebarDataClassList(ByVal doc As Document, ByVal HostRebarList As List(Of Rebar)) As Dictionary(Of ElementId, RebarClassData)
        Dim beamRebarDic As New Dictionary(Of ElementId, RebarClassData)
        For Each rebarEle As Rebar In HostRebarList
            ' Duplicate ids in the input are skipped so the Add below cannot throw; the first
            ' occurrence is kept.
            If beamRebarDic.ContainsKey(rebarEle.Id) Then Continue For
            Dim rebarNumStr As String = ""
            Dim className As String = ""
            ' OrElse short-circuits, so index (0) is read only when the parameter exists, and VB
            ' string equality treats Nothing as "", so a null value also falls back.
            If rebarEle.GetParameters("钢筋归类").Count = 0 OrElse rebarEle.GetParameters("钢筋归类")(0).AsString = "" Then
                className = RevitDBOClass.GetPropertyValue(rebarEle, "构件类型", doc)
            Else
                className = rebarEle.GetParameters("钢筋归类")(0).AsString
            End If

            If rebarEle.GetParameters("钢筋编号").Count > 0 Then
                rebarNumStr = rebarEle.GetParameters("钢筋编号")(0).AsString
            End If

            Dim aRebar As New RebarClassData
            aRebar.ClassName = className
            ' If(...) turns a Nothing returned by AsString into "", so RebarNumber is never
            ' Nothing.
            aRebar.RebarNumber = If(rebarNumStr, "")
            aRebar.RebarId = rebarEle.Id
            beamRebarDic.Add(rebarEle.Id, aRebar)
        Next
        Return beamRebarDic
    End Function
    ''' <summary>
    ''' 获取 面筋 底筋 侧面筋 箍筋
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="HostRebarList"></param>
    ''' <returns></returns>
    Private Shared Function GetBeamRebarDataClassList(ByVal doc As Document, ByVal HostRebarList As List(Of Rebar)) As Dictionary(Of ElementId, RebarClassData)
        Dim beamRebarDic As New Dictionary(Of ElementId, RebarClassData)
        For Each rebarEle As Rebar In HostRebarList
            If beamRebarDic.ContainsKey(rebarEle.Id) Then Continue For
            Dim rebarNumStr As String = ""
            If rebarEle.GetParameters("钢筋编号").Count > 0 Then
                rebarNumStr = rebarEle.GetParameters("钢筋编号")(0).AsString
            End If

            Dim className As String = ""
            If rebarEle.GetParameters("注释").Count = 0 OrElse rebarEle.GetParameters("注释")(0).AsString = "" Then
                className = "侧面筋"
                If rebarEle.GetParameters("样式").Count > 0 AndAlso rebarEle.GetParameters("样式")(0).AsValueString = "镫筋/箍筋" Then
                    Dim lst As New List(Of Double)
                    ' Collects non-zero values, rounded to three decimals, from shared parameters
                    ' whose BuiltInParameter is INVALID, stopping as soon as two are found.
                    For Each par As Parameter In rebarEle.Parameters
                        If Not par.IsShared Then Continue For
                        If TypeOf par.Definition Is InternalDefinition AndAlso CType(par.Definition, InternalDefinition).BuiltInParameter.ToString.ToUpper = "INVALID".ToUpper Then
                            If par.AsDouble = 0 Then
                                Continue For
                            End If
                            lst.Add(Math.Round(par.AsDouble, 3, MidpointRounding.AwayFromZero))
                            If lst.Count = 2 Then
                                Exit For
                            End If
                        End If
                    Next
                    ' Exactly two non-zero values give "箍筋", and zero or one gives "拉筋"; e.g.
                    ' values 0, 1.25 and 0.6 produce two entries, so the result is "箍筋".
                    If lst.Count = 2 Then
                        className = "箍筋"
                    Else
                        className = "拉筋"
                    End If
                Else
                    ' JudgeBeam returns "" when the host has no curve location, so such bars get
                    ' an empty label.
                    className = JudgeBeam(rebarEle, doc, doc.GetElement(rebarEle.GetHostId))
                End If
            Else
                className = rebarEle.GetParameters("注释")(0).AsString
            End If

            Dim aRebar As New RebarClassData
            aRebar.ClassName = className
            aRebar.RebarNumber = If(rebarNumStr, "")
            aRebar.RebarId = rebarEle.Id
            beamRebarDic.Add(rebarEle.Id, aRebar)
        Next
        Return beamRebarDic
    End Function
    ''' <summary>
    ''' Labels bars for a column host: "注释" overrides; otherwise the label is "纵筋" unless the style
    ''' or the centerline curve count marks the bar as "箍筋".
    ''' </summary>
    Private Shared Function GetColumnRebarDataClassList(ByVal doc As Document, ByVal HostRebarList As List(Of Rebar)) As Dictionary(Of ElementId, RebarClassData)
        Dim ColumnRebarDic As New Dictionary(Of ElementId, RebarClassData)
        For Each rebarEle As Rebar In HostRebarList
            If ColumnRebarDic.ContainsKey(rebarEle.Id) Then Continue For
            Dim rebarNumStr As String = ""
            If rebarEle.GetParameters("钢筋编号").Count > 0 Then
                rebarNumStr = rebarEle.GetParameters("钢筋编号")(0).AsString
            End If

            Dim className As String = ""
            Dim lst = RevitVersionClass.GetCenterlineCurves(rebarEle, False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0).ToList

            If rebarEle.GetParameters("注释").Count = 0 OrElse rebarEle.GetParameters("注释")(0).AsString = "" Then
                className = "纵筋"
                ' AndAlso binds tighter than OrElse, so this reads (style exists AndAlso style is
                ' "镫筋/箍筋") OrElse more than five curves; e.g. an unstyled bar with six centerline
                ' curves becomes "箍筋".
                If rebarEle.GetParameters("样式").Count > 0 AndAlso rebarEle.GetParameters("样式")(0).AsValueString = "镫筋/箍筋" OrElse lst.Count > 5 Then
                    className = "箍筋"
                End If
            Else
                className = rebarEle.GetParameters("注释")(0).AsString
            End If

            Dim aRebar As New RebarClassData
            aRebar.ClassName = className
            aRebar.RebarNumber = If(rebarNumStr, "")
            aRebar.RebarId = rebarEle.Id
            ColumnRebarDic.Add(rebarEle.Id, aRebar)
        Next
        Return ColumnRebarDic
    End Function
    ''' <summary>
    ''' 获取钢筋空间位置，垂直于主筋布置方向布置
    ''' </summary>
    ''' <param name="rebarIdList"></param>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function GetHoopLine(ByVal rebarIdList As List(Of ElementId), ByVal HostLine As Curve, ByVal doc As Document, ByVal value As Double) As List(Of Curve)
        ' Converts millimetres to Revit's internal feet and halves the result, so each line
        ' reaches that far on both sides of its centre; e.g. 400 gives about 0.656 ft each way,
        ' 400 mm in total.
        value = value / 304.8 / 2
        Dim lines As New List(Of Curve)
        For Each rebarId As ElementId In rebarIdList
            Dim rebarEle = CType(doc.GetElement(rebarId), Rebar)
            Dim lst_lineOrigin As New List(Of Curve)
            ' Bars with no driving curves contribute no lines.
            lst_lineOrigin = RevitVersionClass.ComputeDrivingCurves(doc, rebarEle)
            If lst_lineOrigin.Count = 0 Then Continue For
            ' Sentinels ensure the first endpoint replaces them; the loop builds an axis-aligned
            ' box over both ends of every driving curve.
            Dim minX As Double = 99999999
            Dim minY As Double = 99999999
            Dim minZ As Double = 99999999
            Dim maxX As Double = -99999999
            Dim maxY As Double = -99999999
            Dim maxZ As Double = -99999999
            For Each l In lst_lineOrigin
                Dim newPoint = l.GetEndPoint(0)
                minX = Math.Min(minX, newPoint.X)
                minY = Math.Min(minY, newPoint.Y)
                minZ = Math.Min(minZ, newPoint.Z)
                maxX = Math.Max(maxX, newPoint.X)
                maxY = Math.Max(maxY, newPoint.Y)
                maxZ = Math.Max(maxZ, newPoint.Z)
                newPoint = l.GetEndPoint(1)
                minX = Math.Min(minX, newPoint.X)
                minY = Math.Min(minY, newPoint.Y)
                minZ = Math.Min(minZ, newPoint.Z)
                maxX = Math.Max(maxX, newPoint.X)
                maxY = Math.Max(maxY, newPoint.Y)
                maxZ = Math.Max(maxZ, newPoint.Z)
            Next
            Dim lineOrigin As Line = Nothing
            Dim dir As XYZ = Nothing
            ' For a straight host, the line starts from the box's minimum corner and runs
            ' perpendicular to both the host direction and the active view direction; any non-Line
            ' host must be an Arc for the casts below.
            If TypeOf (HostLine) Is Line Then
                dir = CType(HostLine, Line).Direction.CrossProduct(doc.ActiveView.ViewDirection).Normalize()
                lineOrigin = Line.CreateBound(New XYZ(minX, minY, minZ) - dir * value, New XYZ(minX, minY, minZ) + dir * value)
            Else
                ' For an arc host, the axis through the arc centre along its normal is made
                ' unbound and the box centre is projected onto it, so dir points radially from the
                ' axis to the bar, and the line is centred on the box centre.
                Dim hostline1 = Line.CreateBound(CType(HostLine, Arc).Center + CType(HostLine, Arc).Normal, CType(HostLine, Arc).Center - CType(HostLine, Arc).Normal)
                hostline1.MakeUnbound()
                Dim pt1 = hostline1.Project(New XYZ((maxX + minX) / 2, (maxY + minY) / 2, (maxZ + minZ) / 2)).XYZPoint
                dir = New XYZ((maxX + minX) / 2, (maxY + minY) / 2, (maxZ + minZ) / 2).Subtract(pt1).Normalize()
                lineOrigin = Line.CreateBound(New XYZ((maxX + minX) / 2, (maxY + minY) / 2, (maxZ + minZ) / 2) - dir * value, New XYZ((maxX + minX) / 2, (maxY + minY) / 2, (maxZ + minZ) / 2) + dir * value)
            End If

            ' Yields one line per bar position: each later position shifts the previous line by
            ' RebarNormal times the "间距" value, so position i sits i-1 spacings from the first;
            ' e.g. three positions at 0.5 ft give offsets 0, 0.5 and 1.0 ft.
            For i As Integer = 1 To rebarEle.NumberOfBarPositions
                If i <> 1 Then
                    Dim rebarPosionVec = RevitVersionClass.RebarNormal(rebarEle)
                    rebarPosionVec = rebarPosionVec * rebarEle.GetParameters("间距")(0).AsDouble
                    lineOrigin = CType(lineOrigin.CreateTransformed(Transform.CreateTranslation(rebarPosionVec)), Line)
                End If
                lines.Add(lineOrigin)
            Next
        Next
        Return lines
    End Function
    ''' <summary>
    ''' 返回钢筋类别和它含有的所有编号字典
    ''' </summary>
    ''' <param name="RebarDataDic"></param>
    ''' <returns></returns>
    Public Shared Function GetReabrNumberDic(ByVal RebarDataDic As Dictionary(Of ElementId, RebarClassData)) As Dictionary(Of String, List(Of RebarClassData))
        '返回梁中钢筋分类和编号字典
        Dim _DicBeamClassNumber As New Dictionary(Of String, List(Of RebarClassData))
        For Each _RebarData As RebarClassData In RebarDataDic.Values.ToList
            Dim _key As String = _RebarData.ClassName
            If Not _DicBeamClassNumber.ContainsKey(_key) Then
                _DicBeamClassNumber.Add(_key, New List(Of RebarClassData))
            End If
            _DicBeamClassNumber(_key).Add(_RebarData)
        Next
        Return _DicBeamClassNumber
    End Function
    ''' <summary>
    ''' 判断梁筋，箍筋，面筋，侧面筋，底筋
    ''' </summary>
    ''' <param name="rebarEle"></param>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Private Shared Function JudgeBeam(ByVal rebarEle As Rebar, ByVal doc As Document, ByVal fathId As Element) As String
        Dim resultType As String = ""
        ' Hosts without a curve location yield "" immediately.
        If Not TypeOf fathId.Location Is LocationCurve Then Return ""
        Dim lineDirection = CType(fathId.Location, LocationCurve).Curve

        RevitGeometryLib.GeometryOperation.ExtendCurve(lineDirection, 0.001, 2, 999)

        Dim linelist = RevitVersionClass.GetCenterlineCurves(rebarEle, False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0).ToList
        Dim op As New Options
        Dim lstBeamLine As New List(Of Curve)
        ' Only bound lines and arcs are counted, so other curve types never affect the
        ' four/one/other branching.
        For Each l In linelist
            If TypeOf l Is Line Then
                If CType(l, Line).IsBound Then
                    lstBeamLine.Add(CType(l, Line))
                End If
            ElseIf TypeOf l Is Arc Then
                If CType(l, Arc).IsBound Then
                    lstBeamLine.Add(CType(l, Arc))
                End If
            End If
        Next
        If lstBeamLine.Count = 4 Then
            resultType = "面筋"
        ElseIf lstBeamLine.Count = 1 Then
            ' The "截面宽度" value string is compared in millimetres with the curve length converted
            ' from feet via 304.8; e.g. a width of 300 and a 0.9 ft curve (about 274 mm) give 26 ≥
            ' 0, so the label is "垫铁".
            If fathId.GetParameters("截面宽度").Count > 0 AndAlso CDbl(fathId.GetParameters("截面宽度")(0).AsValueString) - (lstBeamLine(0).Length * 304.8) >= 0 Then
                resultType = "垫铁"
            Else
                ' A normalized parameter of 0.5 evaluates the curve's midpoint.
                Dim CenterPoint = lstBeamLine(0).Evaluate(0.5, True)
                Dim downfaces = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, fathId)
                Dim downface = downfaces(0)
                Dim upfaces = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, fathId)
                Dim upface = upfaces(0)
                Dim upf = upface.Project(CenterPoint)
                Dim downf = downface.Project(CenterPoint)
                ' Both of the host's first top and bottom faces must project the midpoint before
                ' they are used; otherwise the faces of intersecting framing are tried.
                If upf IsNot Nothing And downf IsNot Nothing Then
                    resultType = JudgeType(CenterPoint, downface, upface)
                Else
                    ' The first intersecting framing element whose faces both project the midpoint
                    ' decides the label; if none does, "" is returned.
                    Dim nextBeamEles = GetBeamList(rebarEle, doc)
                    For Each beamEle In nextBeamEles
                        If TypeOf beamEle.Location Is LocationPoint Then Continue For
                        Dim beamCurve = CType(beamEle.Location, LocationCurve).Curve
                        Dim down = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, beamEle)

                        Dim downfa = down(0)
                        Dim up = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, beamEle)
                        Dim upfa = up(0)
                        Dim upff = upfa.Project(CenterPoint)
                        Dim downff = downfa.Project(CenterPoint)
                        If upff IsNot Nothing And downff IsNot Nothing Then
                            resultType = JudgeType(CenterPoint, downfa, upfa)
                            Return resultType
                        End If
                    Next
                    Return resultType
                End If
            End If
            Return resultType
        Else
            ' The longest bound curve length, used below to pick which arc is judged.
            Dim maxcurvelength = (From e In lstBeamLine Select e.Length).Max
            Dim tfs = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, fathId)
            Dim tf = tfs(0)
            Dim vect = tf.FaceNormal
            ' The loop returns on the first curve that passes its filter, so only one curve is
            ' ever judged, and "" results when none passes.
            For Each rebarCurve In lstBeamLine
                If TypeOf rebarCurve Is Line Then
                    If Not ((Math.Abs(CType(rebarCurve, Line).Direction.AngleTo(vect) - Math.PI / 2) < 0.001 Or Math.Abs(CType(rebarCurve, Line).Direction.AngleTo(vect) - Math.PI / 2 * 3)) < 0.001) Then
                        Continue For
                    End If
                ElseIf TypeOf rebarCurve Is Arc Then
                    ' Exact equality is reliable because maxcurvelength comes from these same
                    ' Length values.
                    If rebarCurve.Length <> maxcurvelength Then
                        Continue For
                    End If
                End If
                Dim CenterPoint = rebarCurve.Evaluate(0.5, True)
                Dim downfaces = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, fathId)
                Dim downface = downfaces(0)
                Dim upfaces = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, fathId)
                Dim upface = upfaces(0)
                Dim upf = upface.Project(CenterPoint)
                Dim downf = downface.Project(CenterPoint)
                If upf IsNot Nothing And downf IsNot Nothing Then
                    resultType = JudgeType(CenterPoint, downface, upface)
                Else
                    ' Collects every intersecting framing element whose top and bottom faces both
                    ' project the midpoint; with none, the label stays "".
                    Dim nextBeamEles = GetBeamList(rebarEle, doc)
                    Dim rightEles As New List(Of Element)
                    For Each beamEle In nextBeamEles
                        If TypeOf beamEle.Location Is LocationPoint Then Continue For
                        Dim curve1 = CType(beamEle.Location, LocationCurve).Curve
                        Dim down = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, beamEle)
                        Dim downfa = down(0)
                        Dim up = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, beamEle)
                        Dim upfa = up(0)
                        Dim upff = upfa.Project(CenterPoint)
                        Dim downff = downfa.Project(CenterPoint)
                        If upff IsNot Nothing And downff IsNot Nothing Then
                            rightEles.Add(beamEle)
                        End If
                    Next

                    ' Among several candidates, the one whose active-view bounding-box minimum is
                    ' farthest from the curve's end point is used; e.g. distances of 1.2 and 3.5
                    ' ft select the second.
                    If rightEles.Count > 1 Then
                        Dim Maxdistance As Double = -9000
                        Dim lastele As Element = Nothing
                        For Each beamEle In rightEles
                            Dim pt = rebarCurve.GetEndPoint(1) '最后一个点
                            Dim minPoint = beamEle.BoundingBox(doc.ActiveView).Min '利用左下角点，距离较大的
                            Dim dis = Line.CreateBound(pt, minPoint).Length
                            If dis > Maxdistance Then
                                lastele = beamEle
                                Maxdistance = dis
                            End If
                        Next
                        Dim down = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, lastele)
                        Dim downfa = down(0)
                        Dim up = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, lastele)
                        Dim upfa = up(0)
                        resultType = JudgeType(CenterPoint, downfa, upfa)
                    ElseIf rightEles.Count = 1 Then
                        Dim down = RevitGeometryLib.GeometryGraphy.GetBottomFaceFromInstance(doc, doc.Application, rightEles(0))
                        Dim downfa = down(0)
                        Dim up = RevitGeometryLib.GeometryGraphy.GetTopFaceFromInstance(doc, doc.Application, rightEles(0))
                        Dim upfa = up(0)
                        resultType = JudgeType(CenterPoint, downfa, upfa)
                    End If
                End If
                Return resultType
            Next
        End If
        Return resultType
    End Function
    ''' <summary>
    ''' 模型范围内相交的梁殊荣
    ''' </summary>
    ''' <param name="rebarEle"></param>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Private Shared Function GetBeamList(ByVal rebarEle As Element, ByVal doc As Document) As List(Of Element)
        Dim CollectorBeam As New FilteredElementCollector(doc)
        Dim BeamIdList As List(Of ElementId) = CollectorBeam.OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElementIds.ToList
        Dim box = rebarEle.BoundingBox(doc.ActiveView)
        Dim lsele = RevitLibIxreVik.RevitIntersectClass.GetElementByBox(doc, box, BeamIdList).ToList
        Return lsele
    End Function
    ''' <summary>
    ''' 判断类型
    ''' </summary>
    ''' <param name="centerXyz"></param>
    ''' <param name="downf"></param>
    ''' <param name="upf"></param>
    ''' <returns></returns>
    Private Shared Function JudgeType(ByVal centerXyz As XYZ, ByVal downf As Face, ByVal upf As Face) As String
        Dim resultType As String = ""
        Dim ConventionalValue As Double = 0.3116797900262467
        Dim upValue As Double = 0
        If upf.Project(centerXyz) IsNot Nothing AndAlso upf.Project(centerXyz).XYZPoint IsNot Nothing Then
            upValue = upf.Project(centerXyz).XYZPoint.DistanceTo(centerXyz)
        End If
        Dim downValue As Double = 0
        If downf.Project(centerXyz) IsNot Nothing AndAlso downf.Project(centerXyz).XYZPoint IsNot Nothing Then
            downValue = downf.Project(centerXyz).XYZPoint.DistanceTo(centerXyz)
        End If

        If downValue < upValue Then
            If (ConventionalValue - downValue) > 0 Then
                resultType = "底筋"
            Else
                resultType = "侧面筋"
            End If
        Else
            If (ConventionalValue - upValue) > 0 Then
                resultType = "面筋"
            Else
                resultType = "侧面筋"
            End If
        End If
        Return resultType
    End Function
End Class
