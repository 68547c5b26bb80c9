' Places structural columns at evenly spaced interior points of a line or an arc, within an
' external event handler class. For each point it gets a box from checkColumnByPoint, lets
' getColumnUpset settle the top offset, finds structural columns already inside that box, and then
' calls NewColumn. Results are shared with the rest of the class through m_NewElemIds (ids of
' created columns) and m_DelElemIds (ids of existing columns gathered when bCover is set), and
' through the caller's gjDy key list. IsWZZ rotates a wall's location curve, and GetName gives the
' handler's name.
Imports Autodesk.Revit.DB
Imports ComponentFunctionLib.GeometryClass
Imports RevitLibIxreVik.RevitFloorClass
Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitVersionClass
Partial Public Class AutoColEx
    Implements Autodesk.Revit.UI.IExternalEventHandler

    ''' <summary>
    ''' 按照指定的距离，在一条曲线上布置构造柱
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <param name="distance"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function NewColumnForLine(curve As Curve, distance As Double, ruleindex As Integer, ByRef gjDy As List(Of String), columnType As FamilySymbol, level_down As Level, level_up As Level, level_downOffset As Double, level_upOffset As Double, dCurves As List(Of Curve), Optional ByRef cr As CheckResult = Nothing) As Boolean
        ' b and h come from the column type in Revit internal units and are only used to size the
        ' search box for each point.
        Dim b As Double = GetElemParameter(columnType, "b").AsDouble   '州转角柱件宽
        Dim c As Double = GetElemParameter(columnType, "h").AsDouble   '州转角柱件厚
        ' The branch is chosen by runtime type name, so any other curve kind falls through to the
        ' final Return True with no columns placed.
        If curve.GetType.Name = "Line" Then
            Dim line As Line = TryCast(curve, Line)
            If line Is Nothing Then Return False
            ' Example: length 10 and distance 3 give Fix(3.33) = 3, and 10 / 3 >= 3, so num
            ' becomes 4 and the interval is 2.5.
            Dim num As Integer = CInt(Fix(line.Length / distance))
            ' Fix never exceeds Length / distance, so this test holds and the interval ends up
            ' shorter than distance.
            If distance <= (line.Length / num) Then
                num = num + 1
            End If
            If num = 0 Then Return True    '不生成0个构造柱
            Dim intervaldis = line.Length / num
            Dim direction = line.Direction
            ' The unsigned angle is negated when the direction points toward negative Y, giving a
            ' signed rotation for the column about its base point.
            Dim xangle = m_XAxis.AngleTo(direction)
            If direction.Y < 0 Then xangle = -xangle
            ' Points are placed only for i = 1 to num - 1, so the curve's endpoints never get a
            ' column. In the example the columns sit at 2.5, 5 and 7.5.
            For i As Integer = 1 To num - 1 Step 1
                ' upset is reset for every point, so an offset that getColumnUpset sets for one
                ' column does not carry over to the next.
                Dim upset As Double = level_upOffset
                Dim placePoint As XYZ = line.GetEndPoint(0) + direction * intervaldis * i
                Dim bx = checkColumnByPoint(b, c, placePoint, level_down, level_up, level_downOffset, level_upOffset)
                Call getColumnUpset(bx, level_down, level_up, level_downOffset, upset)
                Dim objintersect As IList(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_StructuralColumns, bx) '获取包含的图元
                ' In cover mode, existing columns in the box are queued for deletion once each, by
                ' integer id.
                If bCover = True Then
                    For Each objobj As Element In objintersect
                        If m_DelElemIds.Contains(objobj.Id.IntegerValue) = False Then
                            m_DelElemIds.Add(objobj.Id.IntegerValue)
                        End If
                    Next

                Else
                    ' Otherwise, a column in the box that this run did not create only records a
                    ' failure reason. Placement still goes ahead.
                    For Each objobj As Element In objintersect
                        If m_NewElemIds.Contains(objobj.Id.IntegerValue) = False Then
                            cr.FailReason = "重复布置构造柱"
                        End If
                    Next

                End If
                If dCurves Is Nothing OrElse dCurves.Count = 0 Then
                    Dim newcolumn_id = NewColumn(m_activeDoc, columnType, placePoint, xangle, level_down, level_up, level_downOffset, upset, False)
                    If newcolumn_id IsNot Nothing Then
                        m_NewElemIds.Add(newcolumn_id.IntegerValue)
                        Dim flo = RevitFloorClass.GetFloorLevel(m_activeDoc, level_down)
                        ' The key joins the type id, the rule index and the type id again. gjDy
                        ' keeps each key only once.
                        Dim gjName = columnType.Id.ToString + "_" + ruleindex.ToString() + "_" + columnType.Id.ToString
                        If gjDy.Contains(gjName) = False Then gjDy.Add(gjName)
                    End If
                Else
                    ' The body acts only at the last index, so one column is created per point,
                    ' just as in the empty dCurves case.
                    For j As Integer = 0 To dCurves.Count - 1    '有的布置
                        If j = dCurves.Count - 1 Then
                            Dim newcolumn_id = NewColumn(m_activeDoc, columnType, placePoint, xangle, level_down, level_up, level_downOffset, upset, False)
                            If newcolumn_id IsNot Nothing Then
                                m_NewElemIds.Add(newcolumn_id.IntegerValue)
                                Dim flo = RevitFloorClass.GetFloorLevel(m_activeDoc, level_down)
                                Dim gjName = columnType.Id.ToString + "_" + ruleindex.ToString() + "_" + columnType.Id.ToString
                                If gjDy.Contains(gjName) = False Then gjDy.Add(gjName)
                            End If
                        End If
                    Next
                End If

            Next
        ElseIf curve.GetType.Name = "Arc" Then
            Dim ar As Arc = TryCast(curve, Arc)
            If ar Is Nothing Then Return False
            Dim mat1 = ar.XDirection.CrossProduct(ar.YDirection).Z    '为正说明圆弧是画布上的顺时针，否则逆时针
            Dim baseVector = New XYZ(1, 0, 0)
            Dim baseangle = baseVector.AngleTo(ar.XDirection)    '与X轴与水平线的角度
            ' If the cross product of X and XDirection points away from the arc normal, the
            ' unsigned angle is replaced by 2π minus it. This measures the start direction as a
            ' full turn in the arc's own sense.
            If baseVector.CrossProduct(ar.XDirection).AngleTo(ar.XDirection.CrossProduct(ar.YDirection)) > 0.1 Then
                baseangle = Math.PI * 2 - baseangle
            End If
            Dim num As Integer = CInt(Fix(ar.Length / distance))
            If distance <= (ar.Length / num) Then
                num = num + 1
            End If
            If num = 0 Then Return True    '不生成0个构造柱
            Dim intervaldis = ar.Length / num
            ' The arc step as a central angle in radians. Example: radius 2 and length 2π with
            ' distance 2 give num 4, interval π/2 and a step of π/4.
            Dim squpetiangle = intervaldis / ar.Radius
            For i As Integer = 1 To num - 1 Step 1
                Dim upset As Double = level_upOffset
                Dim x = Math.Cos(baseangle + ar.GetEndParameter(0) + squpetiangle * i)
                ' Multiplying the sine by mat1 mirrors the points when the arc normal points down.
                Dim y = Math.Sin(baseangle + ar.GetEndParameter(0) + squpetiangle * i) * mat1
                ' Z is set to 0, so placement relies on the levels and offsets for height.
                Dim placePoint As XYZ = New XYZ(ar.Center.X + ar.Radius * x, ar.Center.Y + ar.Radius * y, 0)
                Dim bx = checkColumnByPoint(b, c, placePoint, level_down, level_up, level_downOffset, level_upOffset)
                Call getColumnUpset(bx, level_down, level_up, level_downOffset, upset)
                Dim objintersect As IList(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_StructuralColumns, bx) '获取包含的图元
                If bCover = True Then
                    For Each objobj As Element In objintersect
                        If m_DelElemIds.Contains(objobj.Id.IntegerValue) = False Then
                            m_DelElemIds.Add(objobj.Id.IntegerValue)
                        End If
                    Next

                Else
                    For Each objobj As Element In objintersect
                        If m_NewElemIds.Contains(objobj.Id.IntegerValue) = False Then
                            cr.FailReason = "重复布置构造柱"
                        End If
                    Next

                End If

                ' Arc columns are turned to face along the radius from the centre, signed by its Y
                ' component.
                Dim xangle = m_XAxis.AngleTo(placePoint - ar.Center)
                If (placePoint - ar.Center).Y < 0 Then xangle = -xangle
                Dim newcolumn_id = NewColumn(m_activeDoc, columnType, placePoint, xangle, level_down, level_up, level_downOffset, upset, False)
                If newcolumn_id IsNot Nothing Then
                    m_NewElemIds.Add(newcolumn_id.IntegerValue)
                    Dim flo = RevitFloorClass.GetFloorLevel(m_activeDoc, level_down)
                    Dim gjName = columnType.Id.ToString + "_" + ruleindex.ToString() + "_" + columnType.Id.ToString
                    If gjDy.Contains(gjName) = False Then gjDy.Add(gjName)
                End If
            Next
        End If
            ' True is returned whenever the cast succeeds, even if NewColumn returned Nothing or a
            ' failure reason was set.
            Return True
    End Function
    ''' <summary>
    ''' When wallCurve is present, its element is turned a quarter turn about the vertical axis
    ''' through the origin. The result is whether Revit accepted the rotation, and False when
    ''' wallCurve is Nothing.
    ''' </summary>
    Private Function IsWZZ(lp As XYZ, h As Double, b As Double, wallCurve As LocationCurve) As Boolean
        Dim bRe As Boolean = False
        If wallCurve IsNot Nothing Then
            Dim p As New XYZ(0, 0, 0)
            Dim p1 As XYZ = New XYZ(p.X, p.Y, p.Z + 1)
            Dim l As Line = Line.CreateBound(p, p1)
            bRe = wallCurve.Rotate(l, Math.PI / 2)
        End If
        Return bRe
    End Function
    ''' <summary>
    ''' Revit shows this name for the external event handler.
    ''' </summary>
    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "Col"
    End Function

End Class
